/*
 * A binary operation node whose text symbol is the minus sign.
 */
namespace Titan.Rules.ObjectModel
{
    public sealed class SubtractOperation : BinaryOperationBase
    {
        public SubtractOperation()
            : base(3, false, "-")
        {
        }
    }
}
