namespace Titan.Rules.ObjectModel
{
    /// <remarks>
    /// Represents a conversion from a value to a string.
    /// </remarks>
    public sealed class ConvertStringOperation : UnaryOperationBase
    {
        /// <summary>
        /// Registers this conversion under the function-style name "STRING".
        /// </summary>
        public ConvertStringOperation()
            : base("STRING", true)
        {
        }
    }
}
