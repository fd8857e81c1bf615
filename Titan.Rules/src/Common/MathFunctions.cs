/*
 * Numeric functions for rule expressions over double values: thin wrappers over System.Math plus
 * degree-based trigonometry, rounding to digits, multiple-based ceiling and floor, parity,
 * factorials and aggregates. Degree variants convert through Radians and Degrees, and some return
 * exact values for whole angles. RoundDown and RoundUp scale in decimal after range checks that
 * return NaN for values decimal cannot hold. Bad input mostly comes back as NaN or infinity rather
 * than an exception, and Choose signals a bad index by returning an ErrorType value.
 */
using Titan.Rules.Execution;

namespace Titan.Rules.Common;

using System;

public static class MathFunctions
{
    const double TO_RADIANS = Math.PI / 180;
    const double TO_DEGREES = 180 / Math.PI;

    public static double PI()
    {
        return Math.PI;
    }

    public static double Sin(double angle)
    {
        return Math.Sin(angle);
    }

    public static double Sinh(double angle)
    {
        return Math.Sinh(angle);
    }

    public static double Sind(double angle)
    {
        // Any whole multiple of 180, including 0, -180 and 540, returns exactly 0;
        // Math.Sin(Math.PI) alone would give about 1.2e-16.
        var isZero = angle % 180 == 0;
        if (isZero)
        {
            return 0;
        }

        return Math.Sin(Radians(angle));
    }

    public static double Asin(double angle)
    {
        return Math.Asin(angle);
    }

    public static double Asinh(double angle)
    {
        // Inverse hyperbolic sine by the identity ln(x + sqrt(x² + 1)); for 0 this is ln(1) = 0.
        return Math.Log(angle + Math.Sqrt((angle * angle) + 1));
    }

    public static double Asind(double number)
    {
        // The arcsine is returned in degrees.
        return Degrees(Math.Asin(number));
    }

    public static double Tan(double angle)
    {
        return Math.Tan(angle);
    }

    public static double Tanh(double angle)
    {
        return Math.Tanh(angle);
    }

    public static double Tand(double angle)
    {
        // Only the exact angles take these branches; negative and over-360 angles use the default.
        switch (angle)
        {
            case 90:
                return double.PositiveInfinity;
            case 180:
                return 0;
            case 270:
                return double.NegativeInfinity;
            case 360:
                return 0;
            default:
                return Math.Tan(Radians(angle));
        }
    }

    public static double Atan(double angle)
    {
        return Math.Atan(angle);
    }

    public static double Atanh(double angle)
    {
        // Inverse hyperbolic tangent as ln((1 + x) / (1 - x)) / 2; at x = 1 the quotient is 2 / 0,
        // so the result is +Infinity, and beyond ±1 the logarithm of a negative number gives NaN.
        return Math.Log((1 + angle) / (1 - angle)) / 2;
    }

    public static double Atand(double number)
    {
        return Degrees(Math.Atan(number));
    }

    public static double Atan2(double x_num, double y_num)
    {
        // Takes x first and y second, then hands them to Math.Atan2 in its (y, x) order, so
        // Atan2(0, 1) is π/2.
        return Math.Atan2(y_num, x_num);
    }

    public static double Cos(double angle)
    {
        return Math.Cos(angle);
    }

    public static double Cosh(double angle)
    {
        return Math.Cosh(angle);
    }

    public static double Cosd(double angle)
    {
        // Exact angles return exact values where radian conversion leaves small residues.
        switch(angle)
        {
            case 60:
                return 0.5;
            case 90:
                return 0;
            case 270:
                return 0;
            default:
                return Cos(Radians(angle));
        }
    }

    public static double Acos(double angle)
    {
        return Math.Acos(angle);
    }

    public static double Acosh(double angle)
    {
        // Inverse hyperbolic cosine as ln(x + sqrt(x² - 1)); Acosh(1) is 0, and for any x below 1
        // the result is NaN.
        return Math.Log(angle + Math.Sqrt((angle * angle) - 1));
    }

    public static double Acosd(double number)
    {
        return Degrees(Math.Acos(number));
    }

    public static double Min(double v1, double v2)
    {
        return v1 < v2 ? v1 : v2;
    }

    public static double Min(double v1, double v2, double v3)
    {
        return Min(v1, Min(v2, v3));
    }

