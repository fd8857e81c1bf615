/*
 * Opcodes for a stack machine: pushes, arithmetic and comparison, conversions, fetches and calls,
 * jumps with Peek variants, and catch blocks that end by pushing a Boolean or a code.
 */
using System;

namespace Titan.Rules.Execution
{
    internal enum InstructionCode
    {
        Push,
        Negate,
        Add,
        Subtract,
        AddDynamic,
        SubtractDynamic,
        Multiply,
        Divide,
        Exponentiate,
        Concatenate,
        IsEqual,
        IsNotEqual,
        IsLesser,
        IsLesserOrEqual,
        IsGreater,
        IsGreaterOrEqual,
        ConvToDateTime,
        ConvToString,
        ConvToNumber,
        ConvToBoolean,
        Fetch,
        Call,
        Branch,
        Branch_True,
        Branch_True_Peek,
        Branch_False,
        Branch_False_Peek,
        Duplicate,
        Return,
        BeginCatch,
        EndCatch_PushBoolean,
        EndCatch_PushCode,
    }

    /// <summary>
    /// Unlike ValueType, this has no Empty or Error and puts Any first, so its numeric values do
    /// not line up with ValueType's.
    /// </summary>
    internal enum StackValueType
    {
        Any,
        Number,
        Bool,
        DateTime,
        String,
    }
}
