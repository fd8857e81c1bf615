using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text;
using System.Text.RegularExpressions;
using Titan.Rules.Execution;

namespace Titan.Rules.Common
{
    public static class StringFunctions
    {
        static HashSet<string> sReservedNames = GetReservedNames();

        public static string Format(string format, params object[] values)
        {
            try
            {
                // A malformed format gives an empty string rather than an exception.
                return string.Format(format, values);
            }
            catch (System.FormatException)
            {
                return string.Empty;
            }
        }

        public static string Char(double value)
        {
            // The value is truncated to a character code, so 65.9 gives 'A'.
            return new string((char)(int)Math.Truncate(value), 1);
        }

        /// <summary>
        /// Formats a value to add the specified formatting to it.
        /// </summary>
        /// <param name="value">The value to format.</param>
        /// <param name="format">The format to add to represent the value. NET Framework formats are supported.</param>
        /// <returns>The formatted value as a string.</returns>
        public static object Text(object value, string format)
        {
            // With no format, the value is only converted to text, and null becomes an empty
            // string.
            if (string.IsNullOrEmpty(format))
            {
                return (value ?? "").ToString();
            }

            // A null value with a format returns the format text itself.
            if (value == null)
            {
                return format;
            }

            bool isDateTime = value is DateTime;
            bool isDouble = value is double;
            bool isString = value is string;
            bool invalidValue = (value == null && !isDouble) || (isString && string.IsNullOrEmpty((string)value));

            // An empty string value gives an empty result whatever the format.
            if (isString && invalidValue)
            {
                return string.Empty;
            }

            int index = format.IndexOf('*');

            // A '*' must always be followed by one more character, because the loop below removes
            // two characters at each '*'.
            if (format.EndsWith("*"))
            {
                return ErrorType.ArgumentException;
            }

            while (index != -1)
            {
                // Removes the '*' together with the character after it, so "0*-" becomes "0". This
                // is why a trailing '*' is rejected above: it has no following character to
                // remove.
                format = format.Remove(index, 2);
                index = format.IndexOf('*');
            }

            string[] dateTimeArg = { "s", "h", "am/pm", "a/p", "d", "m", "y" };
            string formatLowerCase = format.ToLowerInvariant();

            // The format counts as a date format if it contains any of these letters anywhere.
            // This includes the 's', 'h' or 'd' inside ordinary literal text.
            if (dateTimeArg.Any(dt => formatLowerCase.Contains(dt)))
            {
                var tempFormat = new StringBuilder();

                // Turns the spreadsheet markers "a/p" and "am/pm" into the .NET designators "t"
                // and "tt". Matching ignores case.
                format = ReplaceString(format, "a/p", "t");
                format = ReplaceString(format, "am/pm", "tt");

                int minuteIndex = -1;
                var isTimeArgFound = false;
                List<int> indexesToReplace = new List<int>();
                // Worked out from the lower-cased copy made before the replacements above, so an
                // "AM/PM" or "A/P" in any case still counts. When either is present, hours become
                // the 12-hour 'h'; otherwise they become the 24-hour 'H'.
                bool hasAmPm = formatLowerCase.Contains("am/pm") || formatLowerCase.Contains("a/p");

                // Upper-case D, Y and S are lowered because .NET date formats are case-sensitive.
                // The case of h and m carries meaning and is settled by the rules below.
                for (int index2 = 0; index2 < format.Length; index2++)
                {
                    char ch = format[index2];
                    switch (ch)
                    {
                        case 'D':
                            tempFormat.Append('d');
                            break;
                        case 'Y':
                            tempFormat.Append('y');
                            break;
                        case 'S':
                            {
                                tempFormat.Append('s');

                                if (minuteIndex >= 0)
                                {
                                    indexesToReplace.Add(minuteIndex);
                                    minuteIndex = -1;
                                }
                            }
                            break;
                        case 's':
                            {
                                tempFormat.Append('s');

                                if (minuteIndex >= 0)
                                {
                                    indexesToReplace.Add(minuteIndex);
                                    minuteIndex = -1;
                                }
                            }
                            break;
                        case 'H':
                            {
                                if (hasAmPm)
                                {
                                    tempFormat.Append('h');
                                }
                                else
                                {
                                    tempFormat.Append('H');
                                }

                                isTimeArgFound = true;
                            }
                            break;
                        case 'h':
                            {
                                if (hasAmPm)
                                {
                                    tempFormat.Append('h');
                                }
                                else
                                {
                                    tempFormat.Append('H');
                                }

                                isTimeArgFound = true;
                            }

                            break;

                        case 'M':
                            if (isTimeArgFound)
                            {
                                tempFormat.Append('m');

                                // Keeps the minute context through a run of m's, so in "hh:mm"
                                // both m's become minutes. An 'm' that does not follow an hour in
                                // that way turns into 'M', the month, unless seconds follow it.
                                isTimeArgFound = (format.Length != (index2 + 1)) && (format[index2 + 1] == 'm' || format[index2 + 1] == 'M');
                            }
                            else
                            {
                                tempFormat.Append('M');
                            }
                            // Records where the last m sat, so that a following seconds specifier
                            // can pick it up.
                            minuteIndex = index2;
                            break;

                        case 'm':
                            if (isTimeArgFound)
                            {
                                tempFormat.Append('m');

                                isTimeArgFound = (format.Length != (index2 + 1)) && (format[index2 + 1] == 'm' || format[index2 + 1] == 'M');
                            }
                            else
                            {
                                tempFormat.Append('M');
                            }
                            minuteIndex = index2;
                            break;

                        default:
                            tempFormat.Append(ch);
                            break;
                    }
                }

                // Each recorded run of m's that a seconds specifier followed becomes minutes.
                foreach (int minuteEnd in indexesToReplace)
                {
                    for (int minutePos = minuteEnd; minutePos >= 0 && (format[minutePos] == 'm' || format[minutePos] == 'M'); minutePos--)
                    {
                        tempFormat[minutePos] = 'm';
                    }
                }

                System.DateTime date;

                if (isDateTime)
                {
                    date = (DateTime)value;
                }
                else if (isString)
                {
                    // A string that is not a date but does parse as a number is read as an OLE
                    // Automation date serial. Any other string is returned unchanged.
                    if (!DateTime.TryParse((string)value, out date))
                    {
                        double oaDate = 0;
                        if (double.TryParse((string)value, out oaDate))
                        {
                            date = DateTime.FromOADate(oaDate);
                        }
                        else
                        {
                            return (string)value;
                        }
                    }
                }
                else if (isDouble)
                {
                    date = DateTime.FromOADate((double)value);
                }
                else
                {
                    return value.ToString();
                }

                try
                {
                    // A one-character string would be read by .NET as a standard date format such
                    // as "d" for the short date. Adding a space forces the custom reading, so "d"
                    // gives the day of the month. The space is trimmed off again below.
                    var formattedDate = date.ToString(tempFormat.ToString() + ((format.Length == 1) ? " " : ""));

                    if (format.Length == 1)
                    {
                        formattedDate = formattedDate.Trim();
                    }

                    return formattedDate;
                }
                catch (System.FormatException)
                {
                    // A format that .NET rejects is returned as text instead of throwing.
                    return format;
                }
            }
            else
            {
                double number = 0;

                if (isDateTime)
                {
                    // In a number format a date is shown as its OLE Automation serial number.
                    number = ((DateTime)value).ToOADate();
                }
                else if (isDouble)
                {
                    number = (double)value;
                }
                else if (isString)
                {
                    if (!double.TryParse((string)value, out number))
                    {
                        return (string)value;
                    }
                }
                else
                {
                    return value.ToString();
                }

                try
                {
                    // '?' and '#' formats go through the fraction and placeholder handling in
                    // FormatDouble. Every other format is passed to double.ToString as a .NET
                    // numeric format.
                    if (format.Contains('?') || format.Contains('#'))
                    {
                        return (FormatDouble(number, format));
                    }
                    else
                    {
                        return number.ToString(format);
                    }
                }
                catch (System.FormatException)
                {
                    return format;
                }
            }
        }