    public static double Min(double v1, double v2, double v3, double v4)
    {
        return Min(Min(v1, v2, v3), v4);
    }

    public static double Min(double v1, double v2, double v3, double v4, double v5)
    {
        return Min(Min(v1, v2, v3), Min(v4, v5));
    }

    public static double Min(params double[] values)
    {
        double min = 0;

        if (values.Length > 0)
        {
            min = values[0];

            foreach (var value in values)
            {
                min = Min(min, value);
            }
        }
        return min;
    }

    public static double Max(double v1, double v2)
    {
        return v1 > v2 ? v1 : v2;
    }

    public static double Max(double v1, double v2, double v3)
    {
        return Max(v1, Max(v2, v3));
    }

    public static double Max(double v1, double v2, double v3, double v4)
    {
        return Max(Max(v1, v2, v3), v4);
    }

    public static double Max(double v1, double v2, double v3, double v4, double v5)
    {
        return Max(Max(v1, v2, v3), Max(v4, v5));
    }

    public static double Max(params double[] values)
    {
        double max = 0;
        if (values.Length > 0)
        {
            max = values[0];
            foreach (var value in values)
            {
                max = Max(max, value);
            }
        }
        return max;
    }

    public static double RoundDown(double value, double digits) 
    {
        // Every comparison with NaN is false, so NaN fails the decimal range test and, like values
        // outside decimal's range, returns NaN.
        if(double.IsInfinity(value) || double.IsInfinity(digits) || !IsValidDecimalNumber(value)|| !IsValidDecimalNumber(digits))
        {
            return double.NaN;
        }

        // The power of ten becomes a decimal factor so scaling and truncation happen in decimal,
        // toward zero. Worked: RoundDown(3.789, 2) scales by 100 to 378.9, truncates to 378 and
        // returns 3.78; RoundDown(1234, -2) scales by 0.01 to 12.34, truncates to 12 and returns
        // 1200.
        if(!TryConvertToDecimal(Math.Pow(10, digits), out var dFac))
        {
            return double.NaN;
        }
        if(!IsValidDecimalNumber(value * (double)dFac))
        {
            return double.NaN;
        }
        var rValue = (decimal)value * dFac;
        var tValue = Math.Truncate(rValue);
        return (double)(tValue / dFac);
    }

    public static double RoundUp(double value, double digits)
    {
        if(double.IsInfinity(value) || double.IsInfinity(digits) || !IsValidDecimalNumber(value) || !IsValidDecimalNumber(digits))
        {
            return double.NaN;
        }
        decimal resValue = (decimal)value;
        var dVal = (int)Math.Truncate(digits);
        var posDigit = Math.Abs(dVal);
        if(!TryConvertToDecimal(Math.Pow(10, posDigit), out var factor))
        {
            return double.NaN;
        }
        
        var sVal = new decimal();
        if (digits < 0)
        {
            sVal = resValue / factor;
        }
        else
        {
            if(!IsValidDecimalNumber(value* (double)factor))
            {
                return double.NaN;
            }
            sVal = resValue * factor;
        }
        decimal resultValue = sVal;
        // Only a value with a fractional part is pushed half a unit away from zero and rounded, so
        // the sum never sits on a midpoint and decimal's to-even default never matters. Worked:
        // RoundUp(3.141, 2) scales to 314.1, becomes 314.6, rounds to 315 and returns 3.15;
        // RoundUp(-1234, -2) scales to -12.34, becomes -12.84, rounds to -13 and returns -1300.
        if (Math.Truncate(sVal) != sVal)
        {
            resultValue = Math.Round(sVal + (resValue < 0? new decimal(-.5): new decimal(5e-1)));            
        }
        if (digits < 0)
        {
            if (!IsValidDecimalNumber((double)resultValue * (double)factor))
            {
                return double.NaN;
            }
            resultValue = resultValue * factor;
        }
        else
        {
            resultValue = resultValue / factor;
        }
        return (double)resultValue;
    }
    
