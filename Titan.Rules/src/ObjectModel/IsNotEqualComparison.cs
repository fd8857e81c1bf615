/*
 * Binary "<>" comparison node with precedence 1, marked associative.
 */
namespace Titan.Rules.ObjectModel
{
	public sealed class IsNotEqualComparison : BinaryOperationBase
	{
		public IsNotEqualComparison()
			: base(1, true, "<>")
		{
		}
	}
}
