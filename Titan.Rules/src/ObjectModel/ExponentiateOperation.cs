/*
 * Binary "^" node with precedence 4, marked not associative.
 */
namespace Titan.Rules.ObjectModel
{
	public sealed class ExponentiateOperation : BinaryOperationBase
	{
		public ExponentiateOperation()
			: base(4, false, "^")
		{
		}
	}
}