        /// <summary>
        /// Gets a certain count of characters from the beginning of the string.
        /// </summary>
        /// <param name="value">The source string to get the characters from.</param>
        /// <param name="count">The number of characters from the beginning of the string to return.</param>
        /// <returns>The left part of the string.</returns>
        public static string Left(string value, double count)
        {
            // The count is truncated toward zero, so 2.9 takes two characters. A count of zero or
            // less gives an empty string.
            int charCount = (int)count;
            if (charCount <= 0)
            {
                return string.Empty;
            }

            if (charCount > value.Length)
            {
                return value;
            }

            return value.Substring(0, charCount);
        }

        /// <summary>
        /// Gets the first character from the string.
        /// </summary>
        /// <param name="value">The string to get the first character from.</param>
        /// <returns>The first character.</returns>
        public static string Left(string value)
        {
            if (string.IsNullOrEmpty(value))
            {
                return string.Empty;
            }

            return value.Substring(0, 1);
        }

        /// <summary>
        /// Gets a certain count of characters from the end of the string.
        /// </summary>
        /// <param name="value">The source string to get the characters from.</param>
        /// <param name="count">The number of characters from the end of the string to return.</param>
        /// <returns>The right part of the string.</returns>
        public static string Right(string value, double count)
        {
            // The count is truncated like in Left. A count larger than the length returns the
            // whole string.
            int charCount = (int)count;
            if (charCount <= 0)
            {
                return string.Empty;
            }

            if (charCount > value.Length)
            {
                return value;
            }

            return value.Substring(value.Length - charCount);
        }

        /// <summary>
        /// Gets the last character from the string.
        /// </summary>
        /// <param name="value">The string to get the last character from.</param>
        /// <returns>The last character.</returns>
        public static string Right(string value)
        {
            if (string.IsNullOrEmpty(value))
            {
                return string.Empty;
            }

            return value.Substring(value.Length - 1);
        }

        /// <summary>
        /// Gets the specified amount of characters starting from the specified start value.
        /// </summary>
        /// <param name="value">The source string.</param>
        /// <param name="start">The starting position of the sub-string.</param>
        /// <param name="count">The number of characters in the sub-string.</param>
        /// <returns>The sub-string.</returns>
        public static string Mid(string value, double start, double count)
        {
            // The start is 1-based. Mid("abcdef", 2, 3) gives startIndex 1 and endIndex 3, which
            // is "bcd". A span that runs past the end is cut off at the end of the text.
            int startIndex = (int)start - 1;
            int charCount = (int)count;
            int endIndex = startIndex + charCount - 1;

            if (charCount <= 0)
            {
                return string.Empty;
            }

            // A start below 1 gives an empty string rather than being moved up to 1.
            if (startIndex < 0)
            {
                return string.Empty;
            }

            if (endIndex >= value.Length)
            {
                if (startIndex >= value.Length)
                {
                    return string.Empty;
                }

                return value.Substring(startIndex);
            }

            return value.Substring(startIndex, charCount);
        }

        /// <summary>
        /// Gets the length of the string.
        /// </summary>
        /// <param name="value">The string to find the length of.</param>
        /// <returns>The character length of the string.</returns>
        public static double Len(string value)
        {
            if (value != null)
            {
                return value.Length;
            }
            else
            {
                return 0;
            }
        }

        /// <summary>
        /// Converts a string to all upper case letters.
        /// </summary>
        /// <param name="value">The string to convert.</param>
        /// <returns>The string converted to upper case.</returns>
        public static string Upper(string value)
        {
            if (value != null)
            {
                return value.ToUpper();
            }
            else
            {
                return string.Empty;
            }
        }

        /// <summary>
        /// Converts a string to all lower case letters.
        /// </summary>
        /// <param name="value">The string to convert.</param>
        /// <returns>The string converted to lower case.</returns>
        public static string Lower(string value)
        {
            if (value != null)
            {
                return value.ToLower();
            }
            else
            {
                return string.Empty;
            }
        }

        /// <summary>
        /// Determines whether two strings match exactly.
        /// </summary>
        /// <param name="value1">The first string to match.</param>
        /// <param name="value2">The second string to match.</param>
        /// <returns>True if the strings match; False if they do not.</returns>
        public static bool Exact(string value1, string value2)
        {
            // An ordinal, case-sensitive comparison. Two nulls count as equal.
            return string.Equals(value1, value2, StringComparison.Ordinal);
        }

        /// <summary>
        /// Finds a smaller string inside a larger string, starting a specified placed in the string.
        /// </summary>
        /// <param name="find">The string to look for in another string.</param>
        /// <param name="within">The string that is searched to find the other.</param>
        /// <param name="startIndex">The index in the string to begin searching.</param>
        /// <returns>The position in the string where the found string starts or returns NaN is the string isn't found.</returns>
        public static double Find(string find, string within, double startIndex)
        {
            return Find(find, within, startIndex, StringComparison.Ordinal);
        }