    public static double Round(double value, double digits)
    {
        // EXCEL STANDARD: round(128.1) == round(128.2) <> round(128.51)
        double decimals = digits < 0 ? 0 : digits > 15 ? 15 : digits;
        // Decimals are clamped to 0..15 because Math.Round(double, int, MidpointRounding) accepts
        // only that range; negative digits divide by a power of ten, round to a whole number and
        // scale back. Worked: Round(1250, -2) gives 12.5, rounded away from zero to 13, then 1300.
        if (digits < 0)
        {
            var factor = Math.Pow(10, Math.Abs(digits));
            return Math.Round(value / factor, (int)decimals, MidpointRounding.AwayFromZero) * factor;
        }
        else
        {
            return Math.Round(value, (int)decimals, MidpointRounding.AwayFromZero);
        }
    }

    public static double Radians(double value)
    {
        return value * TO_RADIANS;
    }

    public static double Degrees(double value)
    {
        return value * TO_DEGREES;
    }

    public static double Abs(double value)
    {
        return Math.Abs(value);
    }

    public static double Ceiling(double value, double significance)
    {
        // Zero in either argument returns 0 and an infinite value is returned as is; when value
        // and significance have opposite signs the result is NaN.
        if (significance == 0 || value == 0)
        {
            return 0;
        }

        if (double.IsInfinity(value))
        {
            return value;
        }

        if (significance < 0 ^ value < 0)
        {
            return double.NaN;
        }

        // Rounding works on the step count's magnitude and the sign is restored afterwards, so
        // negative values round away from zero: Ceiling(-7, -2) is 3.5 steps, rounded up to 4,
        // giving 8 and then -8.
        double rvalue = Math.Ceiling(Steps(value, significance)) * Math.Abs(significance);

        if (value < 0)
        {
            return rvalue * -1;
        }
        return rvalue;
    }

    public static double Floor(double value, double significance)
    {
        if (significance == 0 || value == 0)
        {
            return 0;
        }

        if (double.IsInfinity(value))
        {
            return value;
        }

        if (significance < 0 ^ value < 0)
        {
            return double.NaN;
        }

        // 7 with significance 2 gives 3 whole steps, so 6.
        double rvalue = Math.Floor(Steps(value, significance)) * Math.Abs(significance);

        if (value < 0)
        {
            return rvalue * -1;
        }
        return rvalue;
    }

    // The number of significance steps in the value, by division. A quotient within 1e-15 of
    // itself of a whole number is taken as that number, so binary error such as 1.1 / 0.1 giving
    // 11.000000000000002, or 0.3 / 0.1 giving 2.9999999999999996, neither adds nor loses a step.
    private static double Steps(double value, double significance)
    {
        double steps = Math.Abs(value / significance);
        return Math.Abs(steps - Math.Round(steps)) <= steps * 1e-15 ? Math.Round(steps) : steps;
    }

    public static double Int(double value)
    {
        // Rounds toward negative infinity, so Int(-2.5) is -3, whereas Quotient cuts toward zero.
        return Math.Floor(value);
    }

    public static double Even(double value)
    {
        // Moves away from zero to an even whole number: an even whole value stays, an even
        // truncation with a fraction moves two further, an odd truncation moves one. Worked:
        // Even(2) is 2, Even(2.1) is 4, Even(3) is 4, Even(-2.1) is -4.
        double i = Math.Truncate(value);
        if(value - i == 0 && i%2 ==0)
        {
            return i;
        }
        if(i%2 == 0)
        {
            return i + (value < 0 ? -2 : 2);
        }
        return i + (value < 0 ? -1 : 1);
    }

    public static double Odd(double value)
    {
        // Mirror of Even for odd targets: Odd(3) is 3, Odd(2) is 3, Odd(3.2) is 5, Odd(0) is 1 and
        // Odd(-2.5) is -3.
        double i = Math.Truncate(value);
        if(value - i == 0 && i%2 != 0)
        {
            return i;
        }
        if (i % 2 == 0)
        {
            return i + (value < 0 ? -1 : 1);
        }
        return i + (value < 0 ? - 2 : 2);
    }

    public static bool IsOdd(double value)
    {
        // The value is truncated, so 3.7 counts as odd.
        return Math.Truncate(value) % 2 != 0;
    }

    public static bool IsEven(double value)
    {
        return Math.Truncate(value) % 2 == 0;
    }

    public static double Exp(double value)
    {
        return Math.Exp(value);
    }

    public static double Fact(double value)
    {
        // Values of 1 or less, and NaN because the comparison is false, return 1; otherwise the
        // value is rounded at each step and multiplied down recursively. Worked: Fact(4.6) rounds
        // to 5 and gives 120, while halves round to even, so Fact(2.5) is 2.
        if (!(value > 1))
        {
            return 1;
        }
        else
        {
            return Math.Round(value) * Fact(Math.Round(value) - 1);
        }
    }

