namespace Titan.Rules.ObjectModel
{
	/// <summary>
	/// Binary "*" node with precedence 5, marked associative.
	/// </summary>
	public sealed class MultiplyOperation : BinaryOperationBase
	{
		public MultiplyOperation()
			: base(5, true, "*")
		{
		}
	}
}
