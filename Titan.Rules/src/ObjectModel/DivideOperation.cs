/*
 * Binary "/" node with precedence 5, marked not associative.
 */
namespace Titan.Rules.ObjectModel
{
	public sealed class DivideOperation : BinaryOperationBase
	{
		public DivideOperation()
			: base(5, false, "/")
		{
		}
	}
}