    public static double FactDouble(double value)
    {
        value = Math.Truncate(value);
        double result = 1;

        // Parity is 0 for odd values and 1 for even ones, so the loop starts at 1 or 2 and steps
        // by 2. Worked: 7 gives 1 × 3 × 5 × 7 = 105, 6 gives 2 × 4 × 6 = 48, and 0 leaves 1.
        var parity = 1 - value % 2;
        for (double i = 1 + parity; i <= value; i += 2)
        {
            result *= i;
        }

        return result;
    }

    public static double Ln(double value)
    {
        return Math.Log(value);
    }

    public static double Log(double value, double baseNumber)
    {
        return Math.Log(value, baseNumber);
    }

    public static double Mod(double value, double divisor)
    {
        // Floor-based remainder, so the result takes the divisor's sign: Mod(-3, 2) is 1 and
        // Mod(3, -2) is -1; a zero divisor produces NaN.
        return value - divisor * Math.Floor(value / divisor);
    }

    public static double Power(double value, double power)
    {
        return Math.Pow(value, power);
    }

    public static double Product(params double[] values)
    {
        double result = 1;

        foreach (var value in values)
        {
            result *= value;
        }

        return result;
    }

    public static double Sum(params double[] values)
    {
        double result = 0;

        foreach (var value in values)
        {
            result += value;
        }

        return result;
    }

    public static object Choose(double index, params object[] values)
    {
        // The index is 1-based and, after the decrement, the int cast truncates any fraction, so
        // Choose(2.7, a, b, c) returns b; an index below 1 or past the last value returns the
        // ErrorType value instead of throwing.
        index--;

        if (index < 0)
        {
            return ErrorType.ArgumentException;
        }
        else if (index < values.Length)
        {
            return values[(int)index];
        }

        return ErrorType.ArgumentException;
    }
    public static double Quotient(double value1, double value2)
    {
        return Math.Truncate(value1 / value2);
    }

    public static double Rand()
    {
        // A new Random is created on every call; NextDouble lies in [0, 1).
        System.Random random = new();
        return random.NextDouble();
    }

    public static double Sign(double value)
    {
        if (value == 0.0)
        {
            return 1.0;
        }
        else
        {
            return Math.Sign(value);
        }
    }

    public static double Sqrt(double value)
    {
        return Math.Sqrt(value);
    }

    public static double SqrtPi(double value)
    {
        return Math.Sqrt(value * Math.PI);
    }

    public static double Trunc(double value)
    {
        // Truncates toward zero over the whole double range.
        return Math.Round(Math.Truncate(value), 12);
    }

    public static double Trunc(double value, double digits)
    {
        double decimals = digits < 0 ? 0 : digits > 15 ? 15 : digits;
        // Digits are clamped to 0..15; the rest is cut off toward zero.
        return RoundDown(value, decimals);
    }

    public static double RandBetween(double bottom, double top)
    {
        // Rounding down over one more than the range gives each whole number from the lower bound
        // up to and including the upper bound the same chance.
        return Math.Floor(((Math.Max(bottom, top)) - Math.Min(bottom, top) + 1) * (Rand()) + Math.Min(bottom, top));
    }

    public static double MRound(double value, double multiple)
    {
        // The quotient is rounded half away from zero before scaling back: MRound(7, 3) is 6 and
        // MRound(7.5, 3) is 9; a zero multiple gives NaN.
        return Math.Round(value / multiple, 0, MidpointRounding.AwayFromZero) * multiple;
    }

    public static double Log10(double value)
    {
        return Math.Log10(value);
    }
    private static bool TryConvertToDecimal(double value, out decimal decimalValue)
    {
        if (IsValidDecimalNumber(value))
        {
            decimalValue = (decimal)value;
            return true;
        }
        else
        {
            decimalValue = default;
            return false;
        }
    }

    private static bool IsValidDecimalNumber(double value)
    {
        // Guards the double-to-decimal casts above, since casting NaN or an out-of-range double to
        // decimal throws OverflowException.
        return value >= (double)decimal.MinValue && value <= (double)decimal.MaxValue;
    }
}
