/*
 * Binary "<" comparison node with precedence 1, marked associative.
 */
namespace Titan.Rules.ObjectModel
{
	public sealed class IsLesserComparison : BinaryOperationBase
	{
		public IsLesserComparison()
			: base(1, true, "<")
		{
		}
	}
}
