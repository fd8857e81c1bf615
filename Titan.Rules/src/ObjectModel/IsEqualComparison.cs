/*
 * Binary "=" comparison node with precedence 1, marked associative.
 */
namespace Titan.Rules.ObjectModel
{
	public sealed class IsEqualComparison : BinaryOperationBase
	{
		public IsEqualComparison()
			: base(1, true, "=")
		{
		}
	}
}