        private static double Find(string find, string within, double startIndex, System.StringComparison searchType)
        {
            // The start is 1-based and must lie within the text, otherwise the result is NaN. A
            // match is also returned as a 1-based position: finding "c" in "abc" gives 3.
            if (startIndex < 1 || startIndex > within.Length)
            {
                return double.NaN;
            }

            int retval = within.IndexOf(find, (int)startIndex - 1, searchType);
            if (retval == -1)
            {
                return double.NaN;
            }
            else
            {
                return retval + 1;
            }
        }

        /// <summary>
        /// Finds a smaller string inside a larger string.
        /// </summary>
        /// <param name="find">The string to look for in another string.</param>
        /// <param name="within">The string that is searched to find the other.</param>
        /// <returns>The position in the string where the found string starts or returns NaN is the string isn't found.</returns>
        public static double Find(string find, string within)
        {
            return Find(find, within, 1);
        }

        /// <summary>
        /// Replaces a portion of one string with antoher string.
        /// </summary>
        public static string Replace(string oldText, double startIndex, double charCount, string newText)
        {
            if (oldText == null)
            {
                oldText = string.Empty;
            }
            if (newText == null)
            {
                newText = string.Empty;
            }

            //Must decrement by one to account for whatever
            //weird position excel wants to use.
            startIndex--;

            //This will take care of any oddball calculations such as
            //bogus negative charCounts that wind up causing an exception.
            if (startIndex < 0)
            {
                startIndex = 0;
            }

            //If the index is greater than the length, just stop trying to replace
            if (startIndex > oldText.Length)
            {
                startIndex = oldText.Length;
            }

            //The char count can't be supersized either.
            if (startIndex + charCount > oldText.Length)
            {
                charCount = oldText.Length - startIndex;
            }
            var end = (int)(startIndex + charCount);
            return oldText.Substring(0, (int)startIndex) + newText + (end >= oldText.Length ? string.Empty : oldText.Substring(end));
        }

        /// <summary>
        /// Searches a string for another string using a case insensitive search.
        ///
        /// The search uses a starting search index of 1.
        /// </summary>
        /// <param name="find">The string to find.</param>
        /// <param name="within">The string to search within.</param>
        /// <returns>The one-based index where the string was found or NaN is the string isn't found.</returns>
        public static double Search(string find, string within)
        {
            return Search(find, within, 1);
        }

        /// <summary>
        /// Searches a string for another string using a case insensitive search.
        /// </summary>
        /// <param name="find">The string to find.</param>
        /// <param name="within">The string to search within.</param>
        /// <param name="startIndex">The one-based index to begin searching from.</param>
        /// <returns>The one-based index where the string was found or NaN is the string isn't found.</returns>
        public static double Search(string find, string within, double startIndex)
        {
            // Works like Find, but compares ordinally without regard to case.
            return Find(find, within, startIndex, StringComparison.OrdinalIgnoreCase);
        }

        /// <summary>
        /// Returns the inital specified string so it may be used to dimension something
        /// </summary>
        /// <param name="leftText">The text for the left end of the line</param>
        /// <param name="topText">The text for the top side of the line</param>
        /// <param name="rightText">The text for the right end of the line</param>
        /// <param name="bottomText">The text for the bottom side of the line</param>
        public static string DimensionText(string leftText, string topText, string rightText, string bottomText)
        {
            var retval = new List<string>();

            // Slots are numbered 1 for left, 2 for right, 3 for top and 4 for bottom. Entries are
            // joined with '|' in that order, and empty texts are left out.
            if (!string.IsNullOrEmpty(leftText))
                retval.Add(string.Format("SetText(1,{0})", leftText));
            if (!string.IsNullOrEmpty(rightText))
                retval.Add(string.Format("SetText(2,{0})", rightText));
            if (!string.IsNullOrEmpty(topText))
                retval.Add(string.Format("SetText(3,{0})", topText));
            if (!string.IsNullOrEmpty(bottomText))
                retval.Add(string.Format("SetText(4,{0})", bottomText));

            return string.Join("|", retval.ToArray());
        }

        /// <summary>
        /// Returns the inital specified string so it may be used to dimension something
        /// </summary>
        /// <param name="allText">The text for all ends of the line</param>
        public static string DimensionTextAll(string allText)
        {
            // Slot 5 applies the text to all sides.
            return string.Format("SetText(5,{0})", allText);
        }

        /// <summary>
        /// Replaces one piece of text with another piece of text.
        /// </summary>
        /// <param name="text">The source text to replace the value it.</param>
        /// <param name="oldText">The text to replace.</param>
        /// <param name="newText">The text to replace it with.</param>
        /// <param name="instanceNumber">The number of the instance to replace. 0 or less is all instances.</param>
        /// <returns>The new string value.</returns>
        public static string Substitute(string text, string oldText, string newText, double instanceNumber)
        {
            // An empty or null search text leaves the text unchanged.
            if (string.IsNullOrEmpty(oldText))
            {
                return text;
            }

            if (instanceNumber > 0)
            {
                var index = -1;
                var length = oldText.Length;

                // Finds the instanceNumber-th occurrence, counted from 1. Each search starts one
                // character after the previous match, so occurrences may overlap. If there are not
                // enough occurrences, the text is returned unchanged.
                for (var i = 0; i < instanceNumber; i++)
                {
                    index = text.IndexOf(oldText, index + 1);
                    if (index == -1)
                    {
                        return text;
                    }
                }
                // Replace takes a 1-based position, hence index + 1.
                return Replace(text, index + 1, length, newText);
            }
            else
            {
                // A zero or negative instance number replaces every occurrence.
                return text.Replace(oldText, newText);
            }
        }

        /// <summary>
        /// Replaces one piece of text with another piece of text.
        /// </summary>
        /// <param name="text">The source text to replace the value it.</param>
        /// <param name="oldText">The text to replace.</param>
        /// <param name="newText">The text to replace it with.</param>
        /// <returns>The new string value.</returns>
        public static string Substitute(string text, string oldText, string newText)
        {
            return Substitute(text, oldText, newText, -1);
        }

