using System.Text;

namespace Titan.Rules.Common;

using System;
using System.Globalization;

internal static class GlobalizationUtil
{
    /// <summary>
    /// No thousands separators or whitespace are allowed, so "1,000" fails in cultures that use
    /// comma grouping.
    /// </summary>
    private const NumberStyles NUMBER_STYLES = NumberStyles.AllowLeadingSign |
                                               NumberStyles.AllowDecimalPoint |
                                               NumberStyles.AllowExponent;

    private const DateTimeStyles DATE_STYLES = DateTimeStyles.AssumeLocal;

    public static bool TryParse(string s, CultureInfo culture, out double result)
    {
        // Null and empty both fail with result 0.
        if (string.IsNullOrEmpty(s))
        {
            result = 0.0;
            return false;
        }

        // A plain number is tried first; the manual scan below only handles mixed fractions like
        // "1 1/2".
        if (double.TryParse(s.Trim(), NUMBER_STYLES, culture, out result))
        {
            return true;
        }

        // Worked example: "1 1/2" reads whole 1, numerator 1, then '/', denominator 2, giving 1.5.
        int startIndex = 0;
        int endIndex = s.Length - 1;
        SkipWhitespace(s, ref startIndex, endIndex);
        if (ReadNextNumericComponent(s, culture, ref startIndex, endIndex, out double wholeNumberPart))
        {
            // Whitespace must separate the whole part from the numerator, so "1/2" alone is
            // rejected here.
            if (SkipWhitespace(s, ref startIndex, endIndex))
            {
                if (ReadNextNumericComponent(s, culture, ref startIndex, endIndex, out double numeratorPart))
                {
                    SkipWhitespace(s, ref startIndex, endIndex);
                    // Requires a character after the slash, so a trailing "/" with nothing
                    // following is rejected.
                    if (startIndex < endIndex)
                    {
                        var ch = s[startIndex++];
                        if (ch == '/')
                        {
                            SkipWhitespace(s, ref startIndex, endIndex);

                            if (ReadNextNumericComponent(s, culture, ref startIndex, endIndex, out double denominatorPart))
                            {
                                // Numerator is added regardless of the whole part's sign, so "-1
                                // 1/2" gives -0.5. A zero denominator yields infinity.
                                result = wholeNumberPart + (numeratorPart / denominatorPart);
                                return true;
                            }
                        }
                    }
                }
            }
        }

        result = 0.0;
        return false;
    }

    public static bool TryParse(string s, CultureInfo culture, out DateTime result)
    {
        // AssumeLocal treats text without a zone as local time.
        return DateTime.TryParse(s, culture, DATE_STYLES, out result);
    }

    public static bool TryParse(string s, CultureInfo culture, out bool result)
    {
        // Case-insensitive comparison in the given culture; anything other than TRUE or FALSE
        // fails.
        if (string.Compare(s, "TRUE", true, culture) == 0)
        {
            result = true;
            return true;
        }
        else if (string.Compare(s, "FALSE", true, culture) == 0)
        {
            result = false;
            return true;
        }
        result = false;
        return false;
    }
    
    public static string ConvertToString(bool value)
    {
        // Fixed uppercase text, independent of culture, and matching what the bool parser accepts.
        return value ? "TRUE" : "FALSE";
    }

    public static string ConvertToString(double value, CultureInfo culture)
    {
        return value.ToString(culture);
    }

    public static string ConvertToString(DateTime value, CultureInfo culture)
    {
        return value.ToString(culture);
    }

    /// <summary>
    /// Advances startIndex past whitespace up to and including endIndex, and reports whether
    /// anything was skipped.
    /// </summary>
    private static bool SkipWhitespace(string s, ref int startIndex, int endIndex)
    {
        bool whiteSpaceFound = false;
        while (startIndex <= endIndex)
        {
            if (char.IsWhiteSpace(s[startIndex]))
            {
                whiteSpaceFound = true;
                ++startIndex;
            }
            else
            {
                break;
            }
        }
        return whiteSpaceFound;
    }

