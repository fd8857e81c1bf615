/*
 * Base for one-operand nodes. Call-style nodes render as NAME(inner), and the others render as a
 * prefix symbol followed by the inner text. ISERROR and VALUE are call-style subclasses.
 * EmptyArgument is a separate node that renders as nothing.
 */
namespace Titan.Rules.ObjectModel
{
	public abstract class UnaryOperationBase : NodeBase
	{
		private bool mIsCall;
		private string mRepresentation;
		private NodeBase mInnerNode;

		internal UnaryOperationBase(string representation, bool isCall)
		{
			mRepresentation = representation;
			mIsCall = isCall;
		}

		public NodeBase InnerExpression
		{
			get
			{
				return mInnerNode;
			}
			set
			{
				mInnerNode = value;
			}
		}

		public bool IsCall
		{
			get
			{
				return mIsCall;
			}
		}

		public string Representation
		{
			get
			{
				return mRepresentation;
			}
		}

		internal override string ToStringImpl(System.Globalization.CultureInfo ci)
		{
			// The inner text is added unchanged, so a negated x renders as -x.
			if (IsCall)
				return string.Format("{0}({1})", mRepresentation, mInnerNode.ToString(ci));
			else
				return string.Format("{0}{1}", mRepresentation, mInnerNode.ToString(ci));
		}
	}

	public sealed class IsErrorOperation : UnaryOperationBase
	{
		public IsErrorOperation()
			: base("ISERROR", true)
		{
		}
	}

	/// <summary>
	/// Inside a CallOperation this node leaves a blank slot, e.g. arguments [empty, b] give F(, b).
	/// </summary>
	public sealed class EmptyArgument : NodeBase
	{
		internal override string ToStringImpl(System.Globalization.CultureInfo ci)
		{
			return string.Empty;
		}
	}

	public sealed class ValueOperation : UnaryOperationBase
	{
		public ValueOperation()
			: base("VALUE", true)
		{
		}
	}
}
