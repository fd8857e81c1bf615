/*
 * Mirrors ValueType's six kinds in the same order, adding Any at Int32.MaxValue.
 */
namespace Titan.Rules.Execution
{
    internal enum FunctionValueType
    {
        Empty,
        Error,
        Number,
        DateTime,
        Boolean,
        String,
        Any = System.Int32.MaxValue,
    }
}
