/*
 * Binary ">" comparison node with precedence 1, marked associative.
 */
namespace Titan.Rules.ObjectModel
{
	public sealed class IsGreaterComparison : BinaryOperationBase
	{
		public IsGreaterComparison()
			: base(1, true, ">")
		{
		}
	}
}
