/*
 * Prefix unary node that renders a minus sign followed directly by its operand.
 */
namespace Titan.Rules.ObjectModel
{
	public sealed class NegateOperation : UnaryOperationBase
	{
		public NegateOperation()
			: base("-", false)
		{
		}
	}
}
