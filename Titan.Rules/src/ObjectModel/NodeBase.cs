/*
 * Root of the expression tree. Every node carries source positions and renders itself as formula
 * text for a given culture through ToStringImpl.
 */
using System.Globalization;

namespace Titan.Rules.ObjectModel
{
	public abstract class NodeBase
	{
		internal NodeBase()
		{
		}

		/// <summary>
		/// Each position defaults to -1 until it is set. Only code inside this assembly can assign
		/// positions.
		/// </summary>
		int mStartIndex = -1;
		public int StartIndex
		{
			get
			{
				return mStartIndex;
			}
			internal set
			{
				mStartIndex = value;
			}
		}

		int mEndIndex = -1;
		public int EndIndex
		{
			get
			{
				return mEndIndex;
			}
			internal set
			{
				mEndIndex = value;
			}
		}

		int mOuterStartIndex = -1;
		public int OuterStartIndex
		{
			get
			{
				return mOuterStartIndex;
			}
			internal set
			{
				mOuterStartIndex = value;
			}
		}

		int mOuterEndIndex = -1;
		public int OuterEndIndex
		{
			get
			{
				return mOuterEndIndex;
			}
			internal set
			{
				mOuterEndIndex = value;
			}
		}

		/// <summary>
		/// Both overloads use the current UI culture when no culture is given, so the list
		/// separators follow that culture.
		/// </summary>
		public override sealed string ToString()
		{
			return ToStringImpl(CultureInfo.CurrentUICulture);
		}

		public string ToString(CultureInfo ci)
		{
			if (ci == null)
				return ToStringImpl(CultureInfo.CurrentUICulture);

			return ToStringImpl(ci);
		}

		internal abstract string ToStringImpl(CultureInfo ci);
	}
}
