/*
 * A literal node holding a settable string, which ToStringImpl writes back as quoted rule text.
 */
using System;

namespace Titan.Rules.ObjectModel
{
    /// <summary>
    /// Represents a string literal.
    /// </summary>
    public sealed class LiteralString : LiteralBase
    {
        private string mValue;

        public string Value
        {
            get
            {
                return mValue;
            }

            set
            {
                mValue = value;
            }
        }

        internal override string ToStringImpl(System.Globalization.CultureInfo ci)
        {
            // Each embedded quote is doubled, so a"b becomes "a""b"; if Value was never set,
            // Replace is called on null and throws.
            return '"' + mValue.Replace("\"", "\"\"") + '"';
        }
    }
}
