/*
 * Node for a two-condition ANDALSO. It renders in call syntax as ANDALSO(first<separator>second),
 * using the culture's list separator with no space, e.g. ANDALSO(a,b) when that separator is a
 * comma.
 */
using System.Text;
using Titan.Rules.Common;

namespace Titan.Rules.ObjectModel
{
	public sealed class AndAlsoOperation : NodeBase
	{
		internal override string ToStringImpl(System.Globalization.CultureInfo ci)
		{
			string strListSeperator = ci.TextInfo.ListSeparator;
			StringBuilder sbValue = new StringBuilder();

			sbValue.AppendFormat("{0}({1}{2}{3})", "ANDALSO", mCondition1.ToString(ci), strListSeperator, mCondition2.ToString(ci));
			return sbValue.ToString();
		}

		private NodeBase mCondition1;
		public NodeBase Condition1
		{
			get
			{
				return mCondition1;
			}
			set
			{
				mCondition1 = value;
			}
		}

		private NodeBase mCondition2;
		public NodeBase Condition2
		{
			get
			{
				return mCondition2;
			}
			set
			{
				mCondition2 = value;
			}
		}
	}
}
