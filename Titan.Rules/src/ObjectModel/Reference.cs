using System;

namespace Titan.Rules.ObjectModel
{
    /// <remarks>
    /// This is a reference to a property/field etc.
    /// </remarks>
    public sealed class Reference : NodeBase
    {
        private bool mIsGlobal;
        private string[] mPath;
        private string mExtender;

        public bool IsGlobal
        {
            get
            {
                return mIsGlobal;
            }

            set
            {
                mIsGlobal = value;
            }
        }

        public string[] Path
        {
            get
            {
                return mPath;
            }

            set
            {
                mPath = value;
            }
        }

        public string Extender
        {
            get
            {
                return mExtender;
            }

            set
            {
                mExtender = value;
            }
        }

        /// <summary>
        /// Builds the text form: a leading '!' when global, then the path parts joined with '!',
        /// then ':' and the extender.
        /// </summary>
        internal override string ToStringImpl(System.Globalization.CultureInfo ci)
        {
            string result = String.Empty;

            if (mIsGlobal == true)
            {
                result += '!';
            }

            if (mPath != null)
            {
                result += String.Join("!", mPath);

                // The extender is written only when a path exists, so an extender on a reference
                // with a null path is dropped.
                if (mExtender != null)
                {
                    result += ':' + mExtender;
                }
            }

            return result;
        }
    }
}
