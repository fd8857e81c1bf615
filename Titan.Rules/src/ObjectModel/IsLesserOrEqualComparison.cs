/*
 * Binary "<=" comparison node with precedence 1, marked not associative.
 */
namespace Titan.Rules.ObjectModel
{
	public sealed class IsLesserOrEqualComparison : BinaryOperationBase
	{
		public IsLesserOrEqualComparison()
			: base(1, false, "<=")
		{
		}
	}
}
