/*
 * Named function-call node with an argument array. It renders as Name(arg1<separator> arg2 ...),
 * using the culture's list separator followed by a space, e.g. MAX(a, b) when the separator is a
 * comma.
 */
using System.Text;
using System.Globalization;

namespace Titan.Rules.ObjectModel
{
	public sealed class CallOperation : NodeBase
	{
		private string mName;
		public string Name
		{
			get
			{
				return mName;
			}
			set
			{
				mName = value;
			}
		}

		private NodeBase[] mArguments;
		public NodeBase[] Arguments
		{
			// Returns a shallow copy, so callers cannot replace the stored elements. The setter
			// keeps the array it is given.
			get
			{
				if (mArguments != null)
					return (NodeBase[])mArguments.Clone();

				return null;
			}
			set
			{
				mArguments = value;
			}
		}

		internal override string ToStringImpl(CultureInfo ci)
		{
			string strListSeperator = ci.TextInfo.ListSeparator;
			StringBuilder sbValue = new StringBuilder();

			sbValue.Append(mName);
			sbValue.Append('(');

			for (int i = 0; i < mArguments.Length; i++)
			{
				if (i != 0)
				{
					sbValue.Append(strListSeperator);
					sbValue.Append(' ');
				}

				sbValue.Append(mArguments[i].ToString(ci));
			}

			sbValue.Append(')');
			return sbValue.ToString();
		}
	}
}