        /// <summary>
        /// Removes all spacing from a string except one space between words.
        /// </summary>
        /// <param name="value">The string to trim the spaces from.</param>
        /// <returns>The trimmed string.</returns>
        public static string Trim(string value)
        {
            var builder = "";
            var last = false;

            if (value == null)
            {
                return string.Empty;
            }

            var characters = value.ToCharArray();
            foreach (var character in characters)
            {
                // Runs of whitespace shrink to their first character, which is kept as it is, so a
                // tab stays a tab. Leading whitespace is always dropped because last starts out
                // false. The final Trim removes any single trailing whitespace character.
                if (char.IsWhiteSpace(character) && last != false)
                {
                    builder += character;
                    last = false;
                }

                else if (!char.IsWhiteSpace(character))
                {
                    builder += character;
                    last = true;
                }
            }
            return builder.Trim();
        }

        /// <summary>
        /// Converts any letter after a non-letter character to upper case.
        /// </summary>
        /// <param name="value">The string to be made 'proper'.</param>
        /// <returns>The 'proper' string.</returns>
        public static string Proper(string value)
        {
            var builder = new StringBuilder();
            var wasLastSpace = true;

            if (!string.IsNullOrEmpty(value))
            {
                for (int i = 0; i < value.Length; i++)
                {
                    char ch = value[i];

                    // Only the first letter after a non-letter is upper-cased. Other letters keep
                    // their case, so "o'neil" becomes "O'Neil".
                    if (wasLastSpace && char.IsLetter(ch))
                    {
                        ch = char.ToUpper(ch);
                        wasLastSpace = false;
                    }
                    else if (!char.IsLetter(ch))
                    {
                        wasLastSpace = true;
                    }

                    builder.Append(ch);
                }
            }

            return builder.ToString();
        }

        /// <summary>
        /// Formats a number into a two position decimal, commas optional.
        /// </summary>
        /// <param name="value">The value to be formatted.</param>
        /// <returns>The formatted string of the value.</returns>
        public static string Fixed(double value)
        {
            return Fixed(value, 2, false);
        }

        /// <summary>
        /// Formats a number into a decimals position decimal, commas optional.
        /// </summary>
        /// <param name="value">The value to be formatted.</param>
        /// <param name="decimals">The number of decimal positions to format.</param>
        /// <returns>The formatted string of the value.</returns>
        public static string Fixed(double value, double decimals)
        {
            return Fixed(value, decimals, false);
        }

        /// <summary>
        /// Formats a number into a decimals position decimal, commas optional.
        /// </summary>
        /// <param name="value">The value to be formatted.</param>
        /// <param name="decimals">The number of decimal positions to format.</param>
        /// <param name="noCommas">True to omit commas in formatted return value.</param>
        /// <returns>The formatted string of the value.</returns>
        public static string Fixed(double value, double decimals, bool noCommas)
        {
            // "N" adds group separators and "F" does not. Both use the current culture. decimals
            // is used as written, so 2 gives "N2".
            return value.ToString((noCommas ? "F" : "N") + decimals.ToString());
        }

        /// <summary>
        /// Formats a number into a two position decimal currency value.
        /// </summary>
        /// <param name="value">The value to format.</param>
        /// <returns>The formatted string of the value.</returns>
        public static string Dollar(double value)
        {
            return Dollar(value, 2);
        }

        /// <summary>
        /// Formats a number into a decimals position decimal currency value.
        /// </summary>
        /// <param name="value">The value to format.</param>
        /// <param name="decimals">The number of decimal positions to format.</param>
        /// <returns>The formatted string of the value.</returns>
        public static string Dollar(double value, double decimals)
        {
            // The value is rounded to the given number of places before being formatted as
            // currency in the current culture.
            return Math.Round(value, (int)decimals).ToString("C" + decimals.ToString());
        }

        /// <summary>
        /// Creates a string of the specified strings concatenated together.
        /// </summary>
        /// <param name="values">The values to concatenate.</param>
        /// <returns>The concatenated strings.</returns>
        public static string Concatenate(params object[] values)
        {
            return string.Concat(values);
        }

        /// <summary>
        /// Checks to see if the name is a valid file name or not.
        /// </summary>
        /// <param name="fileName">The file name to check.</param>
        /// <returns>True if a valid file name, otherwise false.</returns>
        public static bool IsValidFileName(string fileName)
        {
            // Upper-cases the name so that the reserved-name check and the character checks
            // compare text in one case.
            fileName = fileName.Trim().ToUpper();

            // Names longer than 259 characters are rejected, as are names that are empty after
            // trimming.
            if (fileName.Length > 259 || fileName.Length == 0)
                return false;

            if (fileName.Contains('\\'))
                return false;

            //All invalid characters in any file name
            foreach (char X in Path.GetInvalidFileNameChars())
            {
                if (fileName.Contains(X))
                    return false;
            }

            //These characters IN ADDITION to those present in Path.GetInvalidFileNameChars()
            //are not allowed in file names.  However, rather than a directly insert, we 
            //indirectly insert - because these ARE valid in path names.
            if (fileName.Contains(':'))
                return false;

            //A table of all reserved file names.
            //These are not allowed by the file system and cause lock errors.
            if (sReservedNames.Contains(fileName))
                return false;

            return true;
        }

        /// <summary>
        /// Checks to see if the directory is valid or not.
        /// </summary>
        /// <param name="dir">The directory to check.</param>
        /// <returns>True if a valid directory, otherwise false.</returns>
        public static bool IsValidDirectory(string dir)
        {
            return HasValidDirectoryStructure(dir) && !HasFileName(dir);
        }

        /// <summary>
        /// Checks to see if the path is valid or not.
        /// </summary>
        /// <param name="path">The path to check.</param>
        /// <returns>True if a valid path, otherwise false.</returns>
        public static bool IsValidPath(string path)
        {
            return HasValidDirectoryStructure(path) && HasFileName(path);
        }

