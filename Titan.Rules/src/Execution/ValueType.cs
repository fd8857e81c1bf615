/*
 * Public value kinds; FunctionValueType repeats these in the same order.
 */
namespace Titan.Rules.Execution
{
    public enum ValueType
    {
        Empty,
        Error,
        Number,
        DateTime,
        Boolean,
        String,
    }
}
