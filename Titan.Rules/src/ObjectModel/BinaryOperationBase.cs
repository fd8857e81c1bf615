/*
 * Base for infix binary nodes. Each subclass fixes a precedence, an associativity flag and an
 * operator symbol. ToStringImpl joins the two operand texts around the symbol and adds parentheses
 * only where they are needed to keep the tree's grouping.
 */
namespace Titan.Rules.ObjectModel
{
	public abstract class BinaryOperationBase : NodeBase
	{
		private readonly int mPrecedence;
		private readonly bool mIsAssociative;
		private readonly string mRepresentation;
		private NodeBase mLeftHandSide;
		private NodeBase mRightHandSide;

		internal BinaryOperationBase(int precedence, bool isAssociative, string representation)
		{
			mPrecedence = precedence;
			mRepresentation = representation;
			mIsAssociative = isAssociative;
		}

		public NodeBase LeftHandSide
		{
			get
			{
				return mLeftHandSide;
			}
			set
			{
				mLeftHandSide = value;
			}
		}

		public NodeBase RightHandSide
		{
			get
			{
				return mRightHandSide;
			}
			set
			{
				mRightHandSide = value;
			}
		}

		public bool IsAssociative
		{
			get
			{
				return mIsAssociative;
			}
		}

		public int Precedence
		{
			get
			{
				return mPrecedence;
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
			string strLeftHandSide = LeftHandSide.ToString(ci);
			string strRightHandSide = RightHandSide.ToString(ci);

			// A left child with lower precedence is wrapped, e.g. a Concatenate (2) under an Add
			// (3) gives (a&b)+c. At equal precedence it stays bare, so a Divide under a Multiply
			// on the left gives a/b*c.
			if (LeftHandSide is BinaryOperationBase && ((BinaryOperationBase)LeftHandSide).Precedence < this.Precedence)
				strLeftHandSide = '(' + strLeftHandSide + ')';

			// The right child is also wrapped at equal precedence unless both operators are
			// associative, so a Divide under a Multiply on the right gives a*(b/c).
			if (RightHandSide is BinaryOperationBase)
				if (((BinaryOperationBase)RightHandSide).Precedence < this.Precedence || !(IsAssociative & ((BinaryOperationBase)RightHandSide).IsAssociative))
					strRightHandSide = '(' + strRightHandSide + ')';

			return strLeftHandSide + this.mRepresentation + strRightHandSide;
		}
	}

	public sealed class AddOperation : BinaryOperationBase
	{
		public AddOperation()
			: base(3, true, "+")
		{
		}
	}
}
