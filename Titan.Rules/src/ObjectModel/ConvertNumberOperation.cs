/*
 * Call-style unary node that renders its operand as NUMBER(inner).
 */
namespace Titan.Rules.ObjectModel
{
	public sealed class ConvertNumberOperation : UnaryOperationBase
	{
		public ConvertNumberOperation()
			: base("NUMBER", true)
		{
		}
	}
}
