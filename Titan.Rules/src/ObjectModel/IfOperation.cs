/*
 * Three-part conditional node that renders as
 * IF(condition<separator>valueIfTrue<separator>valueIfFalse). It uses the culture's list separator
 * with no spaces, e.g. IF(a,b,c) for a comma separator. All three children are rendered, so each
 * one is read during ToString.
 */
using System.Text;
using Titan.Rules.Common;

namespace Titan.Rules.ObjectModel
{
	public sealed class IfOperation : NodeBase
	{
		internal override string ToStringImpl(System.Globalization.CultureInfo ci)
		{
			string strListSeperator = ci.TextInfo.ListSeparator;
			StringBuilder sbValue = new StringBuilder();

			sbValue.AppendFormat("{0}({1}{2}{3}{4}{5})", "IF", mCondition.ToString(ci), strListSeperator, mValueIfTrue.ToString(ci), strListSeperator, mValueIfFalse.ToString(ci));
			return sbValue.ToString();
		}

		private NodeBase mCondition;
		public NodeBase Condition
		{
			get
			{
				return mCondition;
			}
			set
			{
				mCondition = value;
			}
		}

		private NodeBase mValueIfTrue;
		public NodeBase ValueIfTrue
		{
			get
			{
				return mValueIfTrue;
			}
			set
			{
				mValueIfTrue = value;
			}
		}

		private NodeBase mValueIfFalse;
		public NodeBase ValueIfFalse
		{
			get
			{
				return mValueIfFalse;
			}
			set
			{
				mValueIfFalse = value;
			}
		}
	}
}
