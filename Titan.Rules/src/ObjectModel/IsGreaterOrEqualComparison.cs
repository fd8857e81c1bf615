/*
 * Binary ">=" comparison node with precedence 1, marked associative.
 */
namespace Titan.Rules.ObjectModel
{
	public sealed class IsGreaterOrEqualComparison : BinaryOperationBase
	{
		public IsGreaterOrEqualComparison()
			: base(1, true, ">=")
		{
		}
	}
}
