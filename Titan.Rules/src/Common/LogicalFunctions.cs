/*
 * Boolean and type-test functions for rule expressions. The fixed-arity Or and And overloads give
 * the same answers as the params versions for those counts without building an array; because
 * arguments arrive already evaluated, their early returns skip only comparisons, not the work of
 * computing later arguments. IsText, IsNonText and IsNumber test the runtime type of a boxed
 * value.
 */
namespace Titan.Rules.Common;

using System;

public static class LogicalFunctions
{
    public static bool Not(bool arg)
    {
        return !arg;
    }

    public static bool Or(bool arg1, bool arg2)
    {
        if (arg1) return true;

        return arg2;
    }

    public static bool Or(bool arg1, bool arg2, bool arg3)
    {
        if (arg1 || arg2) return true;

        return arg3;
    }

    public static bool Or(bool arg1, bool arg2, bool arg3, bool arg4)
    {
        if (arg1 || arg2 || arg3) return true;

        return arg4;
    }

    public static bool Or(bool arg1, bool arg2, bool arg3, bool arg4, bool arg5)
    {
        if (arg1 || arg2 || arg3 || arg4) return true;

        return arg5;
    }

    public static bool Or(bool arg1, bool arg2, bool arg3, bool arg4, bool arg5, bool arg6)
    {
        if (arg1 || arg2 || arg3 || arg4 || arg5) return true;

        return arg6;
    }

    /// <summary>
    /// Returns at the first true argument; an empty array gives false.
    /// </summary>
    public static bool Or(params bool[] args)
    {
        foreach (var arg in args)
        {
            if (arg)
            {
                return true;
            }
        }

        return false;
    }

    public static bool And(bool arg1, bool arg2)
    {
        if (arg1)
        {
            return arg2;
        }
        return false;
    }

    public static bool And(bool arg1, bool arg2, bool arg3)
    {
        if (arg1)
        {
            if (arg2)
            {
                return arg3;
            }
        }
        return false;
    }

    public static bool And(bool arg1, bool arg2, bool arg3, bool arg4)
    {
        if (arg1)
        {
            if (arg2)
            {
                if (arg3)
                {
                    return arg4;
                }
            }
        }
        return false;
    }

    public static bool And(bool arg1, bool arg2, bool arg3, bool arg4, bool arg5)
    {
        if (arg1)
        {
            if (arg2)
            {
                if (arg3)
                {
                    if (arg4)
                    {
                        return arg5;
                    }
                }
            }
        }
        return false;
    }

    public static bool And(bool arg1, bool arg2, bool arg3, bool arg4, bool arg5, bool arg6)
    {
        if (arg1)
        {
            if (arg2)
            {
                if (arg3)
                {
                    if (arg4)
                    {
                        if (arg5)
                        {
                            return arg6;
                        }
                    }
                }
            }
        }
        return false;
    }

    /// <summary>
    /// The final check makes an empty array return false, so And() with no arguments is false while
    /// And(true) is true.
    /// </summary>
    public static bool And(params bool[] args)
    {
        foreach (var arg in args)
        {
            if (!arg)
            {
                return false;
            }
        }
        return args.Length > 0;
    }

    public static bool IsText(object value)
    {
        return value is string;
    }

    /// <summary>
    /// Null is not a string, so IsNonText(null) is true and IsText(null) is false.
    /// </summary>
    public static bool IsNonText(object value)
    {
        return !(value is string);
    }

    /// <summary>
    /// DateTime counts as a number; otherwise only a boxed double qualifies, so a boxed int or
    /// decimal returns false.
    /// </summary>
    public static bool IsNumber(object value)
    {
        if (value is DateTime)
        {
            return true;
        }
        return value is double;
    }
}