    /// <summary>
    /// Parses the given string for the a number with the given <see cref="CultureInfo"/>.
    /// Uses the given number styles to recognize decimal point and exponent.
    /// Optimized for the following grammar:
    /// <code>
    /// [0-9]*.[0-9]*[E][-][0-9]*
    /// </code>
    /// This function can handle the weirdness of having the number as part
    /// of a larger string, but may not be able to handle everything that a .Net's 
    /// <see cref="double.TryParse(string, NumberStyles, IFormatProvider, out double)"/>
    /// or <see cref="double.Parse(string, NumberStyles, IFormatProvider)"/>
    /// could do. For example, it cannot handle hexadecimal notation etc.
    /// <para/>
    /// This function does not handle unicode at all.
    /// </summary>
    /// <param name="s">The string to parse for the number.</param>
    /// <param name="culture">The culture info instance of the language to parse number of.</param>
    /// <param name="startIndex">The starting point in the string to begin parsing for the number.
    /// Will contain the index to where the parsing ended.</param>
    /// <param name="endIndex">The index to where the number parsing should be aborted.</param>
    /// <param name="value">The double value that was parsed if the return value was true.</param>
    /// <returns>True if the string was number, false otherwise.</returns>
    internal static bool ReadNextNumericComponent(string s, CultureInfo culture, ref int startIndex, int endIndex,
                                                  out double value)
    {
        if (startIndex > endIndex)
        {
            value = 0;
            return false;
        }
        // Get decimal point string for the culture settings
        var decimalSeperator = culture.NumberFormat.NumberDecimalSeparator;
        // Multi-character separators fall back to '.', which then must match the culture for the
        // final TryParse to succeed.
        char decimalChar = (decimalSeperator != null && decimalSeperator.Length == 1) ? decimalSeperator[0] : '.';
        // Flag to indicate decimal notation && flag to indicate if decimal point was found 
        bool decimalFound = false, hasAtleastOneInt = true;
        // This variable will contain the position where number string began
        int tempIndex = startIndex;

        // Leading signs are not accepted here; the first character must be a digit or the
        // separator.
        char ch = s[startIndex];

        if (ch < '0' || ch > '9')
        {
            if (ch == decimalChar)
            {
                // Is not integral
                decimalFound = true;
                hasAtleastOneInt = false;
            }
            else
            {
                value = 0;
                return false;
            }
        }

        ++startIndex; // Move on

        while (startIndex <= endIndex)
        {
            ch = s[startIndex];

            if (ch < '0' || ch > '9')
            {
                if (ch == decimalChar)
                {
                    if (decimalFound)
                    {
                        // Multiple decimal points detected
                        break;
                    }
                    decimalFound = true; // This is not an integer
                }
                else if (ch == 'e' || ch == 'E')
                {
                    // Only '-' is accepted after the exponent marker, never '+'; "1e" keeps the
                    // bare marker and the final TryParse fails.
                    if (++startIndex <= endIndex && '-' == s[startIndex])
                    {
                        ++startIndex;
                    }
                    while (startIndex <= endIndex)
                    {
                        ch = s[startIndex];
                        if (ch < '0' || ch > '9')
                        {
                            break;
                        }
                        startIndex += 1;
                    }
                    break;
                }
                else
                {
                    break;
                }
            }

            startIndex += 1; // Move on
        }

        // The scanned span ends at startIndex, exclusive, which is left pointing at the first
        // unconsumed character.
        var sb = new StringBuilder(startIndex - tempIndex);

        if (!hasAtleastOneInt)
        {
            // User might have entered '.' character only, in that case there are no integral
            // digits. Handle this case by inserting a '0' at the beginning.
            sb.Append('0');
        }

        sb.Append(s, tempIndex, startIndex - tempIndex);

        return double.TryParse(sb.ToString(), NUMBER_STYLES, culture, out value);
    }
}
