/*
 * Call-style unary node that renders its operand as BOOLEAN(inner).
 */
namespace Titan.Rules.ObjectModel
{
	public sealed class ConvertBooleanOperation : UnaryOperationBase
	{
		public ConvertBooleanOperation()
			: base("BOOLEAN", true)
		{
		}
	}
}
