/*
 * Call-style unary node that renders its operand as DATETIME(inner).
 */
namespace Titan.Rules.ObjectModel
{
	public sealed class ConvertDateTimeOperation : UnaryOperationBase
	{
		public ConvertDateTimeOperation()
			: base("DATETIME", true)
		{
		}
	}
}
