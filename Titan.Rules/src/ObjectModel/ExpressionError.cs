/*
 * Node that records a parse error of a given kind over a source range. It has no text form, so
 * calling ToString on it throws NotSupportedException.
 */
using System;
using Titan.Rules.Common;

namespace Titan.Rules.ObjectModel
{
	public sealed class ExpressionError : NodeBase
	{
		private ExpressionErrorType mType;

		internal ExpressionError(ExpressionErrorType type, int startIndex, int endIndex)
		{
			mType = type;

			StartIndex = startIndex;
			EndIndex = endIndex;
		}

		public ExpressionErrorType Type
		{
			get
			{
				return mType;
			}
		}

		internal override string ToStringImpl(System.Globalization.CultureInfo ci)
		{
			throw new NotSupportedException();
		}
	}
}
