/*
 * Binary "&" node with precedence 2, marked associative.
 */
namespace Titan.Rules.ObjectModel
{
	public sealed class ConcatenateOperation : BinaryOperationBase
	{
		public ConcatenateOperation()
			: base(2, true, "&")
		{
		}
	}
}