        /// <summary>
        /// Checks to see if the name is a valid file name or not.
        /// </summary>
        /// <param name="fileName">The file name to check.</param>
        /// <returns>True if a valid file name, otherwise false.</returns>
        public static bool IsValidFileNameResult(string fileName)
        {
            if (fileName.Length > 259 || fileName.Length == 0)
                return false;

            // This variant neither trims nor upper-cases the name, and it does not check reserved
            // device names.
            if (fileName.Contains('\\'))
                return false;

            //All invalid characters in any file name
            foreach (char X in Path.GetInvalidFileNameChars())
            {
                //'*' is VALID, but must be handled differently.
                if (X != '*' && fileName.Contains(X))
                    return false;
            }

            //These characters IN ADDITION to those present in Path.GetInvalidFileNameChars()
            //are not allowed in file names.  However, rather than a directly insert, we 
            //indirectly insert - because these ARE valid in path names.
            if (fileName.Contains(':'))
                return false;


            // '*' is checked here, after the other characters, because the loop above skips it.
            if (fileName.Contains('*'))
            {
                // * cannot be used in a directory path
                //
                // Therefore:  a*.exe is not a valid directory path
                //             *.*  is not a valid directory path
                //
                // However:    *a.exe is a valid file name (as a mask)
                //             *.exe is a valid file name (as a mask)
                bool endMark = (fileName[0] == '*') && (fileName.LastIndexOf('*') == 0);
                bool startMark = (fileName[fileName.Length - 1] == '*') && (fileName.IndexOf('*') == fileName.Length - 1);
                bool middleMark = (fileName[0] == '*') && (fileName[fileName.Length - 1] == '*') && !fileName.Substring(1, fileName.Length - 2).Contains('*');

                //It is neither *.ext (ends) nor *filemask* (middle)
                if (!endMark && !startMark && !middleMark)
                    return false;

                //For *.ext
                // - need to check for exactly "*.*", these values are not valid for paths
                if (fileName.Contains('.'))
                {
                    string body = fileName.Substring(0, fileName.IndexOf('.'));
                    string tail = fileName.Substring(fileName.IndexOf('.') + 1);

                    if (body.Equals("*") && tail.Equals("*"))
                        return false;
                }
            }

            return true;
        }

        /// <summary>
        /// Checks to see if the email address is valid or not.
        /// Reference "http://www.regular-expressions.info/email.html" for
        /// a more detailed regular expression if needed.
        /// </summary>
        /// <param name="email">The email address to check.</param>
        /// <returns>True if a valid email address, otherwise false.</returns>
        public static bool IsValidEmailAddress(string email)
        {
            if (email.Length > 259 || email.Length == 0)
                return false;

            // Checks that both characters appear somewhere in the address; the dot is checked
            // again after the split, in the part after the '@'.
            if (!email.Contains('@') || !email.Contains('.'))
                return false;

            // Splits at the last '@'. The variable localPart holds the part before it, and domain
            // holds the part after it.
            int lastIndex = email.LastIndexOf('@');

            string localPart = email.Substring(0, lastIndex);
            string domain = email.Substring(lastIndex + 1);

            //64 is the maximum length of the local part of the email address.
            if (localPart.Length > 64)
                return false;

            //The first and the last character cannot be a dot
            if (localPart.StartsWith("."))
                return false;
            if (localPart.EndsWith("."))
                return false;

            // The part before the '@' must not contain any of these characters, and must not
            // contain two dots in a row.
            string[] invalidCharacters = { "..", "@", "(", ")", "[", "]", "\\", ";", ":", ",", "<", ">" };
            foreach (string character in invalidCharacters)
            {
                if (localPart.Contains(character))
                    return false;
            }

            //Make sure the dot exists in the second half
            if (!domain.Contains('.'))
                return false;

            string[] domainLabels = domain.Split('.');
            foreach (string item in domainLabels)
            {
                if (item.Length == 0)
                    return false;
            }
            return true;
        }

        /// <summary>
        /// Checks if the given input string satisfies the given regex pattern.
        /// </summary>
        public static bool IsMatch(string input, string pattern)
        {
            // The pattern is compiled on every call, and matching is case-sensitive unless the
            // pattern sets an option.
            return new Regex(pattern).IsMatch(input);
        }

        /// <summary>
        /// Checks to see if the specified path is a valid realitve path.
        /// </summary>
        /// <param name="path">The relative path to check.</param>
        /// <returns>Whether or not the path is valid.</returns>
        public static bool IsValidRelativePathResult(string path)
        {
            if (path.Length > 259 || path.Length == 0)
                return false;

            //All invalid characters in any file name
            foreach (char X in Path.GetInvalidPathChars())
            {
                if (path.Contains(X))
                    return false;
            }

            //A relative path needs to be either to a file or a directory.
            if (path.EndsWith("\\"))
                return true;

            string[] components;

            // Leading backslashes are removed before splitting, so that the last component is
            // found the same way for "\\x", "\x" and "x".
            if (path.StartsWith("\\\\"))
            {
                components = path.Substring(2).Split('\\');
            }
            else if (path.StartsWith("\\"))
            {
                components = path.Substring(1).Split('\\');
            }
            else
            {
                components = path.Split('\\');
            }

            // A path whose last component contains a '.' is rejected.
            if (components[components.Length - 1].Contains('.'))
                return false;

            return true;
        }

        /// <summary>
        /// Makes a color value with constraints on the RGB value.
        /// </summary>
        /// <param name="r">The red component of the color to be.</param>
        /// <param name="g">The green component of the color to be.</param>
        /// <param name="b">The blue component of the color to be.</param>
        /// <returns>The generated color as a string.</returns>
        public static string Color(double r, double g, double b)
        {
            CapValue(0, 255, ref r);
            CapValue(0, 255, ref g);
            CapValue(0, 255, ref b);

            // The result is three numbers separated by '|', for example "255|0|128". Fractional
            // inputs are kept as they are.
            return r + "|" + g + "|" + b;
        }

        /// <summary>
        /// Gets the appropriate new line string based on the caller's environment.
        /// </summary>
        /// <returns>The new line string.</returns>
        public static string NewLine()
        {
            return Environment.NewLine;
        }

        public static string Rept(string text, double numberTimes)
        {
            int count = (int)numberTimes;
            if (count < 0)
                count = 0;

            int capacity = text.Length * count;
            var builder = new System.Text.StringBuilder(capacity);
            // Inserts count copies of the text in one step. numberTimes is truncated, so 2.7 gives
            // two copies. A negative count gives an empty string.
            builder = builder.Insert(0, text, count);
            return builder.ToString();
        }

        /// <summary>
        /// Returns a table of reserved file names used to determine
        /// if a given file name is valid or not.
        /// </summary>
        /// <returns>A hash of file names that are reserved.</returns>
        private static HashSet<string> GetReservedNames()
        {
            // Lookups ignore case, so "con" is found as well as "CON".
            var names = new HashSet<string>(StringComparer.OrdinalIgnoreCase);

            //DOS devices...
            names.Add("CON");
            names.Add("PRN");
            names.Add("AUX");
            names.Add("CLOCK$");
            names.Add("NUL");

            // Adds COM0 through COM9 and LPT0 through LPT9.
            for (int X = 0; X < 10; X++)
            {
                names.Add("COM" + X);
                names.Add("LPT" + X);
            }

            return names;
        }

