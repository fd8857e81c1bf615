/*
 * String constants for rule keywords: a global marker, Boolean literal text, conditional and
 * short-circuit operator names, and value conversion and error test names.
 */
namespace Titan.Rules.Common
{
    internal static class Constants
    {
        public const string GLOBAL_STRING = "Global";
        public const string TRUE_STRING = "TRUE";
        public const string FALSE_STRING = "FALSE";

        public const string IF_STRING = "IF";
        public const string AND_ALSO_STRING = "ANDALSO";
        public const string OR_ELSE_STRING = "ORELSE";

        /// <summary>
        /// STRING here matches the name ConvertStringOperation passes to its base constructor.
        /// </summary>
        public const string VALUE_STRING = "VALUE";
        public const string NUMBER_STRING = "NUMBER";
        public const string STRING_STRING = "STRING";
        public const string BOOLEAN_STRING = "BOOLEAN";
        public const string DATETIME_STRING = "DATETIME";
        public const string ISERROR_STRING = "ISERROR";
    }
}
