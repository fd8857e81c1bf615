/*
 * A literal node holding a settable double, which ToStringImpl writes back as rule text.
 */
using Titan.Rules.Common;

namespace Titan.Rules.ObjectModel
{
    /// <summary>
    /// Represents a number literal.
    /// </summary>
    public sealed class LiteralNumber : LiteralBase
    {
        private double mValue;

        public double Value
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
            // Unlike the Boolean and string literals, this passes the caller's culture on to the
            // formatting.
            return GlobalizationUtil.ConvertToString(mValue, ci);
        }
    }
}