        private static string FormatDouble(double value, string format)
        {
            // Otherwise, if there are no metacharacters
            // the format is returned as it is.
            if (format.Length > 0)
            {
                // A format with neither '#' nor '?' is returned as literal text, trimmed.
                if (format.IndexOfAny(new char[] { '#', '?' }) == -1)
                {
                    return format.Trim();
                }
            }

            #region
            // Supports the '?' metacharacter

            if (format.Length == 1)
            {
                // A lone '?' or '#' gives the value rounded to a whole number, with halves rounded
                // away from zero. For example, 2.5 gives "3".
                if (format[0] == '?' || format[0] == '#')
                {
                    var roundedValue = Math.Round(value, 0, MidpointRounding.AwayFromZero);
                    return (roundedValue.ToString());
                }
            }

            // Fraction format. Within "?/?", the '?' run before the '/' stands for the numerator
            // and the '?' run after it stands for the denominator. Digits written after the '/',
            // as in "?/8", fix the denominator instead.
            if (format.Contains('?'))
            {
                int fromFractionBar = -1;
                int numerBegin = -1;
                int denoBegin = -1;
                int denoEnd = -1;

                //Obtain the specified numerator precision
                StringBuilder numerPrecision = new StringBuilder();

                //Determines if a precision value has been specified for the current numerator
                bool requiresNumerPrecision = false;

                #region Traverse Format String

                for (int pos = 0; pos < format.Length; pos++)
                {
                    char curChar = format[pos];

                    if (curChar == '?')
                    {
                        // A '?' after the end of the denominator invalidates
                        // the numerator and denominator positions found so far.
                        if (denoEnd > 0)
                        {
                            numerBegin = -1;
                            denoBegin = -1;
                            break;
                        }

                        if (numerBegin < 0)
                        {
                            numerBegin = pos;
                        }
                        else if (fromFractionBar > 0 && denoBegin < 0)
                        {
                            denoBegin = pos;
                        }
                    }
                    else
                    {
                        //What's the value of specified numerator
                        if (requiresNumerPrecision)
                        {
                            if (char.IsNumber(curChar))
                            {
                                numerPrecision.Append(curChar);
                                continue;
                            }
                            requiresNumerPrecision = false;
                        }


                        if (denoBegin > 0 && denoEnd < 0)
                        {
                            denoEnd = pos;
                        }
                        else if (numerBegin >= 0 && fromFractionBar < 0)
                        {
                            fromFractionBar = pos;
                        }


                        //What is specified precision for a given numerator
                        if (('/' == curChar) && (fromFractionBar > 0) && (denoBegin < 0))
                        {
                            // Sets a flag so that digits directly after the '/' are collected as a
                            // fixed denominator rather than treated as denominator placeholders.
                            requiresNumerPrecision = true;
                        }
                    }
                }
                #endregion

                if (fromFractionBar > 0)
                {
                    if (denoEnd < 0 && denoBegin > 0)
                        denoEnd = format.Length;

                    //
                    // Decimal Component
                    //
                    double decimZero = Math.Abs(Math.Round(value - Math.Truncate(value), 12));

                    double denominator = 1;

                    if (!double.TryParse(numerPrecision.ToString(), out denominator))
                    {
                        // With no fixed denominator, the denominator comes from the decimal
                        // digits: 0.5 gives 10, and 0.125 gives 1000.
                        denominator = GetDenominator(decimZero); //Denominator from decimal number
                    }

                    double numerator = 0;


                    if (decimZero > 0)
                    {
                        numerator = Math.Round(decimZero * denominator);

                        //Simplify, unless the denominator is fixed
                        double gcf = numerPrecision.Length > 0 ? 1 : GetGreatestCommonFactor(numerator, denominator);

                        denominator = denominator / gcf;
                        numerator = numerator / gcf;

                        int expectedLength = (denoEnd - denoBegin);


                        //If the number of digits of the denominator exceeds the specified denominator length
                        //we prefer to calculate the fraction quotent mathematically using continuing fractions...
                        //
                        //   Therefore, now represent this value as the best "acceptable" fraction
                        //   allowable given the Format requirements.
                        bool fromForm = numerPrecision.Length > 0 || ((int)(GetUnits(denominator)) <= expectedLength);


                        if (!fromForm)
                        {
                            double[] fraction = FindFraction(Math.Abs(Math.Round(value - Math.Truncate(value), 12)), expectedLength);

                            numerator = fraction[0];
                            denominator = fraction[1];
                        }

                        // With nothing before the numerator, the whole part goes into it: 2.75 gives 11/4.
                        if (numerBegin == 0) numerator += Math.Abs(Math.Truncate(value)) * denominator;

                        string multiDeno = format;

                        if (denoBegin > 0)
                        {
                            //Replace Denominator
                            multiDeno = multiDeno.Remove(denoBegin, denoEnd - denoBegin);
                            multiDeno = multiDeno.Insert(denoBegin, denominator.ToString());
                        }

                        //Replace Numerator
                        multiDeno = multiDeno.Remove(numerBegin, fromFractionBar - numerBegin);
                        multiDeno = multiDeno.Insert(numerBegin, numerator.ToString());

                        // The rebuilt format no longer contains '?', so the recursive call moves
                        // on to the '#' or plain handling.
                        return FormatDouble(Math.Truncate(value), multiDeno);
                    }
                }

                // Reached when there is no fraction bar or no fractional part. The '?'
                // placeholders are cut out of the format before it is formatted again.
                return FormatDouble(value, format.Remove(numerBegin, denoEnd > 0 ? denoEnd - numerBegin : format.Length - numerBegin));
            }
            #endregion

            #region
            // Supports the '#' metacharacter for COMMON denominators

            else if (format.Contains('#'))
            {
                int beginMeta = -1, endMeta = -1;

                for (int pos = 0; pos < format.Length && endMeta == -1; pos++)
                {
                    char curChar = format[pos];

                    switch (curChar)
                    {
                        case '#':
                        case '.':
                        case ',':
                        case '0':
                            if (beginMeta == -1)
                                beginMeta = pos;
                            break;
                        default:
                            if ((curChar == ' ') && beginMeta != -1)
                            {
                                endMeta = pos;
                                break;
                            }
                            else
                            {
                                break;
                            }
                    }
                }

                if (endMeta == -1)
                    endMeta = format.Length;

                string placeholder = format.Substring(beginMeta, endMeta - beginMeta);

                StringBuilder format2 = new StringBuilder();

                // The placeholder's own "#,#" gives the integer part its group separators.
                string formData = value.ToString(placeholder);

                // Only the integer part is kept here. The decimals are built separately below
                // so that each '#' and '0' placeholder can be honoured.
                format2.Append(((formData.Contains(".")) ? formData.Substring(0, formData.IndexOf(".")) : formData));

                int beginDecimal = -1;

                int leadingInd = placeholder.IndexOf("#.");
                int restrictInd = placeholder.IndexOf("0.");

                //Determine the Decimal separator
                if (leadingInd < restrictInd)
                {
                    beginDecimal = leadingInd != -1 ? leadingInd : restrictInd;
                }
                else
                {
                    beginDecimal = restrictInd != -1 ? restrictInd : leadingInd;
                }

                if (beginDecimal >= 0)
                {
                    beginDecimal += 2;

                    format2.Append('.');

                    // At most 12 decimal places are used, matching the rounding used elsewhere in
                    // this class.
                    int decimalLength = Math.Min(12, placeholder.Length - beginDecimal);

                    var dataFormat = new System.Globalization.NumberFormatInfo()
                    {
                        NumberDecimalDigits = decimalLength
                    };

                    string decimalValue = Math.Round(Math.Abs(value - Math.Truncate(value)), decimalLength).ToString("N", dataFormat);

                    if (decimalValue != "0")
                    {
                        // Drops the leading "0." so that only the decimal digits remain.
                        decimalValue = decimalValue.Remove(0, 2);
                        StringBuilder format3 = new StringBuilder();

                        int insertPos = 0;

                        for (int Y = 0; Y + beginDecimal < placeholder.Length; Y++)
                        {
                            char curChar = placeholder[Y + beginDecimal];

                            bool needsNumber = placeholder.Substring(Y).ToCharArray().Any(fChar => fChar != '#');

                            int decimalValueLength = decimalValue.Length + (insertPos * -1);

                            if (Y >= decimalValueLength && !needsNumber)
                                break;

                            //This is necessary to determine if zeroes are necessary
                            bool hasNonZero = decimalValue.Substring(Y + insertPos).ToCharArray().Any(ch => ch != '0');

                            char val = (Y < decimalValueLength) ? decimalValue[Y + insertPos] : curChar;

                            // '#' shows a digit only when that digit or any digit after it is not
                            // zero, so trailing zeros are dropped. '0' always shows a digit. Any
                            // other character is copied as a literal, and insertPos moves back so
                            // that no digit is used up.
                            if (curChar == '#')
                            {
                                //Number mathching requirements
                                if (Y < decimalValueLength && ((val != '0') || hasNonZero))
                                    format3.Append(val);
                            }
                            else if (curChar == '0')
                            {
                                format3.Append(val);
                            }
                            else
                            {
                                format3.Append(curChar);
                                insertPos--;
                            }
                        }

                        if (format3.Length > 0)
                        {
                            format2.Append(format3.ToString());
                        }
                    }
                }

                format = format.Remove(beginMeta, endMeta - beginMeta);
                format = format.Insert(beginMeta, format2.ToString());

                // Formats again after splicing. The result is returned through the plain branch
                // once the format no longer contains metacharacters.
                return FormatDouble(value, format);
            }
            #endregion

            return value.ToString(format).Trim();
        }

