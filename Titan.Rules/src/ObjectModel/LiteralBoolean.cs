/*
 * A literal node holding a settable bool, which ToStringImpl writes back as rule text.
 */
using System;

namespace Titan.Rules.ObjectModel
{
    /// <summary>
    /// Represents a Boolean (True/False) literal.
    /// </summary>
    public sealed class LiteralBoolean : LiteralBase
    {
        private bool mValue;

        public bool Value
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
            // Culture plays no part: false yields FALSE and true yields TRUE, the same text as
            // TRUE_STRING and FALSE_STRING in Constants.
            if (mValue == false)
            {
                return "FALSE";
            }

            return "TRUE";
        }
    }
}