        ///
        /// GetGreatestCommonFactor:
        ///       Converts two given numeric values into their greatest common factor.
        /// 
        ///         GetGreatestCommonFactor(16, 24) --> 8. 
        /// 
        private static double GetGreatestCommonFactor(double value1, double value2)
        {
            double compVal1 = value1;
            double compVal2 = value2;

            // Returns 0 when either value is 0, so callers must not divide by the result in that
            // case. Signs are ignored.
            if (compVal1 == 0 || compVal2 == 0)
                return 0;

            if (compVal1 < 0)
                compVal1 = -compVal1;

            if (compVal2 < 0)
                compVal2 = -compVal2;

            // Uses repeated subtraction, the subtraction form of Euclid's method, taking the smaller
            // value away in one step as many times as leaves the larger above 0, so that twelve-digit
            // values end quickly. For 16 and 24 the pairs run (16,8), (8,8), giving 8.
            while (true)
            {
                if (compVal1 > compVal2)
                {
                    compVal1 = compVal1 - compVal2 * Math.Ceiling(compVal1 / compVal2 - 1);
                }
                else if (compVal1 < compVal2)
                {
                    compVal2 = compVal2 - compVal1 * Math.Ceiling(compVal2 / compVal1 - 1);
                }
                else
                {
                    break;
                }
            }

            return compVal1;
        }

        /// <summary>
        /// Computes and returns the units position (e.g., the length of the integer value)
        /// 
        /// e.g., 
        ///       GetUnits(537.23) ==> 3
        /// </summary>
        /// <param name="value">The value to measure.</param>
        /// <returns>The number of digits of the integer part.</returns>
        private static double GetUnits(double value)
        {
            double compVal = value;

            if (compVal == 0)
                return 0;

            if (compVal < 0)
                compVal = -compVal;

            double units = 0;

            // Counts the digits of the integer part. Any value below 1, as well as 0, gives 0.
            while (compVal >= 1)
            {
                compVal = compVal / 10;
                units++;
            }
            return units;
        }

        /// <summary>
        /// Finds the numerator and denominator pair, with a denominator of
        /// denoLimit digits, that comes closest to the specified decimal number.
        /// </summary>
        private static double[] FindFraction(double decimalNumber, int denoLimit)
        {
            // If no candidate comes closer than an error of 1.0, both entries stay at -1.
            double[] bestFraction = { -1, -1 }; //0: numer, 1: deno
            double numerator = 0;
            double denominator = 1;

            double deno = GetDenominator(decimalNumber);

            //error difference value to minimize value
            double minimize = 1.0;

            // Tries every denominator with exactly denoLimit digits, starting at 10^(denoLimit-1).
            // For a limit of 2 this is 10 through 99. An exact match ends the search early.
            for (double multiQuotent = Math.Pow(10, denoLimit - 1.0); multiQuotent <= (Math.Pow(10, denoLimit) - 1.0); multiQuotent++)
            {
                // Works out as round(decimalNumber * multiQuotent), the numerator nearest to the
                // value for this denominator.
                numerator = (int)(Math.Round((decimalNumber * (multiQuotent / deno)) * deno));

                denominator = multiQuotent;


                //Given denominators, determine if the numerator is the exact precision
                double newRatio = numerator / denominator;

                if (newRatio == decimalNumber)
                    return new double[] { numerator, denominator };

                double minDiff = Math.Abs(newRatio - decimalNumber);

                if (minDiff < minimize)
                {
                    minimize = minDiff;
                    bestFraction = new double[] { numerator, denominator };

                }
            }
            return bestFraction;



        }

        /// <summary>
        /// Determine the denominator from decimal fraction
        /// </summary>
        /// <returns>{0.###} --> 1000</returns>
        private static long GetDenominator(double fraction)
        {
            long denominator = 1;

            // Multiplies by 10 until the value is whole, rounding to 12 places at each step so
            // that binary noise cannot keep the loop going. For example, 0.125 takes three steps
            // and gives 1000.
            while (fraction != Math.Truncate(fraction))
            {
                fraction = Math.Round((fraction * 10), 12);
                denominator *= 10;
            }
            return denominator;
        }

        /// <summary>
        /// Replaces one string with another.
        /// </summary>
        /// <param name="value">The entire string.</param>
        /// <param name="oldValue">The string that is to be replaced.</param>
        /// <param name="newValue">The replacement string.</param>
        /// <returns>The fixed string.</returns>
        private static string ReplaceString(string value, string oldValue, string newValue)
        {
            int ind = 0;

            do
            {
                // Matching ignores case. The search resumes at the start of the inserted text.
                ind = value.IndexOf(oldValue, ind, StringComparison.OrdinalIgnoreCase);

                if (ind >= 0)
                {
                    value = value.Remove(ind, oldValue.Length);
                    value = value.Insert(ind, newValue);
                }
            }
            while (ind >= 0);

            return value;
        }

        /// <summary>
        /// Checks to see if the directory verifies without checking the entire structure.
        /// </summary>
        /// <param name="dir">The directory to check.</param>
        /// <returns>True if valid, otherwise false.</returns>
        private static bool HasValidDirectoryStructure(string dir)
        {
            // The value is trimmed and upper-cased here only. IsValidFileName does the same for
            // each entry.
            dir = dir.Trim().ToUpper();

            //All invalid characters in any file name
            foreach (char X in Path.GetInvalidPathChars())
            {
                if (dir.Contains(X))
                    return false;
            }
            //Check for multiple colons
            int colonCount = 0;
            foreach (char c in dir.ToCharArray())
            {
                if (c == ':')
                {
                    colonCount++;
                }
            }
            // A single colon is accepted only at index 1, as in the drive form "C:". A colon
            // anywhere else, or more than one colon, is rejected.
            if (colonCount == 1 && dir.LastIndexOf(':') != 1)
            {
                return false;
            }
            else if (colonCount > 1)
            {
                return false;
            }

            if (dir.Length > 259 || dir.Length == 0)
                return false;

            int start = 0;

            //Determine if the path is valid
            if (Path.IsPathRooted(dir))
            {
                // For a UNC path such as "\\SERVER\SHARE", at least a server and a share are
                // needed. The check starts at index 2 so that the two empty entries before the
                // server name are skipped.
                if (dir.StartsWith("\\\\"))
                {
                    if (dir.Length < 3)
                        return false;

                    var split = dir.Substring(2).Split('\\');

                    if (split.Length < 2)
                        return false;

                    start = 2;
                }
                else
                {
                    start = 1;
                }
            }
            else
            {
                if (dir.StartsWith("\\") || dir.StartsWith("/"))
                {
                    start = 1;
                }
            }

            string[] components = dir.Split('\\', '/');
            int end;

            // A trailing separator leaves an empty last entry, which is not checked.
            if (dir.EndsWith("\\") || dir.EndsWith("/"))
                end = components.Length - 1;
            else
                end = components.Length;

            for (int X = start; X < end; X++)
            {
                string entry = components[X];

                // Each directory level has to pass the file-name rules, so a reserved device name
                // such as "CON" is rejected at any level.
                if (!IsValidFileName(entry))
                    return false;
            }

            return true;
        }

        /// <summary>
        /// Determines if the string is a file or not.
        /// </summary>
        /// <param name="path">The string to check.</param>
        /// <returns>True if it's a file, otherwise false.</returns>
        private static bool HasFileName(string path)
        {
            if (path.Length == 0 || path.Equals(string.Empty) || path == null)
            {
                return false;
            }

            // A trailing backslash means a directory, so there is no file name.
            if (path.EndsWith("\\"))
            {
                return false;
            }

            //Grab the last string after the last backslash.
            string lastComp = path.Substring(path.LastIndexOf('\\') + 1, path.Length - path.LastIndexOf('\\') - 1);

            //Can't contain any invalid characters.
            foreach (char c in Path.GetInvalidFileNameChars())
            {
                if (lastComp.Contains(c))
                {
                    return false;
                }
            }

            //Folders cannot contain '.' characters at the end as they are 
            //treated to mean files so we have to return false.
            if (!lastComp.Contains(".") || lastComp.EndsWith("."))
            {
                return false;
            }

            return true;
        }

        /// <summary>
        /// Gets the file name without its extension.
        /// </summary>
        private static string ExtractFileNameWithoutExtension(string fileName)
        {
            string name = "";

            foreach (var c in fileName)
            {
                if (c == '.')
                {
                    return name;
                }

                name += c;
            }
            return null;
        }

        /// <summary>
        /// Gets the file extension without the filename.
        /// </summary>
        private static string ExtractExtensionWithoutFileName(string fileName)
        {
            string ext = "";
            if (!fileName.Contains(".") && !fileName.EndsWith("."))
            {
                return null;
            }

            // Returns the text after the last '.'. Returns an empty string when the name ends with
            // '.'.
            for (int i = fileName.LastIndexOf('.') + 1; i < fileName.Length; i++)
            {
                ext += fileName[i];
            }

            return ext;
        }

        private static void CapValue(double min, double max, ref double value)
        {
            // Values below min become 0 rather than min. With the 0 to 255 range used in Color
            // these are the same.
            value = ((value < min) ? 0 : ((value > max) ? max : value));
        }
    }
}
