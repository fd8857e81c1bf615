/*
 * Converts rule text into an ExpressionTree using a culture-aware tokenizer and a
 * recursive-descent parser with six precedence levels. Parse loads the first token, then passes
 * one shared ParseContext down the level methods. Each level calls the next tighter level, reads
 * the operand it left in CurrentNode, and wraps it as the left side of any operator of its own.
 * Every method leaves the tokenizer on the first token it has not consumed and reports through a
 * three-way result whether such a token exists. Errors, references and custom calls collect in the
 * context and are copied into the returned tree, so faulty rules still give a tree, while blank
 * text gives null.
 */
namespace Titan.Rules.ObjectModel
{
    using System;
    using System.Collections.Generic;
    using System.Diagnostics;
    using System.Globalization;
    using System.Text;

    using Titan.Rules.Common;

    /// <summary>
    /// Turns rule text into an ExpressionTree by recursive descent. Precedence runs from level 0
    /// (comparisons, loosest) through level 1 (&amp;), level 2 (+ -), level 3 (* /) and level 4 (^)
    /// to level 5 (unary signs, parentheses, names, calls and literals, tightest). Each level
    /// parses the next tighter level first, then its own "prime" tail.
    /// </summary>
    public static class ExpressionParser
    {
        /// <summary>
        /// Parses with the current UI culture, which decides the list separator, the decimal
        /// separator and the boolean words.
        /// </summary>
        public static ExpressionTree Parse(string rule)
        {
            // The cast only gives the null literal a type. The two-argument overload then replaces
            // null with CurrentUICulture, so this call tokenizes exactly like Parse(rule,
            // CultureInfo.CurrentUICulture).
            return ExpressionParser.Parse(rule, (CultureInfo)null);
        }

        /// <summary>
        /// Throws ArgumentNullException for a null rule. Through the tokenizer constructor, it
        /// throws ArgumentException when the culture's list, decimal or group separator is not
        /// exactly one character. Problems in the rule text itself are not thrown; they are
        /// returned as entries in the tree's error list.
        /// </summary>
        public static ExpressionTree Parse(string rule, CultureInfo culture)
        {
            if (rule == null)
            {
                throw new ArgumentNullException("rule");
            }

            if (culture == null)
            {
                // The culture is needed before tokenizing because the tokenizer reads the list and
                // decimal separators from it. The same rule text can therefore split into
                // different tokens under different cultures.
                culture = CultureInfo.CurrentUICulture;
            }

            // The tokenizer starts before the first character and holds no token until Next is
            // called. The call below must therefore come before any level reads Type, StartIndex
            // or EndIndex.
            ExpressionTokenizer tokenStream = new ExpressionTokenizer(culture, rule);

            // A rule that is empty or holds only whitespace yields no first token, so null is
            // returned instead of a tree. Callers must handle null separately from a tree that has
            // errors.
            if (!tokenStream.Next())
            {
                return null;
            }

            // The context is created only after the first token is loaded, because every level
            // begins by reading the current token. CurrentNode is still null at this point and is
            // set by the first operand that level 5 builds.
            ParseContext parseContext = new ParseContext(culture, tokenStream);

            // A result of Empty means the token stream ran out right after a complete expression,
            // so there is nothing left to check. Only a result of Success can leave unread tokens
            // behind.
            if (ExpressionParser.ParseInternal_Level0(parseContext) == ParseResultOuter.Success)
            {
                // Reached for input such as "1 2". Level 5 reads 1 and moves onto 2. No prime tail
                // handles a number token, so each level returns Success with 2 still current, and
                // the leftover tokens are found here.
                if (parseContext.TokenStream.Type != ExpressionTokenType.None)
                {
                    // Reports every leftover token as one error. The span runs from the first
                    // leftover token to the end of the last one, which the loop below finds by
                    // draining the stream. For "1 2 3" the span covers "2 3".
                    int tailStartIndex = parseContext.TokenStream.StartIndex;
                    int tailEndIndex;

                    // The do-while captures the end of each token before advancing. Once Next
                    // returns false, the tokenizer resets its indexes to -1, so the last real end
                    // index must already be stored.
                    do
                    {
                        tailEndIndex = parseContext.TokenStream.EndIndex;
                    } while (parseContext.TokenStream.Next());

                    // Both ends of the span are inclusive. In "1 2 3" the characters sit at 0, 2
                    // and 4, so the error runs from 2 to 4. No further TailingTokens entry can
                    // follow, because the stream is now drained.
                    parseContext.Errors.Add(new ExpressionError(ExpressionErrorType.TailingTokens, tailStartIndex, tailEndIndex));
                }
            }

            // The tree is built even when errors were recorded. CurrentNode may then be a partial
            // node, or an ExpressionError for an unterminated string.
            return new ExpressionTree(parseContext.CurrentNode, parseContext.Errors.ToArray(), parseContext.References.ToArray(), parseContext.Functions.ToArray());
        }

        #region Level 0

        /// <summary>
        /// Level 0 handles comparisons. The result is Empty when the stream ended inside the
        /// operand. The prime tail is then skipped, because no operator can follow.
        /// </summary>
        private static ParseResultOuter ParseInternal_Level0(ParseContext parseContext)
        {
            // Comparisons are the loosest level, so the whole left operand, with any &, arithmetic
            // and signs in it, is built by level 1 first. For "1+2<3", CurrentNode holds Add(1,2)
            // when control returns here.
            ParseResultOuter res1 = ExpressionParser.ParseInternal_Level1(parseContext); 

            switch (res1)
            {
                case ParseResultOuter.Success:
                    // The tail either leaves CurrentNode unchanged, when no comparison operator
                    // follows, or replaces it with a comparison node that has the old CurrentNode
                    // as its left-hand side.
                    var subRes = ExpressionParser.ParseInternal_Level0_Prime(parseContext);

                    if (subRes == ParseResultPrime.Success)
                    {
                        return ParseResultOuter.Success;
                    }

                    // A failed tail has already recorded its error, so this level adds nothing and
                    // only passes Fail upward. Outer levels likewise add no error of their own for
                    // it.
                    return ParseResultOuter.Fail;

                // Empty is passed upward unchanged. Outer levels then also skip their tails, and
                // Parse knows that no token remains to check for leftovers.
                case ParseResultOuter.Empty: return ParseResultOuter.Empty;
                case ParseResultOuter.Fail: return ParseResultOuter.Fail;
                // Only reached if the result holds a value outside the three named members of
                // ParseResultOuter.
                default: throw new InvalidOperationException();
            }
        }

        /// <summary>
        /// Handles the comparison operators, all left-associative. "1&lt;2=3" builds
        /// IsEqual(IsLesser(1,2),3). The operand that has just been parsed is always in CurrentNode
        /// and becomes the left-hand side.
        /// </summary>
        private static ParseResultPrime ParseInternal_Level0_Prime(ParseContext parseContext)
        {
            // The current token is whatever the left operand stopped on. Any token that is not one
            // of the six comparison types falls through to Success and stays current for an
            // enclosing caller. Examples are ')' for a parenthesised expression, or a list
            // separator inside a function call.
            switch (parseContext.TokenStream.Type)
            {
                #region <
                // The tokenizer gives "<=" and "<>" their own token types, so this case only sees
                // a lone '<'. Its start and end indexes are equal because the operator is one
                // character wide.
                case ExpressionTokenType.OpCmpIsLesser:
                    IsLesserComparison lvl0_compareIsLess = new IsLesserComparison(); 
                    lvl0_compareIsLess.LeftHandSide = parseContext.CurrentNode;
                    lvl0_compareIsLess.StartIndex = parseContext.TokenStream.StartIndex;
                    lvl0_compareIsLess.EndIndex = parseContext.TokenStream.EndIndex;
                    // The outer span runs from the start of the left operand to the end of the
                    // right operand. StartIndex and EndIndex cover only the operator token.
                    lvl0_compareIsLess.OuterStartIndex = lvl0_compareIsLess.LeftHandSide.OuterStartIndex;

                    // The right-hand side is parsed at level 1, so "a & b = c" groups as (a & b) =
                    // c. Both Success and Empty are accepted here, because Empty only means the
                    // operand ended the rule.
                    if (parseContext.TokenStream.Next() && ExpressionParser.ParseInternal_Level1(parseContext) != ParseResultOuter.Fail)
                    {
                        // The right operand was left in CurrentNode by level 1. It is copied into
                        // the node here, before CurrentNode is overwritten with the comparison
                        // itself.
                        lvl0_compareIsLess.RightHandSide = parseContext.CurrentNode;
                        lvl0_compareIsLess.OuterEndIndex = lvl0_compareIsLess.RightHandSide.OuterEndIndex;
                        // From here the comparison is the current node. A following comparison
                        // operator therefore takes the whole comparison as its left-hand side,
                        // which makes the chain left-associative.
                        parseContext.CurrentNode = lvl0_compareIsLess;

                        // Recursing on the next operator keeps the chain left-associative. When
                        // the stream has ended, control breaks to Success with the new node as the
                        // result.
                        if (parseContext.TokenStream.Type != ExpressionTokenType.None)
                        {
                            // The result of the recursive call is returned directly. Its Fail
                            // carries the error recorded for a later operator in the same chain.
                            return ExpressionParser.ParseInternal_Level0_Prime(parseContext);
                        }
                    }
                    else
                    {
                        // Reached when an operator is the last token or its right operand fails.
                        // The position is -1, -1 because the error has no place in the text.
                        parseContext.Errors.Add(new ExpressionError(ExpressionErrorType.PrematureEndOfRule, -1, -1));
                        return ParseResultPrime.Fail;
                    }

                    // The break is reached when the right operand ended the rule. The comparison
                    // is complete and in CurrentNode, and the method returns Success below.
                    break;
                #endregion

                #region <=
                // The steps are the same as for '<'. The tokenizer produces this type for "<=", so
                // StartIndex is the '<' and EndIndex is the '='.
                case ExpressionTokenType.OpCmpIsLesserOrEqual:
                    IsLesserOrEqualComparison lvl0_compareIsLesserOrEqual = new IsLesserOrEqualComparison();
                    lvl0_compareIsLesserOrEqual.LeftHandSide = parseContext.CurrentNode;
                    lvl0_compareIsLesserOrEqual.StartIndex = parseContext.TokenStream.StartIndex;
                    lvl0_compareIsLesserOrEqual.EndIndex = parseContext.TokenStream.EndIndex;
                    lvl0_compareIsLesserOrEqual.OuterStartIndex = lvl0_compareIsLesserOrEqual.LeftHandSide.OuterStartIndex;

                    if (parseContext.TokenStream.Next() && ExpressionParser.ParseInternal_Level1(parseContext) != ParseResultOuter.Fail)
                    {
                        lvl0_compareIsLesserOrEqual.RightHandSide = parseContext.CurrentNode;
                        lvl0_compareIsLesserOrEqual.OuterEndIndex = lvl0_compareIsLesserOrEqual.RightHandSide.OuterEndIndex;
                        parseContext.CurrentNode = lvl0_compareIsLesserOrEqual;

                        if (parseContext.TokenStream.Type != ExpressionTokenType.None)
                        {
                            return ExpressionParser.ParseInternal_Level0_Prime(parseContext);
                        }
                    }
                    else
                    {
                        parseContext.Errors.Add(new ExpressionError(ExpressionErrorType.PrematureEndOfRule, -1, -1));
                        return ParseResultPrime.Fail;
                    }

                    break;
                #endregion

                #region >
                // The steps are the same as for '<'. A '>' that is not followed by '=' gives this
                // type, so its span is one character.
                case ExpressionTokenType.OpCmpIsGreater:
                    IsGreaterComparison lvl0_compareIsGreater = new IsGreaterComparison();
                    lvl0_compareIsGreater.LeftHandSide = parseContext.CurrentNode;
                    lvl0_compareIsGreater.StartIndex = parseContext.TokenStream.StartIndex;
                    lvl0_compareIsGreater.EndIndex = parseContext.TokenStream.EndIndex;
                    lvl0_compareIsGreater.OuterStartIndex = lvl0_compareIsGreater.LeftHandSide.OuterStartIndex;

                    if (parseContext.TokenStream.Next() && ExpressionParser.ParseInternal_Level1(parseContext) != ParseResultOuter.Fail)
                    {
                        lvl0_compareIsGreater.RightHandSide = parseContext.CurrentNode;
                        lvl0_compareIsGreater.OuterEndIndex = lvl0_compareIsGreater.RightHandSide.OuterEndIndex;
                        parseContext.CurrentNode = lvl0_compareIsGreater;

                        if (parseContext.TokenStream.Type != ExpressionTokenType.None)
                        {
                            return ExpressionParser.ParseInternal_Level0_Prime(parseContext);
                        }
                    }
                    else
                    {
                        parseContext.Errors.Add(new ExpressionError(ExpressionErrorType.PrematureEndOfRule, -1, -1));
                        return ParseResultPrime.Fail;
                    }
                    
                    break;
                #endregion

                #region >=
                // Produced for ">=". The operator span covers both characters, from the '>' to the
                // '='.
                case ExpressionTokenType.OpCmpIsGreaterOrEqual:
                    IsGreaterOrEqualComparison lvl0_compareIsGreaterOrEqual = new IsGreaterOrEqualComparison();
                    lvl0_compareIsGreaterOrEqual.LeftHandSide = parseContext.CurrentNode;
                    lvl0_compareIsGreaterOrEqual.StartIndex = parseContext.TokenStream.StartIndex;
                    lvl0_compareIsGreaterOrEqual.EndIndex = parseContext.TokenStream.EndIndex;
                    lvl0_compareIsGreaterOrEqual.OuterStartIndex = lvl0_compareIsGreaterOrEqual.LeftHandSide.OuterStartIndex;

                    if (parseContext.TokenStream.Next() && ExpressionParser.ParseInternal_Level1(parseContext) != ParseResultOuter.Fail)
                    {
                        lvl0_compareIsGreaterOrEqual.RightHandSide = parseContext.CurrentNode;
                        lvl0_compareIsGreaterOrEqual.OuterEndIndex = lvl0_compareIsGreaterOrEqual.RightHandSide.OuterEndIndex;
                        parseContext.CurrentNode = lvl0_compareIsGreaterOrEqual;

                        if (parseContext.TokenStream.Type != ExpressionTokenType.None)
                        {
                            return ExpressionParser.ParseInternal_Level0_Prime(parseContext);
                        }
                    }
                    else
                    {
                        parseContext.Errors.Add(new ExpressionError(ExpressionErrorType.PrematureEndOfRule, -1, -1));
                        return ParseResultPrime.Fail;
                    }
                    
                    break;
                #endregion

                #region =
                // A single '=' is always a comparison in this grammar. There is no assignment, so
                // "a=b" builds IsEqual(a,b).
                case ExpressionTokenType.OpCmpIsEqual:
                    IsEqualComparison lvl0_compareIsEqual = new IsEqualComparison();
                    lvl0_compareIsEqual.LeftHandSide = parseContext.CurrentNode;
                    lvl0_compareIsEqual.StartIndex = parseContext.TokenStream.StartIndex;
                    lvl0_compareIsEqual.EndIndex = parseContext.TokenStream.EndIndex;
                    lvl0_compareIsEqual.OuterStartIndex = lvl0_compareIsEqual.LeftHandSide.OuterStartIndex;

                    if (parseContext.TokenStream.Next() && ExpressionParser.ParseInternal_Level1(parseContext) != ParseResultOuter.Fail)
                    {
                        lvl0_compareIsEqual.RightHandSide = parseContext.CurrentNode;
                        lvl0_compareIsEqual.OuterEndIndex = lvl0_compareIsEqual.RightHandSide.OuterEndIndex;
                        parseContext.CurrentNode = lvl0_compareIsEqual;

                        if (parseContext.TokenStream.Type != ExpressionTokenType.None)
                        {
                            return ExpressionParser.ParseInternal_Level0_Prime(parseContext);
                        }
                    }
                    else
                    {
                        parseContext.Errors.Add(new ExpressionError(ExpressionErrorType.PrematureEndOfRule, -1, -1));
                        return ParseResultPrime.Fail;
                    }
                    
                    break;
                #endregion

                #region <>
                // Produced only for "<>", the one not-equal spelling the tokenizer recognises. Its
                // span covers both characters.
                case ExpressionTokenType.OpCmpIsNotEqual:
                    IsNotEqualComparison lvl0_compareIsNotEqual = new IsNotEqualComparison();
                    lvl0_compareIsNotEqual.LeftHandSide = parseContext.CurrentNode;
                    lvl0_compareIsNotEqual.StartIndex = parseContext.TokenStream.StartIndex;
                    lvl0_compareIsNotEqual.EndIndex = parseContext.TokenStream.EndIndex;
                    lvl0_compareIsNotEqual.OuterStartIndex = lvl0_compareIsNotEqual.LeftHandSide.OuterStartIndex;

                    if (parseContext.TokenStream.Next() && ExpressionParser.ParseInternal_Level1(parseContext) != ParseResultOuter.Fail)
                    {
                        lvl0_compareIsNotEqual.RightHandSide = parseContext.CurrentNode;
                        lvl0_compareIsNotEqual.OuterEndIndex = lvl0_compareIsNotEqual.RightHandSide.OuterEndIndex;
                        parseContext.CurrentNode = lvl0_compareIsNotEqual;

                        if (parseContext.TokenStream.Type != ExpressionTokenType.None)
                        {
                            return ExpressionParser.ParseInternal_Level0_Prime(parseContext);
                        }
                    }
                    else
                    {
                        parseContext.Errors.Add(new ExpressionError(ExpressionErrorType.PrematureEndOfRule, -1, -1));
                        return ParseResultPrime.Fail;
                    }
                    
                    break;
                #endregion
            }

            // Reached when the current token is not a comparison, or through a break after a chain
            // ended with the rule. In both cases CurrentNode holds the finished result of this
            // level.
            return ParseResultPrime.Success;
        }

        #endregion

        #region Level 1

        /// <summary>
        /// Level 1 handles the &amp; text join. It sits between comparisons and arithmetic, so "1+2
        /// &amp; 3" joins the sum with 3.
        /// </summary>
        private static ParseResultOuter ParseInternal_Level1(ParseContext parseContext)
        {
            // Arithmetic is parsed first. When level 2 returns Empty, the rule ended right after
            // the arithmetic, and no & can follow. In that case the tail is skipped entirely.
            ParseResultOuter res1 = ExpressionParser.ParseInternal_Level2(parseContext);

            switch (res1)
            {
                case ParseResultOuter.Success:
                    var subRes = ExpressionParser.ParseInternal_Level1_Prime(parseContext);

                    if (subRes == ParseResultPrime.Success)
                    {
                        return ParseResultOuter.Success;
                    }

                    return ParseResultOuter.Fail;

                case ParseResultOuter.Empty: return ParseResultOuter.Empty;
                case ParseResultOuter.Fail: return ParseResultOuter.Fail;
                default: throw new InvalidOperationException();
            }
        }

        /// <summary>
        /// The &amp; join is left-associative. "a&amp;b&amp;c" builds Concat(Concat(a,b),c).
        /// </summary>
        private static ParseResultPrime ParseInternal_Level1_Prime(ParseContext parseContext)
        {
            // Only OpCat is handled here. Any other token, such as a comparison operator, is left
            // current for level 0 to examine.
            if (parseContext.TokenStream.Type == ExpressionTokenType.OpCat)
            {
                ConcatenateOperation lvl1_concat = new ConcatenateOperation();
                lvl1_concat.LeftHandSide = parseContext.CurrentNode;
                lvl1_concat.StartIndex = parseContext.TokenStream.StartIndex;
                lvl1_concat.EndIndex = parseContext.TokenStream.EndIndex;
                lvl1_concat.OuterStartIndex = lvl1_concat.LeftHandSide.OuterStartIndex;

                // The right operand is taken from level 2, so arithmetic on the right is finished
                // before joining.
                if (parseContext.TokenStream.Next() && ExpressionParser.ParseInternal_Level2(parseContext) != ParseResultOuter.Fail)
                {
                    // For "a&b+c", CurrentNode is Add(b,c) here, because level 2 consumed the
                    // whole sum before returning.
                    lvl1_concat.RightHandSide = parseContext.CurrentNode;
                    lvl1_concat.OuterEndIndex = lvl1_concat.RightHandSide.OuterEndIndex;
                    parseContext.CurrentNode = lvl1_concat;

                    // Recursion continues only while tokens remain. The new concatenation becomes
                    // the left side of the next &, if there is one.
                    if (parseContext.TokenStream.Type != ExpressionTokenType.None)
                    {
                        return ExpressionParser.ParseInternal_Level1_Prime(parseContext);
                    }
                }
                else
                {
                    // Covers both a trailing "&" and a right operand whose own parse failed. In
                    // the second case the operand has usually recorded its own error first, so the
                    // list then holds two entries for one problem.
                    parseContext.Errors.Add(new ExpressionError(ExpressionErrorType.PrematureEndOfRule, -1, -1));
                    return ParseResultPrime.Fail;
                }
            }

            return ParseResultPrime.Success;
        }

        #endregion

        #region Level 2

        /// <summary>
        /// Level 2 handles addition and subtraction.
        /// </summary>
        private static ParseResultOuter ParseInternal_Level2(ParseContext parseContext)
        {
            // Multiplication and division are parsed first. For "2*3+4", the tail below therefore
            // starts with Mul(2,3) as its left operand.
            ParseResultOuter res1 = ExpressionParser.ParseInternal_Level3(parseContext);

            switch (res1)
            {
                case ParseResultOuter.Success:
                    var subRes = ExpressionParser.ParseInternal_Level2_Prime(parseContext);
                    
                    if (subRes == ParseResultPrime.Success)
                    {
                        return ParseResultOuter.Success;
                    }
                    
                    return ParseResultOuter.Fail;
                
                case ParseResultOuter.Empty: return ParseResultOuter.Empty;
                case ParseResultOuter.Fail: return ParseResultOuter.Fail;
                default: throw new InvalidOperationException();
            }
        }

        /// <summary>
        /// Addition and subtraction are left-associative. "10-4-3" builds Sub(Sub(10,4),3), which
        /// gives 3 and not 9.
        /// </summary>
        private static ParseResultPrime ParseInternal_Level2_Prime(ParseContext parseContext)
        {
            // Here + and - are always binary. A sign at the start of an operand is read by level 5
            // before this tail sees any token.
            switch (parseContext.TokenStream.Type)
            {
                // For "1+2", StartIndex and EndIndex of the node are both 1, the position of the
                // single '+' character.
                case ExpressionTokenType.OpAdd:
                    AddOperation lvl2_add = new AddOperation();
                    lvl2_add.LeftHandSide = parseContext.CurrentNode;
                    lvl2_add.StartIndex = parseContext.TokenStream.StartIndex;
                    lvl2_add.EndIndex = parseContext.TokenStream.EndIndex;
                    lvl2_add.OuterStartIndex = lvl2_add.LeftHandSide.OuterStartIndex;

                    // The right operand is taken from level 3, so "1+2*3" groups as 1+(2*3).
                    if (parseContext.TokenStream.Next() && ExpressionParser.ParseInternal_Level3(parseContext) != ParseResultOuter.Fail)
                    {
                        // After level 3 returns, the right operand is in CurrentNode. It is stored
                        // in the node before the node replaces it as current.
                        lvl2_add.RightHandSide = parseContext.CurrentNode;
                        lvl2_add.OuterEndIndex = lvl2_add.RightHandSide.OuterEndIndex;
                        parseContext.CurrentNode = lvl2_add;

                        if (parseContext.TokenStream.Type != ExpressionTokenType.None)
                        {
                            // Recursing on the next operator turns "1+2-3" into Sub(Add(1,2),3).
                            // The Add node is current when the '-' is examined, so it becomes the
                            // left side.
                            return ExpressionParser.ParseInternal_Level2_Prime(parseContext);
                        }
                    }
                    else
                    {
                        parseContext.Errors.Add(new ExpressionError(ExpressionErrorType.PrematureEndOfRule, -1, -1));
                        return ParseResultPrime.Fail;
                    }
                    break;

                // For "1--2", this case takes the first '-'. Level 3 then reaches level 5, which
                // reads the second '-' as a sign, giving Sub(1,Negate(2)).
                case ExpressionTokenType.OpSub:
                    SubtractOperation lvl2_sub = new SubtractOperation();
                    lvl2_sub.LeftHandSide = parseContext.CurrentNode;
                    lvl2_sub.StartIndex = parseContext.TokenStream.StartIndex;
                    lvl2_sub.EndIndex = parseContext.TokenStream.EndIndex;
                    lvl2_sub.OuterStartIndex = lvl2_sub.LeftHandSide.OuterStartIndex;

                    if (parseContext.TokenStream.Next() && ExpressionParser.ParseInternal_Level3(parseContext) != ParseResultOuter.Fail)
                    {
                        lvl2_sub.RightHandSide = parseContext.CurrentNode;
                        lvl2_sub.OuterEndIndex = lvl2_sub.RightHandSide.OuterEndIndex;
                        parseContext.CurrentNode = lvl2_sub;

                        if (parseContext.TokenStream.Type != ExpressionTokenType.None)
                        {
                            return ExpressionParser.ParseInternal_Level2_Prime(parseContext);
                        }
                    }
                    else
                    {
                        parseContext.Errors.Add(new ExpressionError(ExpressionErrorType.PrematureEndOfRule, -1, -1));
                        return ParseResultPrime.Fail;
                    }
                    break;
            }

            return ParseResultPrime.Success;
        }
        #endregion

        #region Level 3

        /// <summary>
        /// Level 3 handles multiplication and division.
        /// </summary>
        private static ParseResultOuter ParseInternal_Level3(ParseContext parseContext)
        {
            // Exponentiation is parsed first. For "2*3^2", the multiplication's left operand is 2,
            // and its right operand is Pow(3,2), built by level 4.
            ParseResultOuter res1 = ExpressionParser.ParseInternal_Level4(parseContext);

            switch (res1)
            {
                case ParseResultOuter.Success:
                    var subRes = ExpressionParser.ParseInternal_Level3_Prime(parseContext);

                    if (subRes == ParseResultPrime.Success)
                    {
                        return ParseResultOuter.Success;
                    }

                    return ParseResultOuter.Fail;

                case ParseResultOuter.Empty: return ParseResultOuter.Empty;
                case ParseResultOuter.Fail: return ParseResultOuter.Fail;
                default: throw new InvalidOperationException();
            }
        }

        /// <summary>
        /// Multiplication and division are left-associative. "8/4/2" builds Div(Div(8,4),2), which
        /// gives 1.
        /// </summary>
        private static ParseResultPrime ParseInternal_Level3_Prime(ParseContext parseContext)
        {
            switch (parseContext.TokenStream.Type)
            {
                // The right operand comes from level 4, so "6/2^2" gives Div(6,Pow(2,2)), which is
                // 1.5.
                case ExpressionTokenType.OpMul:
                    MultiplyOperation lvl3_mul = new MultiplyOperation();
                    lvl3_mul.LeftHandSide = parseContext.CurrentNode;
                    lvl3_mul.StartIndex = parseContext.TokenStream.StartIndex;
                    lvl3_mul.EndIndex = parseContext.TokenStream.EndIndex;
                    lvl3_mul.OuterStartIndex = lvl3_mul.LeftHandSide.OuterStartIndex;

                    if (parseContext.TokenStream.Next() && ExpressionParser.ParseInternal_Level4(parseContext) != ParseResultOuter.Fail)
                    {
                        lvl3_mul.RightHandSide = parseContext.CurrentNode;
                        lvl3_mul.OuterEndIndex = lvl3_mul.RightHandSide.OuterEndIndex;
                        parseContext.CurrentNode = lvl3_mul;

                        if (parseContext.TokenStream.Type != ExpressionTokenType.None)
                        {
                            // Recursing keeps "8/4*2" as Mul(Div(8,4),2), which gives 4, instead
                            // of dividing 8 by 8.
                            return ExpressionParser.ParseInternal_Level3_Prime(parseContext);
                        }
                    }
                    else
                    {
                        parseContext.Errors.Add(new ExpressionError(ExpressionErrorType.PrematureEndOfRule, -1, -1));
                        return ParseResultPrime.Fail;
                    }
                    break;

                // Division nodes are built exactly like multiplication nodes. The divisor is not
                // examined at parse time, so a zero divisor is accepted here.
                case ExpressionTokenType.OpDiv:
                    DivideOperation lvl3_div = new DivideOperation();
                    lvl3_div.LeftHandSide = parseContext.CurrentNode;
                    lvl3_div.StartIndex = parseContext.TokenStream.StartIndex;
                    lvl3_div.EndIndex = parseContext.TokenStream.EndIndex;
                    lvl3_div.OuterStartIndex = lvl3_div.LeftHandSide.OuterStartIndex;

                    if (parseContext.TokenStream.Next() && ExpressionParser.ParseInternal_Level4(parseContext) != ParseResultOuter.Fail)
                    {
                        lvl3_div.RightHandSide = parseContext.CurrentNode;
                        lvl3_div.OuterEndIndex = lvl3_div.RightHandSide.OuterEndIndex;
                        parseContext.CurrentNode = lvl3_div;

                        if (parseContext.TokenStream.Type != ExpressionTokenType.None)
                        {
                            return ExpressionParser.ParseInternal_Level3_Prime(parseContext);
                        }
                    }
                    else
                    {
                        parseContext.Errors.Add(new ExpressionError(ExpressionErrorType.PrematureEndOfRule, -1, -1));
                        return ParseResultPrime.Fail;
                    }
                    break;
            }

            return ParseResultPrime.Success;
        }

        #endregion

        #region Level 4

        /// <summary>
        /// Level 4 handles ^.
        /// </summary>
        private static ParseResultOuter ParseInternal_Level4(ParseContext parseContext)
        {
            // Level 5 yields one complete operand, including any leading signs or a parenthesised
            // group, before ^ is considered.
            ParseResultOuter res1 = ExpressionParser.ParseInternal_Level5(parseContext);

            switch (res1)
            {
                case ParseResultOuter.Success:
                    var subRes = ExpressionParser.ParseInternal_Level4_Prime(parseContext);

                    if (subRes == ParseResultPrime.Success)
                    {
                        return ParseResultOuter.Success;
                    }

                    return ParseResultOuter.Fail;

                case ParseResultOuter.Empty: return ParseResultOuter.Empty;
                case ParseResultOuter.Fail: return ParseResultOuter.Fail;
                default: throw new InvalidOperationException();
            }
        }

        /// <summary>
        /// ^ is left-associative here as well. "2^3^2" builds Pow(Pow(2,3),2), which gives 64.
        /// </summary>
        private static ParseResultPrime ParseInternal_Level4_Prime(ParseContext parseContext)
        {
            // Only ^ is handled. Any other token returns Success and is left for level 3 or a
            // looser level.
            if (parseContext.TokenStream.Type == ExpressionTokenType.OpPwr)
            {
                ExponentiateOperation lvl4_pow = new ExponentiateOperation();
                lvl4_pow.LeftHandSide = parseContext.CurrentNode;
                lvl4_pow.StartIndex = parseContext.TokenStream.StartIndex;
                lvl4_pow.EndIndex = parseContext.TokenStream.EndIndex;
                lvl4_pow.OuterStartIndex = lvl4_pow.LeftHandSide.OuterStartIndex;

                // The exponent is parsed at level 5, so a sign binds tighter than ^. "-2^2"
                // becomes Pow(Negate(2),2), which gives 4.
                if (parseContext.TokenStream.Next() && ExpressionParser.ParseInternal_Level5(parseContext) != ParseResultOuter.Fail)
                {
                    lvl4_pow.RightHandSide = parseContext.CurrentNode;
                    lvl4_pow.OuterEndIndex = lvl4_pow.RightHandSide.OuterEndIndex;
                    parseContext.CurrentNode = lvl4_pow;

                    if (parseContext.TokenStream.Type != ExpressionTokenType.None)
                    {
                        // A further ^ wraps this node as its left side. That recursion is what
                        // makes "2^3^2" evaluate as Pow(Pow(2,3),2).
                        return ExpressionParser.ParseInternal_Level4_Prime(parseContext);
                    }
                }
                else
                {
                    parseContext.Errors.Add(new ExpressionError(ExpressionErrorType.PrematureEndOfRule, -1, -1));
                    return ParseResultPrime.Fail;
                }
            }

            return ParseResultPrime.Success;
        }

        #endregion

        #region Level 5

        /// <summary>
        /// Level 5 handles unary signs, parenthesised expressions, references, function calls and
        /// literals. After it consumes a token, the stream has moved one step on. The result is
        /// Empty when that step hit the end of the rule.
        /// </summary>
        private static ParseResultOuter ParseInternal_Level5(ParseContext parseContext)
        {
            // Each case either builds exactly one operand node into CurrentNode and advances past
            // its last token, or records an error and returns Fail. Tokens that cannot start an
            // operand, such as ')', '*', ':' or a list separator, reach the default case.
            switch (parseContext.TokenStream.Type)
            {
                #region +
                // A unary plus adds no node. The operand is parsed as if the plus were absent, and
                // "++5" gives the literal 5.
                case ExpressionTokenType.OpAdd:
                    // The recursive call also handles parentheses, names and further signs. For
                    // "+(1)", the result is just the literal 1, with no node for the plus.
                    if (parseContext.TokenStream.Next())
                    {
                        return ExpressionParser.ParseInternal_Level5(parseContext);
                    }
                    else
                    {
                        // Reached when the sign is the last token, as in a rule that is just "+"
                        // or that ends in "2*+".
                        parseContext.Errors.Add(new ExpressionError(ExpressionErrorType.PrematureEndOfRule, -1, -1));
                        return ParseResultOuter.Fail;
                    }
                #endregion

                #region -
                // The start of the minus sign is saved before advancing, because the Negate node's
                // spans begin there.
                case ExpressionTokenType.OpSub:
                    int lvl5_sub_startIndex = parseContext.TokenStream.StartIndex;

                    if (parseContext.TokenStream.Next())
                    {
                        // Unary signs nest through recursion. "--5" gives Negate(Negate(5)).
                        ParseResultOuter sub_res1 = ExpressionParser.ParseInternal_Level5(parseContext);

                        // Only Fail stops here. Empty still means a complete operand is in
                        // CurrentNode, as in "-5" at the end of a rule.
                        if (sub_res1 == ParseResultOuter.Fail)
                        {
                            return ParseResultOuter.Fail;
                        }

                        NegateOperation lvl5_sub = new NegateOperation();
                        lvl5_sub.InnerExpression = parseContext.CurrentNode;
                        // The operator span covers only the '-' character. The outer span reaches
                        // to the end of the operand.
                        lvl5_sub.StartIndex = lvl5_sub.OuterStartIndex = lvl5_sub_startIndex;
                        // For "-5" at position 0, StartIndex is 0 and EndIndex is 1. OuterEndIndex
                        // comes from the literal 5, whose end index is 1.
                        lvl5_sub.EndIndex = lvl5_sub.StartIndex + 1;
                        lvl5_sub.OuterEndIndex = parseContext.CurrentNode.OuterEndIndex;
                        parseContext.CurrentNode = lvl5_sub;

                        // The operand's Empty passes through so that callers know the stream
                        // ended.
                        return sub_res1;
                    }
                    else
                    {
                        parseContext.Errors.Add(new ExpressionError(ExpressionErrorType.PrematureEndOfRule, -1, -1));
                        return ParseResultOuter.Fail;
                    }
                #endregion

                #region (

                // Parentheses add no node of their own. After the ')', CurrentNode is the inner
                // expression, and its outer span does not include either parenthesis.
                case ExpressionTokenType.SymParanLeft:
                    if (parseContext.TokenStream.Next())
                    {
                        // A parenthesised expression restarts at level 0, so any operator is
                        // allowed inside.
                        switch (ExpressionParser.ParseInternal_Level0(parseContext))
                        {
                            case ParseResultOuter.Fail: return ParseResultOuter.Fail;
                            // Empty here means the rule ended before any closing parenthesis could
                            // appear, as in "(1+2".
                            case ParseResultOuter.Empty:
                                parseContext.Errors.Add(new ExpressionError(ExpressionErrorType.PrematureEndOfRule, -1, -1));
                                return ParseResultOuter.Fail;

                            case ParseResultOuter.Success:
                                // The report points at the token found in place of ')'. If the
                                // stream has ended, that position is -1.
                                if (parseContext.TokenStream.Type != ExpressionTokenType.SymParanRight)
                                {
                                    // For "(1 2)", the inner parse stops on 2, so the error points
                                    // at index 3, where that token starts.
                                    parseContext.Errors.Add(new ExpressionError(ExpressionErrorType.ExpectedEndParanthesis, parseContext.TokenStream.StartIndex, parseContext.TokenStream.StartIndex));
                                    return ParseResultOuter.Fail;
                                }

                                // The ')' is consumed. Empty is returned when it was the last
                                // token.
                                if (parseContext.TokenStream.Next())
                                {
                                    return ParseResultOuter.Success;
                                }
                                else
                                {
                                    return ParseResultOuter.Empty;
                                }

                            default:
                                // Only reached for a result value outside the three named members
                                // of ParseResultOuter.
                                throw new Exception();
                        }
                    }
                    else
                    {
                        // A rule that ends with an opening parenthesis, such as "2*(", reports
                        // this error.
                        parseContext.Errors.Add(new ExpressionError(ExpressionErrorType.PrematureEndOfRule, -1, -1));
                        return ParseResultOuter.Fail;
                    }
                #endregion
 
                #region !

                // A leading '!' marks the following name as global. Anything else after it, or
                // the end of the rule, reports ExpectedName as after any other '!'.
                case ExpressionTokenType.SymScope:
                    // The token after '!' is examined only when Next succeeded. At the end of the
                    // rule, the type is None and the start index is -1, and the error below then
                    // carries that -1.
                    if (parseContext.TokenStream.Next() && parseContext.TokenStream.Type == ExpressionTokenType.NmRefName)
                    {
                        // The flag marks the whole reference as global. Any further '!' tokens
                        // read inside NameResolve only separate path segments.
                        return ExpressionParser.NameResolve(parseContext, true);
                    }
                    else
                    {
                        parseContext.Errors.Add(new ExpressionError(ExpressionErrorType.ExpectedName, parseContext.TokenStream.StartIndex, parseContext.TokenStream.StartIndex));
                        return ParseResultOuter.Fail;
                    }
                #endregion

                #region RefName
                // A bare name or a quoted name starts a reference path.
                case ExpressionTokenType.NmRefName:
                    // NameResolve reads this name and any following '!' or ':' parts. It also sets
                    // CurrentNode and adds the reference to the References list.
                    return ExpressionParser.NameResolve(parseContext, false);
                #endregion

                #region FuncName
                // The function name token already includes the '(' that follows it. The name text
                // itself excludes that character.
                case ExpressionTokenType.NmFuncName:
                    // For "Sum(", the string is "Sum". The built-in names below are compared
                    // against this text, and a custom call keeps it unchanged as its Name.
                    string funcName = parseContext.TokenStream.GetString();

                    #region IF
                    // Built-in names are matched without regard to case, using the invariant
                    // culture. Any other name becomes a custom CallOperation.
                    if (string.Compare(funcName, "IF", true, CultureInfo.InvariantCulture) == 0)
                    {
                        IfOperation lvl5_funIf = new IfOperation();
                        NodeBase[] lvl5_funIf_argumentsTmp = null;
                        // FunctionCall fills the argument array and the end index through its ref
                        // parameters. The null and 0 given here are only starting values.
                        int lvl5_funIf_endIndex = 0;

                        // The node's start is the first letter of the function name. Its outer
                        // span therefore runs from the name to the closing ')'.
                        lvl5_funIf.StartIndex = lvl5_funIf.OuterStartIndex = parseContext.TokenStream.StartIndex;
                        // The tokenizer's end index falls on the '(' that it consumed, so 1 is
                        // subtracted to end the span on the name itself.
                        lvl5_funIf.EndIndex = parseContext.TokenStream.EndIndex - 1;

                        // On Fail, FunctionCall has already recorded the error. The IF node is
                        // dropped and never becomes CurrentNode.
                        if (ExpressionParser.FunctionCall(parseContext, ref lvl5_funIf_argumentsTmp, ref lvl5_funIf_endIndex) == ParseResultPrime.Fail)
                        {
                            return ParseResultOuter.Fail;
                        }
                        else
                        {
                            // IF takes two or three arguments. With two, the false branch is the
                            // literal number 0.
                            if (lvl5_funIf_argumentsTmp.Length == 2)
                            {
                                lvl5_funIf.Condition = lvl5_funIf_argumentsTmp[0];
                                lvl5_funIf.ValueIfTrue = lvl5_funIf_argumentsTmp[1];
                                // This literal is created by the parser, not the tokenizer, so
                                // none of its indexes are set here.
                                lvl5_funIf.ValueIfFalse = new LiteralNumber() { Value = 0 };
                            }
                            else if (lvl5_funIf_argumentsTmp.Length == 3)
                            {
                                lvl5_funIf.Condition = lvl5_funIf_argumentsTmp[0];
                                lvl5_funIf.ValueIfTrue = lvl5_funIf_argumentsTmp[1];
                                lvl5_funIf.ValueIfFalse = lvl5_funIf_argumentsTmp[2];
                            }
                            else
                            {
                                // For too few arguments the error covers the IF name. For too many
                                // it covers the fourth argument.
                                int _errStart = lvl5_funIf.StartIndex, _errEnd = lvl5_funIf.EndIndex;

                                // For "IF(a,b,c,d)", the span of the fourth argument d becomes the
                                // error position, instead of the IF name.
                                if (lvl5_funIf_argumentsTmp.Length > 3)
                                {
                                    NodeBase _temp = lvl5_funIf_argumentsTmp[3];
                                    _errStart = _temp.StartIndex;
                                    _errEnd = _temp.EndIndex;
                                }

                                parseContext.Errors.Add(new ExpressionError(ExpressionErrorType.SyntaxError, _errStart, _errEnd));
                                // The IF node and its arguments are dropped. Any references read
                                // inside the arguments stay in the References list, because
                                // NameResolve added them while the arguments were parsed.
                                return ParseResultOuter.Fail;
                            }

                            // OuterEndIndex is the position of the closing ')', which FunctionCall
                            // reported through its ref parameter.
                            lvl5_funIf.OuterEndIndex = lvl5_funIf_endIndex;
                            parseContext.CurrentNode = lvl5_funIf;

                            // FunctionCall leaves the stream on ')'. Stepping past it decides
                            // between Success and Empty.
                            if (parseContext.TokenStream.Next())
                            {
                                return ParseResultOuter.Success;
                            }
                            else
                            {
                                return ParseResultOuter.Empty;
                            }
                        }
                    }
                    #endregion

                    #region ANDALSO
                    else if (string.Compare(funcName, "ANDALSO", true, CultureInfo.InvariantCulture) == 0)
                    {
                        // Built like IF: the name is matched without case, the arguments come from
                        // FunctionCall, and a successful call advances past the ')'. The two
                        // arguments become Condition1 and Condition2.
                        AndAlsoOperation lvl5_andAlso = new AndAlsoOperation();
                        NodeBase[] lvl5_andAlso_argumentsTmp = null;
                        int lvl5_andAlso_endIndex = 0;

                        lvl5_andAlso.StartIndex = lvl5_andAlso.OuterStartIndex = parseContext.TokenStream.StartIndex;
                        lvl5_andAlso.EndIndex = parseContext.TokenStream.EndIndex - 1;

                        if (ExpressionParser.FunctionCall(parseContext, ref lvl5_andAlso_argumentsTmp, ref lvl5_andAlso_endIndex) == ParseResultPrime.Fail)
                        {
                            return ParseResultOuter.Fail;
                        }
                        else
                        {
                            // ANDALSO takes exactly two arguments. Any other count is a syntax error.
                            if (lvl5_andAlso_argumentsTmp.Length == 2)
                            {
                                lvl5_andAlso.Condition1 = lvl5_andAlso_argumentsTmp[0];
                                lvl5_andAlso.Condition2 = lvl5_andAlso_argumentsTmp[1];
                            }
                            else
                            {
                                // Unlike IF, the error span always covers the function name,
                                // whether there are too few arguments or too many.
                                parseContext.Errors.Add(new ExpressionError(ExpressionErrorType.SyntaxError, lvl5_andAlso.StartIndex, lvl5_andAlso.EndIndex));
                                return ParseResultOuter.Fail;
                            }

                            lvl5_andAlso.OuterEndIndex = lvl5_andAlso_endIndex;
                            parseContext.CurrentNode = lvl5_andAlso;

                            if (parseContext.TokenStream.Next())
                            {
                                return ParseResultOuter.Success;
                            }
                            else
                            {
                                return ParseResultOuter.Empty;
                            }
                        }
                    }
                    #endregion

                    #region ORELSE
                    else if (string.Compare(funcName, "ORELSE", true, CultureInfo.InvariantCulture) == 0)
                    {
                        // Same structure as ANDALSO, but it builds an OrElseOperation from the two
                        // arguments.
                        OrElseOperation lvl5_orElse = new OrElseOperation();
                        NodeBase[] lvl5_orElse_argumentsTmp = null;
                        int lvl5_orElse_endIndex = 0;

                        lvl5_orElse.StartIndex = lvl5_orElse.OuterStartIndex = parseContext.TokenStream.StartIndex;
                        lvl5_orElse.EndIndex = parseContext.TokenStream.EndIndex - 1;

                        if (ExpressionParser.FunctionCall(parseContext, ref lvl5_orElse_argumentsTmp, ref lvl5_orElse_endIndex) == ParseResultPrime.Fail)
                        {
                            return ParseResultOuter.Fail;
                        }
                        else
                        {
                            // ORELSE takes exactly two arguments. Any other count is a syntax error.
                            if (lvl5_orElse_argumentsTmp.Length == 2)
                            {
                                lvl5_orElse.Condition1 = lvl5_orElse_argumentsTmp[0];
                                lvl5_orElse.Condition2 = lvl5_orElse_argumentsTmp[1];
                            }
                            else
                            {
                                // The error span covers the ORELSE name for any wrong argument
                                // count.
                                parseContext.Errors.Add(new ExpressionError(ExpressionErrorType.SyntaxError, lvl5_orElse.StartIndex, lvl5_orElse.EndIndex));
                                return ParseResultOuter.Fail;
                            }

                            lvl5_orElse.OuterEndIndex = lvl5_orElse_endIndex;
                            parseContext.CurrentNode = lvl5_orElse;

                            if (parseContext.TokenStream.Next())
                            {
                                return ParseResultOuter.Success;
                            }
                            else
                            {
                                return ParseResultOuter.Empty;
                            }
                        }
                    }
                    #endregion

                    #region Number
                    else if (string.Compare(funcName, "NUMBER", true, CultureInfo.InvariantCulture) == 0)
                    {
                        // The one-argument conversions that follow share one pattern. Each creates
                        // its node, lets FunctionCall read the list, requires exactly one
                        // argument, stores it as InnerExpression, then advances past the ')'.
                        ConvertNumberOperation lvl5_funNumber = new ConvertNumberOperation();
                        NodeBase[] lvl5_funNumber_argumentsTmp = null;
                        int lvl5_funNumber_endIndex = 0;

                        lvl5_funNumber.StartIndex = lvl5_funNumber.OuterStartIndex = parseContext.TokenStream.StartIndex;
                        lvl5_funNumber.EndIndex = parseContext.TokenStream.EndIndex - 1;

                        if (ExpressionParser.FunctionCall(parseContext, ref lvl5_funNumber_argumentsTmp, ref lvl5_funNumber_endIndex) == ParseResultPrime.Fail)
                        {
                            return ParseResultOuter.Fail;
                        }
                        else
                        {
                            // NUMBER takes exactly one argument.
                            if (lvl5_funNumber_argumentsTmp.Length == 1)
                            {
                                // "NUMBER()" gives zero arguments and "NUMBER(,)" gives two empty
                                // arguments, so both fail the count check below.
                                lvl5_funNumber.InnerExpression = lvl5_funNumber_argumentsTmp[0];
                            }
                            else
                            {
                                // The error span covers only the function name, not its arguments.
                                parseContext.Errors.Add(new ExpressionError(ExpressionErrorType.SyntaxError, lvl5_funNumber.StartIndex, lvl5_funNumber.EndIndex));
                                return ParseResultOuter.Fail;
                            }

                            lvl5_funNumber.OuterEndIndex = lvl5_funNumber_endIndex;
                            parseContext.CurrentNode = lvl5_funNumber;

                            if (parseContext.TokenStream.Next())
                            {
                                return ParseResultOuter.Success;
                            }
                            else
                            {
                                return ParseResultOuter.Empty;
                            }
                        }
                    }
                    #endregion

                    #region Value
                    else if (string.Compare(funcName, "VALUE", true, CultureInfo.InvariantCulture) == 0)
                    {
                        // Same pattern as NUMBER, but it builds a ValueOperation.
                        ValueOperation lvl5_funValue = new ValueOperation();
                        NodeBase[] lvl5_funValue_argumentsTmp = null;
                        int lvl5_funValue_endIndex = 0;

                        lvl5_funValue.StartIndex = lvl5_funValue.OuterStartIndex = parseContext.TokenStream.StartIndex;
                        lvl5_funValue.EndIndex = parseContext.TokenStream.EndIndex - 1;

                        if (ExpressionParser.FunctionCall(parseContext, ref lvl5_funValue_argumentsTmp, ref lvl5_funValue_endIndex) == ParseResultPrime.Fail)
                        {
                            return ParseResultOuter.Fail;
                        }
                        else
                        {
                            // VALUE takes exactly one argument.
                            if (lvl5_funValue_argumentsTmp.Length == 1)
                            {
                                lvl5_funValue.InnerExpression = lvl5_funValue_argumentsTmp[0];
                            }
                            else
                            {
                                parseContext.Errors.Add(new ExpressionError(ExpressionErrorType.SyntaxError, lvl5_funValue.StartIndex, lvl5_funValue.EndIndex));
                                return ParseResultOuter.Fail;
                            }

                            lvl5_funValue.OuterEndIndex = lvl5_funValue_endIndex;
                            parseContext.CurrentNode = lvl5_funValue;

                            if (parseContext.TokenStream.Next())
                            {
                                return ParseResultOuter.Success;
                            }
                            else
                            {
                                return ParseResultOuter.Empty;
                            }
                        }
                    }
                    #endregion

                    #region String
                    else if (string.Compare(funcName, "STRING", true, CultureInfo.InvariantCulture) == 0)
                    {
                        // Same pattern as NUMBER, but it builds a ConvertStringOperation.
                        ConvertStringOperation lvl5_funString = new ConvertStringOperation();
                        NodeBase[] lvl5_funString_argumentsTmp = null;
                        int lvl5_funString_endIndex = 0;

                        lvl5_funString.StartIndex = lvl5_funString.OuterStartIndex = parseContext.TokenStream.StartIndex;
                        lvl5_funString.EndIndex = parseContext.TokenStream.EndIndex - 1;

                        if (ExpressionParser.FunctionCall(parseContext, ref lvl5_funString_argumentsTmp, ref lvl5_funString_endIndex) == ParseResultPrime.Fail)
                        {
                            return ParseResultOuter.Fail;
                        }
                        else
                        {
                            // STRING takes exactly one argument.
                            if (lvl5_funString_argumentsTmp.Length == 1)
                            {
                                lvl5_funString.InnerExpression = lvl5_funString_argumentsTmp[0];
                            }
                            else
                            {
                                parseContext.Errors.Add(new ExpressionError(ExpressionErrorType.SyntaxError, lvl5_funString.StartIndex, lvl5_funString.EndIndex));
                                return ParseResultOuter.Fail;
                            }

                            lvl5_funString.OuterEndIndex = lvl5_funString_endIndex;
                            parseContext.CurrentNode = lvl5_funString;

                            if (parseContext.TokenStream.Next())
                            {
                                return ParseResultOuter.Success;
                            }
                            else
                            {
                                return ParseResultOuter.Empty;
                            }
                        }
                    }
                    #endregion

                    #region Boolean
                    else if (string.Compare(funcName, "BOOLEAN", true, CultureInfo.InvariantCulture) == 0)
                    {
                        // Same pattern as NUMBER, but it builds a ConvertBooleanOperation.
                        ConvertBooleanOperation lvl5_funBoolean = new ConvertBooleanOperation();
                        NodeBase[] lvl5_funBoolean_argumentsTmp = null;
                        int lvl5_funBoolean_endIndex = 0;

                        lvl5_funBoolean.StartIndex = lvl5_funBoolean.OuterStartIndex = parseContext.TokenStream.StartIndex;
                        lvl5_funBoolean.EndIndex = parseContext.TokenStream.EndIndex - 1;

                        if (ExpressionParser.FunctionCall(parseContext, ref lvl5_funBoolean_argumentsTmp, ref lvl5_funBoolean_endIndex) == ParseResultPrime.Fail)
                        {
                            return ParseResultOuter.Fail;
                        }
                        else
                        {
                            // BOOLEAN takes exactly one argument.
                            if (lvl5_funBoolean_argumentsTmp.Length == 1)
                            {
                                lvl5_funBoolean.InnerExpression = lvl5_funBoolean_argumentsTmp[0];
                            }
                            else
                            {
                                parseContext.Errors.Add(new ExpressionError(ExpressionErrorType.SyntaxError, lvl5_funBoolean.StartIndex, lvl5_funBoolean.EndIndex));
                                return ParseResultOuter.Fail;
                            }

                            lvl5_funBoolean.OuterEndIndex = lvl5_funBoolean_endIndex;
                            parseContext.CurrentNode = lvl5_funBoolean;

                            if (parseContext.TokenStream.Next())
                            {
                                return ParseResultOuter.Success;
                            }
                            else
                            {
                                return ParseResultOuter.Empty;
                            }
                        }
                    }
                    #endregion

                    #region DateTime
                    else if (string.Compare(funcName, "DATETIME", true, CultureInfo.InvariantCulture) == 0)
                    {
                        // Same pattern as NUMBER, but it builds a ConvertDateTimeOperation.
                        ConvertDateTimeOperation lvl5_funDateTime = new ConvertDateTimeOperation();
                        NodeBase[] lvl5_funDateTime_argumentsTmp = null;
                        int lvl5_funDateTime_endIndex = 0;

                        lvl5_funDateTime.StartIndex = lvl5_funDateTime.OuterStartIndex = parseContext.TokenStream.StartIndex;
                        lvl5_funDateTime.EndIndex = parseContext.TokenStream.EndIndex - 1;

                        if (ExpressionParser.FunctionCall(parseContext, ref lvl5_funDateTime_argumentsTmp, ref lvl5_funDateTime_endIndex) == ParseResultPrime.Fail)
                        {
                            return ParseResultOuter.Fail;
                        }
                        else
                        {
                            // DATETIME takes exactly one argument.
                            if (lvl5_funDateTime_argumentsTmp.Length == 1)
                            {
                                lvl5_funDateTime.InnerExpression = lvl5_funDateTime_argumentsTmp[0];
                            }
                            else
                            {
                                parseContext.Errors.Add(new ExpressionError(ExpressionErrorType.SyntaxError, lvl5_funDateTime.StartIndex, lvl5_funDateTime.EndIndex));
                                return ParseResultOuter.Fail;
                            }

                            lvl5_funDateTime.OuterEndIndex = lvl5_funDateTime_endIndex;
                            parseContext.CurrentNode = lvl5_funDateTime;

                            if (parseContext.TokenStream.Next())
                            {
                                return ParseResultOuter.Success;
                            }
                            else
                            {
                                return ParseResultOuter.Empty;
                            }
                        }
                    }
                    #endregion

                    #region IsError
                    else if (string.Compare(funcName, "ISERROR", true, CultureInfo.InvariantCulture) == 0)
                    {
                        // Same pattern as NUMBER, but it builds an IsErrorOperation. Its single
                        // argument is parsed like any other argument.
                        IsErrorOperation lvl5_funIsError = new IsErrorOperation();
                        NodeBase[] lvl5_funIsError_argumentsTmp = null;
                        int lvl5_funIsError_endIndex = 0;

                        lvl5_funIsError.StartIndex = lvl5_funIsError.OuterStartIndex = parseContext.TokenStream.StartIndex;
                        lvl5_funIsError.EndIndex = parseContext.TokenStream.EndIndex - 1;

                        if (ExpressionParser.FunctionCall(parseContext, ref lvl5_funIsError_argumentsTmp, ref lvl5_funIsError_endIndex) == ParseResultPrime.Fail)
                        {
                            return ParseResultOuter.Fail;
                        }
                        else
                        {
                            // ISERROR takes exactly one argument.
                            if (lvl5_funIsError_argumentsTmp.Length == 1)
                            {
                                lvl5_funIsError.InnerExpression = lvl5_funIsError_argumentsTmp[0];
                            }
                            else
                            {
                                parseContext.Errors.Add(new ExpressionError(ExpressionErrorType.SyntaxError, lvl5_funIsError.StartIndex, lvl5_funIsError.EndIndex));
                                return ParseResultOuter.Fail;
                            }

                            lvl5_funIsError.OuterEndIndex = lvl5_funIsError_endIndex;
                            parseContext.CurrentNode = lvl5_funIsError;

                            if (parseContext.TokenStream.Next())
                            {
                                return ParseResultOuter.Success;
                            }
                            else
                            {
                                return ParseResultOuter.Empty;
                            }
                        }
                    }
                    #endregion

                    #region Default
                    else
                    {
                        // Any unrecognised name is kept as a call with whatever arguments were
                        // given, including empty ones. The call is listed in Functions so that
                        // callers can resolve it.
                        CallOperation lvl5_fun = new CallOperation();
                        // This branch is reached only after every built-in comparison has failed.
                        // A custom function therefore cannot use a built-in name in any casing,
                        // because such a call always becomes the built-in node.
                        NodeBase[] lvl5_fun_funcArgumentsTmp = null;
                        int lvl5_fun_endIndex = 0;

                        lvl5_fun.Name = funcName;
                        lvl5_fun.StartIndex = lvl5_fun.OuterStartIndex = parseContext.TokenStream.StartIndex;
                        lvl5_fun.EndIndex = parseContext.TokenStream.EndIndex - 1;

                        if (ExpressionParser.FunctionCall(parseContext, ref lvl5_fun_funcArgumentsTmp, ref lvl5_fun_endIndex) == ParseResultPrime.Fail)
                        {
                            return ParseResultOuter.Fail;
                        }

                        // No argument count check happens for custom calls. The array may hold
                        // EmptyArgument entries wherever a slot was left blank, and it is empty
                        // for "F()".
                        lvl5_fun.Arguments = lvl5_fun_funcArgumentsTmp;
                        lvl5_fun.OuterEndIndex = lvl5_fun_endIndex;

                        // Only custom calls are added to Functions. Built-in functions are never
                        // listed.
                        parseContext.Functions.Add(lvl5_fun);
                        // Calls are listed in the order they finish. For "F(G())", G is added
                        // before F because G's FunctionCall completes first.
                        parseContext.CurrentNode = lvl5_fun;

                        if (parseContext.TokenStream.Next())
                        {
                            return ParseResultOuter.Success;
                        }
                        else
                        {
                            return ParseResultOuter.Empty;
                        }
                    }
                    #endregion

                #endregion
                
                #region LitNumber
                // The double value was produced when the token was read. The parser does not look
                // at the number's text again.
                case ExpressionTokenType.LitNumber:
                    LiteralNumber lvl5_num = new LiteralNumber();
                    // The value has already been parsed with the rule's culture by the tokenizer.
                    lvl5_num.Value = parseContext.TokenStream.GetDouble();

                    lvl5_num.StartIndex = lvl5_num.OuterStartIndex = parseContext.TokenStream.StartIndex;
                    // A number's operator span and outer span are the same. For "12.5" at the
                    // start of the rule, both run from 0 to 3.
                    lvl5_num.EndIndex = lvl5_num.OuterEndIndex = parseContext.TokenStream.EndIndex;
                    parseContext.CurrentNode = lvl5_num;

                    if (parseContext.TokenStream.Next())
                    {
                        return ParseResultOuter.Success;
                    }
                    else
                    {
                        return ParseResultOuter.Empty;
                    }
                #endregion

                #region LitString
                case ExpressionTokenType.LitString:
                    // GetString returns the text without its surrounding quotes, with each doubled
                    // quote already collapsed to one.
                    LiteralString lvl5_str = new LiteralString();
                    lvl5_str.Value = parseContext.TokenStream.GetString();

                    // The span includes both quote characters. A quoted two-letter string at the
                    // start of the rule spans 0 to 3.
                    lvl5_str.StartIndex = lvl5_str.OuterStartIndex = parseContext.TokenStream.StartIndex;
                    lvl5_str.EndIndex = lvl5_str.OuterEndIndex = parseContext.TokenStream.EndIndex;
                    parseContext.CurrentNode = lvl5_str;

                    if (parseContext.TokenStream.Next())
                    {
                        return ParseResultOuter.Success;
                    }
                    else
                    {
                        return ParseResultOuter.Empty;
                    }
                #endregion

                #region LitBoolean
                case ExpressionTokenType.LitBoolean:
                    // The boolean value was decided by the tokenizer. The word that was typed is
                    // not stored on the node.
                    LiteralBoolean lvl5_bol = new LiteralBoolean();
                    lvl5_bol.Value = parseContext.TokenStream.GetBool();

                    lvl5_bol.StartIndex = lvl5_bol.OuterStartIndex = parseContext.TokenStream.StartIndex;
                    lvl5_bol.EndIndex = lvl5_bol.OuterEndIndex = parseContext.TokenStream.EndIndex;
                    parseContext.CurrentNode = lvl5_bol;

                    if (parseContext.TokenStream.Next())
                    {
                        return ParseResultOuter.Success;
                    }
                    else
                    {
                        return ParseResultOuter.Empty;
                    }
                #endregion

                #region None
                // No token is left, so there is no operand. Callers decide whether that is an
                // error.
                case ExpressionTokenType.None:
                    // For example, in "F(1," the separator is the last token. The next argument's
                    // parse lands here and returns Empty, which FunctionCall then reports as
                    // PrematureEndOfRule.
                    return ParseResultOuter.Empty;
                #endregion

                #region UnterminatedString
                case ExpressionTokenType.UnterminatedString:
                    // The span runs from the opening quote to the last character of the rule.
                    ExpressionError error = new ExpressionError(ExpressionErrorType.UnterminatedString, parseContext.TokenStream.StartIndex, parseContext.TokenStream.EndIndex);

                    parseContext.Errors.Add(error);
                    // The error object stands in as the current node, so the tree still holds
                    // something at this position.
                    parseContext.CurrentNode = error;

                    // Fail ends the parse at this point. Since an unterminated string always runs
                    // to the end of the rule, no tokens follow it anyway.
                    return ParseResultOuter.Fail;
                #endregion

                default:
                    // Unknown tokens end up here, such as a character that is no operator, symbol
                    // or list separator in the culture, or digit text that failed to parse.
                    // Misplaced symbols such as ')' or ':' also land here.
                    parseContext.Errors.Add(new ExpressionError(ExpressionErrorType.UnexpectedToken, parseContext.TokenStream.StartIndex, parseContext.TokenStream.EndIndex));
                    return ParseResultOuter.Fail;
            }
        }

        /// <summary>
        /// Reads a reference path with segments separated by '!', optionally ending in ':' and an
        /// extender name. "!A!B:C" gives a global reference with Path [A, B] and Extender C. On
        /// entry the stream must be on the first name.
        /// </summary>
        private static ParseResultOuter NameResolve(ParseContext parseContext, bool isGlobal)
        {
            Reference expressionReference = new Reference();
            List<string> pathList = new List<string>();
            string extenderName = null;
            // retVal stays Success unless the rule ends inside the path. That end-of-rule case is
            // the only way this method returns Empty.
            ParseResultOuter retVal = ParseResultOuter.Success;

            // The first segment comes from the current token. The span then grows with each
            // segment read.
            pathList.Add(parseContext.TokenStream.GetString());
            expressionReference = new Reference();
            // The spans start at the first name, not at a leading '!'. The span of a global
            // reference therefore excludes its '!'.
            expressionReference.StartIndex = expressionReference.OuterStartIndex = parseContext.TokenStream.StartIndex;
            expressionReference.EndIndex = expressionReference.OuterEndIndex = parseContext.TokenStream.EndIndex;
            expressionReference.IsGlobal = isGlobal;

            while (true)
            {
                // Each pass looks at the token after the last name read. A '!' adds a segment, a
                // ':' reads an extender, and any other token ends the loop.
                if (parseContext.TokenStream.Next())
                {
                    if (parseContext.TokenStream.Type == ExpressionTokenType.SymScope)
                    {
                        // Every '!' must be followed by a name. A trailing "A!" or "A!+" reports
                        // ExpectedName at the token that was found.
                        if (parseContext.TokenStream.Next() && parseContext.TokenStream.Type == ExpressionTokenType.NmRefName)
                        {
                            // For "A!B", the second pass adds B to the path and moves both end
                            // indexes to the last character of B.
                            pathList.Add(parseContext.TokenStream.GetString());
                            expressionReference.EndIndex = expressionReference.OuterEndIndex = parseContext.TokenStream.EndIndex;
                        }
                        else
                        {
                            // At the end of the rule, the found token's start is -1. That is why
                            // "A!" reports ExpectedName at -1.
                            parseContext.Errors.Add(new ExpressionError(ExpressionErrorType.ExpectedName, parseContext.TokenStream.StartIndex, parseContext.TokenStream.StartIndex));
                            return ParseResultOuter.Fail;
                        }
                    }
                    else if (parseContext.TokenStream.Type == ExpressionTokenType.SymExtend)
                    {
                        if (parseContext.TokenStream.Next() && parseContext.TokenStream.Type == ExpressionTokenType.NmRefName)
                        {
                            // Only one extender is kept, and it is stored separately from Path.
                            // For "A:B", Path is [A] and Extender is B.
                            extenderName = parseContext.TokenStream.GetString();
                            expressionReference.EndIndex = expressionReference.OuterEndIndex = parseContext.TokenStream.EndIndex;
                        }
                        else
                        {
                            parseContext.Errors.Add(new ExpressionError(ExpressionErrorType.ExpectedName, parseContext.TokenStream.StartIndex, parseContext.TokenStream.StartIndex));
                            return ParseResultOuter.Fail;
                        }

                        // An extender always ends the reference. No further '!' segments are read
                        // after it.
                        break;
                    }
                    else
                    {
                        // Any other token ends the reference and is left unread for the operator
                        // levels.
                        break;
                    }
                }
                else
                {
                    // The rule ended inside the path. The reference is still complete, so it is
                    // recorded and Empty tells callers that the stream is finished.
                    retVal = ParseResultOuter.Empty;
                    break;
                }
            }

            // Every resolved reference is listed, including repeats of the same path.
            parseContext.References.Add(expressionReference);
            // The reference becomes the current node, so the operator levels can use it as an
            // operand like any literal.
            parseContext.CurrentNode = expressionReference;

            expressionReference.Path = pathList.ToArray();
            // Extender stays null when no ':' part was read.
            expressionReference.Extender = extenderName;

            return retVal;
        }

        /// <summary>
        /// Parses the argument list after a function name, whose token has already consumed the
        /// '('. It leaves the stream on the closing ')' and stores that token's end in endIndex.
        /// Missing arguments become EmptyArgument nodes. "F()" gives 0 arguments, "F(,)" gives 2,
        /// "F(1,)" gives [1, Empty] and "F(,1)" gives [Empty, 1].
        /// </summary>
        private static ParseResultPrime FunctionCall(ParseContext parseContext, ref NodeBase[] arguments, ref int endIndex)
        {
            // Arguments collect here in source order. The array is handed back only on success, so
            // on failure the caller's ref variable keeps the null it passed in.
            List<NodeBase> argList = new List<NodeBase>();

            // On entry, the current token is the function name, which already includes the '('.
            // This Next moves to the first token inside the list.
            if (parseContext.TokenStream.Next())
            {
                // Parentheses with nothing between them give an empty argument array, not a single
                // empty argument.
                if (parseContext.TokenStream.Type == ExpressionTokenType.SymParanRight)
                {
                    endIndex = parseContext.TokenStream.EndIndex;

                    arguments = argList.ToArray();
                    return ParseResultPrime.Success;
                }

                while (true)
                {
                    // A separator that has no argument before it stands for an empty argument in
                    // that position.
                    if (parseContext.TokenStream.Type == ExpressionTokenType.SymFuncParamSep)
                    {
                        // The result of Next is not checked. At the end of the rule the type
                        // becomes None, and the next pass sends it to level 0. That returns Empty,
                        // which leads to the PrematureEndOfRule error below.
                        parseContext.TokenStream.Next();
                        argList.Add(new EmptyArgument());

                        continue;
                    }

                    if (parseContext.TokenStream.Type == ExpressionTokenType.SymParanRight)
                    {
                        endIndex = parseContext.TokenStream.EndIndex;

                        // Reached only right after a separator, so the slot after that separator
                        // also counts as an empty argument.
                        argList.Add(new EmptyArgument());
                        arguments = argList.ToArray();

                        return ParseResultPrime.Success;
                    }

                    // Each argument is a full level 0 expression, so comparisons are allowed
                    // inside calls. Empty means the rule ended before ')'.
                    switch (ExpressionParser.ParseInternal_Level0(parseContext))
                    {
                        case ParseResultOuter.Empty:
                            parseContext.Errors.Add(new ExpressionError(ExpressionErrorType.PrematureEndOfRule, -1, -1));
                            return ParseResultPrime.Fail;

                        // A failed argument has already recorded its own error, so no second error
                        // is added here.
                        case ParseResultOuter.Fail: return ParseResultPrime.Fail;
                        case ParseResultOuter.Success: break;
                    }

                    // Level 0 leaves the argument in CurrentNode, and the next argument's parse
                    // overwrites it. It is therefore saved to the list immediately.
                    argList.Add(parseContext.CurrentNode);

                    // After an argument, only the list separator or ')' may follow.
                    switch (parseContext.TokenStream.Type)
                    {
                        case ExpressionTokenType.SymFuncParamSep:
                            // After a separator the loop starts over. A ')' there adds an empty
                            // trailing argument, and another separator adds an empty argument in
                            // between.
                            parseContext.TokenStream.Next();
                            break;

                        case ExpressionTokenType.SymParanRight:
                            endIndex = parseContext.TokenStream.EndIndex;
                            arguments = argList.ToArray();

                            // The stream is left on the ')'. Each caller in level 5 advances past
                            // it itself, which decides between Success and Empty.
                            return ParseResultPrime.Success;

                        default:
                            // For "F(1 2)", the argument 1 ends on the token 2. The error then
                            // points at index 4, where that token starts.
                            parseContext.Errors.Add(new ExpressionError(ExpressionErrorType.ExpectedSeperatorOrEndOfFunction, parseContext.TokenStream.StartIndex, parseContext.TokenStream.StartIndex));
                            return ParseResultPrime.Fail;
                    }
                }
            }
            else
            {
                // A rule that ends right after the function name and its '(', such as "F(",
                // reports this error.
                parseContext.Errors.Add(new ExpressionError(ExpressionErrorType.PrematureEndOfRule, -1, -1));
                return ParseResultPrime.Fail;
            }
        }
        #endregion

        /// <summary>
        /// Splits rule text into tokens one at a time. mIndex always sits on the last character
        /// already consumed and starts at -1. Each token's start and end indexes are inclusive. The
        /// separators come from the culture, so for example a culture whose list separator is ';'
        /// splits arguments on ';'.
        /// </summary>
        internal class ExpressionTokenizer
        {
            /// <summary>
            /// The culture is passed to the boolean and number parses, so both read words and
            /// digits by its rules.
            /// </summary>
            private CultureInfo mCulture;

            private string mRule;
            private int mIndex;
            /// <summary>
            /// This is the last valid character index. Each read-ahead compares mIndex against it
            /// first, and for an empty rule it is -1.
            /// </summary>
            private int mMaxIndex;

            /// <summary>
            /// The separators are single characters copied from the culture when the tokenizer is
            /// built. mListSep decides which character splits function arguments. mDcmlSep decides
            /// which character may appear once inside a number.
            /// </summary>
            private char mListSep;
            private char mDcmlSep;
            private char mDigtSep;

            /// <summary>
            /// Type and inclusive span of the current token. After the stream ends, they hold None,
            /// -1 and -1.
            /// </summary>
            private ExpressionTokenType mCurrentType;
            private int mCurrentStart;
            private int mCurrentEnd;

            /// <summary>
            /// Only the value that matches the current type is meaningful. The other two keep
            /// whatever an earlier token left in them.
            /// </summary>
            private string mCurrentString;
            private double mCurrentDouble;
            private bool mCurrentBoolean;

            public ExpressionTokenizer(CultureInfo culture, string rule)
            {
                if (culture == null)
                {
                    throw new ArgumentNullException("culture");
                }

                // Separators are compared as single characters, so a culture whose separators are
                // longer than one character is rejected.
                if (culture.TextInfo.ListSeparator.Length != 1)
                {
                    // The exception carries only the parameter name, with no message text.
                    throw new ArgumentException(null, "culture");
                }

                if (culture.NumberFormat.NumberDecimalSeparator.Length != 1)
                {
                    throw new ArgumentException(null, "culture");
                }

                if (culture.NumberFormat.NumberGroupSeparator.Length != 1)
                {
                    throw new ArgumentException(null, "culture");
                }

                mCulture = culture;
                mRule = rule;
                mIndex = -1;
                // For "1+2", mMaxIndex is 2. Together with mIndex at -1, the first NextInner call
                // reads index 0.
                mMaxIndex = rule.Length - 1;

                mListSep = culture.TextInfo.ListSeparator[0];
                mDcmlSep = culture.NumberFormat.NumberDecimalSeparator[0];
                mDigtSep = culture.NumberFormat.NumberGroupSeparator[0];
            }

            public CultureInfo Culture
            {
                [DebuggerStepThrough]
                get
                {
                    return mCulture;
                }
            }

            public string Rule
            {
                [DebuggerStepThrough]
                get
                {
                    return mRule;
                }
            }

            public ExpressionTokenType Type
            {
                [DebuggerStepThrough]
                get
                {
                    return mCurrentType;
                }
            }

            public int StartIndex
            {
                [DebuggerStepThrough]
                get
                {
                    return mCurrentStart;
                }
            }

            public int EndIndex
            {
                [DebuggerStepThrough]
                get
                {
                    return mCurrentEnd;
                }
            }

            [DebuggerStepThrough]
            public bool GetBool()
            {
                return this.mCurrentBoolean;
            }

            [DebuggerStepThrough]
            public double GetDouble()
            {
                return this.mCurrentDouble;
            }

            [DebuggerStepThrough]
            public string GetString()
            {
                return this.mCurrentString;
            }

            public bool Next()
            {
                // The parser always calls this overload, so Whitespace tokens never reach it.
                return Next(true);
            }

            /// <summary>
            /// When no token is left, the start and end are set to -1 and the type to None. Parser
            /// errors that are reported at the current position then carry -1.
            /// </summary>
            public bool Next(bool ignoreWhitespace)
            {
                // On success, NextInner has already set the type and span. Only the end-of-text
                // case needs the reset below.
                if (NextInner(ignoreWhitespace))
                {
                    return true;
                }

                mCurrentStart = -1;
                mCurrentEnd = -1;
                mCurrentType = ExpressionTokenType.None;

                return false;
            }

            private bool NextInner(bool ignoreWhitespace)
            {
                // The builder collects the text of names, numbers and strings. A new builder is
                // made on each call, so no text carries over between tokens.
                StringBuilder sb = new StringBuilder(1024);
                int start;

                char ch = '\0';

                #region Read until first character
                // When the last character has already been consumed, no token is left. For an
                // empty rule this holds at once, since -1 >= -1.
                if (this.mIndex >= this.mMaxIndex)
                {
                    return false;
                }

                // The pre-increment consumes the character, and start records the token's first
                // index.
                ch = mRule[(++mIndex)];

                start = this.mIndex;

                // With ignoreWhitespace set, whitespace is skipped. Whitespace that runs to the
                // end of the rule then means no token is left.
                if (char.IsWhiteSpace(ch))
                {
                    while (true)
                    {
                        // This check comes before each read so that skipping whitespace never
                        // moves the index past mMaxIndex.
                        if (mIndex == mMaxIndex)
                        {
                            if (ignoreWhitespace)
                            {
                                return false;
                            }
                            else
                            {
                                mCurrentStart = start;
                                mCurrentEnd = this.mIndex;
                                mCurrentType = ExpressionTokenType.Whitespace;

                                return true;
                            }
                        }

                        ch = mRule[(++mIndex)];

                        if (!char.IsWhiteSpace(ch)) break;
                    }

                    if (!ignoreWhitespace)
                    {
                        // The index steps back onto the last whitespace character so that the next
                        // call starts on the first non-space character.
                        mIndex--;
                        mCurrentStart = start;
                        mCurrentEnd = this.mIndex;
                        mCurrentType = ExpressionTokenType.Whitespace;

                        return true;
                    }
                    else
                    {
                        // When whitespace is skipped, the token begins at the first non-space
                        // character, which ch already holds. For "  5", start becomes 2.
                        start = this.mIndex;
                    }
                } 
                #endregion

                bool dotUsed = false;
                // A '.' followed by a digit starts a number such as ".5". The index moves to the
                // digit and the number is read as "0." followed by the digits.
                if (ch == '.' && this.mIndex < this.mMaxIndex)
                {
                    if (char.IsDigit(ch = mRule[this.mIndex + 1]))
                    {
                        this.mIndex++;
                        dotUsed = true;
                    }
                }

                // A name may go on with letters, digits, '_' and '.', so "a.b1" is one name. A '('
                // straight after it makes the token a function name and is consumed with it. A
                // space before the '(' makes the name a reference instead.
                if (char.IsLetter(ch) || ch == '_')
                {
                    bool hadNumber = false;
                    bool hadUnderscore = false;
                    bool hadParanthesis = false;

                    // The loop begins on the first name character, which is read again and
                    // appended. For "ab+", it stops on '+' at index 2, and the step back below
                    // leaves the index at 1.
                    while (mIndex < mRule.Length)
                    {
                        ch = mRule[this.mIndex];

                        if (char.IsLetter(ch))
                        {
                            sb.Append(ch);
                        }
                        else if (char.IsDigit(ch))
                        {
                            sb.Append(ch);
                            hadNumber = true;
                        }
                        else if (ch == '_')
                        {
                            sb.Append(ch);
                            hadUnderscore = true;
                        }
                        else if (ch == '(')
                        {
                            hadParanthesis = true;
                            this.mIndex++;
                            break;
                        }
                        else if (ch == '.')
                        {
                            sb.Append(ch);
                        }
                        else
                        {
                            break;
                        }

                        this.mIndex++;
                    }

                    // Both loops stop one character past the token, so the index steps back onto
                    // its last character.
                    this.mIndex--;
                    string tmpString = sb.ToString();
                    bool tmpBool;

                    // The '(' check comes before the boolean check. A word followed directly by
                    // '(' is therefore always a function name, even if the culture would read the
                    // word as a boolean.
                    if (hadParanthesis)
                    {
                        mCurrentType = ExpressionTokenType.NmFuncName;
                        mCurrentString = tmpString;
                        mCurrentStart = start;
                        mCurrentEnd = this.mIndex;
                    }
                    else if (!hadUnderscore && !hadNumber && GlobalizationUtil.TryParse(tmpString, mCulture, out tmpBool))
                    {
                        // Only names without digits or underscores are tried as booleans. The word
                        // is tested with the culture, and on success the name becomes a boolean
                        // literal.
                        mCurrentType = ExpressionTokenType.LitBoolean;
                        mCurrentString = tmpString;
                        mCurrentBoolean = tmpBool;
                        mCurrentStart = start;
                        mCurrentEnd = this.mIndex;
                    }
                    else
                    {
                        // Every other name is a reference name, and any '.' characters stay inside
                        // its text.
                        mCurrentType = ExpressionTokenType.NmRefName;
                        mCurrentString = tmpString;
                        mCurrentStart = start;
                        mCurrentEnd = this.mIndex;
                    }
                }
                else if (dotUsed || char.IsDigit(ch))
                {
                    // A number allows at most one decimal separator of the culture. A second
                    // separator ends the number, so "1.2.3" gives 1.2 and then a token that starts
                    // at the second separator.
                    bool hadDcml = dotUsed;

                    if (dotUsed)
                    {
                        sb.Append("0.");
                    }

                    // The first digit was already consumed. It is appended here, and the index
                    // moves to the next character before the loop starts.
                    sb.Append(ch);
                    this.mIndex++;

                    while (mIndex < mRule.Length)
                    {
                        ch = mRule[this.mIndex];

                        if (char.IsDigit(ch))
                        {
                            sb.Append(ch);
                        }
                        else if (ch == mDcmlSep)
                        {
                            if (hadDcml)
                            {
                                break;
                            }
                            else
                            {
                                hadDcml = true;
                                sb.Append(ch);
                            }
                        }
                        else if (ch == 'e' || ch == 'E')
                        {
                            // The exponent marker is written as a lower-case 'e' whatever was
                            // typed. Only '-' is taken as an exponent sign, and a '+' after the
                            // 'e' is not consumed.
                            sb.Append('e');

                            if (++this.mIndex < mRule.Length && '-' == (ch = mRule[this.mIndex]))
                            {
                                this.mIndex++;
                                sb.Append('-');
                            }

                            while (this.mIndex < mRule.Length)
                            {
                                ch = mRule[this.mIndex];

                                if (!char.IsDigit(ch))
                                {
                                    break;
                                }
                                else
                                {
                                    sb.Append(ch);
                                    this.mIndex++;
                                }
                            }

                            // An exponent always ends the number. For "1e3", the text "1e3" is
                            // what gets parsed.
                            break;
                        }
                        else
                        {
                            break;
                        }

                        this.mIndex++;
                    }

                    // For "12.5*2", the loop stops on '*' at index 4, and this step returns to
                    // index 3, the end of the number.
                    this.mIndex--;
                    string tmpDouble = sb.ToString();
                    double dblD;

                    // Parsing uses the rule's culture. Text that does not parse becomes an Unknown
                    // token, which the parser reports as an unexpected token.
                    if (GlobalizationUtil.TryParse(tmpDouble, mCulture, out dblD))
                    {
                        mCurrentType = ExpressionTokenType.LitNumber;
                        mCurrentDouble = dblD;
                        mCurrentStart = start;
                        mCurrentEnd = this.mIndex;
                    }
                    else
                    {
                        mCurrentType = ExpressionTokenType.Unknown;
                        mCurrentString = tmpDouble;
                        mCurrentStart = start;
                        mCurrentEnd = this.mIndex;
                    }
                }
                else if (ch == '"')
                {
                    // lastQuote records whether a closing quote was found. Without one, the token
                    // becomes UnterminatedString.
                    bool lastQuote = false;
                    this.mIndex++;

                    while (mIndex < mRule.Length)
                    {
                        ch = mRule[this.mIndex];

                        // A doubled quote inside a string stands for one quote. "a""b" gives the
                        // text a"b.
                        if ('\"' == ch)
                        {
                            // A quote closes the string when it is the last character of the rule,
                            // or when the next character is not another quote.
                            if (mIndex == mMaxIndex || '\"' != mRule[this.mIndex + 1])
                            {
                                lastQuote = true;
                                break;
                            }
                            else
                            {
                                sb.Append(ch);
                                this.mIndex++;
                            }
                        }
                        else
                        {
                            sb.Append(ch);
                        }

                        this.mIndex++;
                    }

                    if (lastQuote)
                    {
                        mCurrentType = ExpressionTokenType.LitString;
                        mCurrentString = sb.ToString();
                        mCurrentStart = start;
                        // The end index is the closing quote, so the token's span includes both
                        // quotes.
                        mCurrentEnd = this.mIndex;
                    }
                    else
                    {
                        mCurrentType = ExpressionTokenType.UnterminatedString;
                        mCurrentString = sb.ToString();
                        mCurrentStart = start;
                        // Without a closing quote the loop has run one past the last character, so
                        // the end is set back to the last character of the rule.
                        mCurrentEnd = this.mIndex - 1;
                    }
                }
                else if (ch == '\'')
                {
                    // Quoted names use apostrophes, and a doubled apostrophe writes one. The text
                    // between them becomes a reference name, so such a name may hold spaces or
                    // operator characters, as in 'a b'.
                    this.mIndex++;

                    while (mIndex < mRule.Length)
                    {
                        ch = mRule[this.mIndex];

                        if ('\'' == ch)
                        {
                            if (mIndex == mMaxIndex || '\'' != mRule[this.mIndex + 1])
                            {
                                break;
                            }
                            else
                            {
                                sb.Append(ch);

                                this.mIndex++;
                            }
                        }
                        else
                        {
                            sb.Append(ch);
                        }

                        this.mIndex++;
                    }

                    // A quoted name gets no boolean check and no '(' check. It is always a
                    // reference segment and never a function name or a boolean literal.
                    mCurrentType = ExpressionTokenType.NmRefName;
                    mCurrentString = sb.ToString();
                    mCurrentStart = start;
                    mCurrentEnd = this.mIndex;
                }
                else
                {
                    switch (ch)
                    {
                        // Single-character operators leave mIndex on the character itself, so
                        // their start and end indexes are equal.
                        case '+': mCurrentType = ExpressionTokenType.OpAdd; break;
                        case '-': mCurrentType = ExpressionTokenType.OpSub; break;
                        case '*': mCurrentType = ExpressionTokenType.OpMul; break;
                        case '/': mCurrentType = ExpressionTokenType.OpDiv; break;
                        case '^': mCurrentType = ExpressionTokenType.OpPwr; break;
                        case '&': mCurrentType = ExpressionTokenType.OpCat; break;

                        // A one-character lookahead separates "<>" and "<=" from "<". The second
                        // character is consumed only when it completes a two-character operator.
                        case '<':
                            // At the last character no lookahead is possible, so '<' alone is the
                            // lesser operator.
                            if (this.mIndex != this.mMaxIndex)
                            {
                                switch (ch = mRule[this.mIndex + 1])
                                {
                                    case '>':
                                        mCurrentType = ExpressionTokenType.OpCmpIsNotEqual;
                                        this.mIndex++;
                                        break;

                                    case '=':
                                        mCurrentType = ExpressionTokenType.OpCmpIsLesserOrEqual;
                                        this.mIndex++;
                                        break;

                                    default:
                                        mCurrentType = ExpressionTokenType.OpCmpIsLesser;
                                        break;
                                }
                            }
                            else
                            {
                                mCurrentType = ExpressionTokenType.OpCmpIsLesser;
                            }

                            break;

                        case '>':
                            if (this.mIndex != this.mMaxIndex)
                            {
                                if ((ch = mRule[this.mIndex + 1]) == '=')
                                {
                                    mCurrentType = ExpressionTokenType.OpCmpIsGreaterOrEqual;
                                    this.mIndex++;
                                }
                                else
                                {
                                    mCurrentType = ExpressionTokenType.OpCmpIsGreater;
                                }
                            }
                            else
                            {
                                mCurrentType = ExpressionTokenType.OpCmpIsGreater;
                            }

                            break;

                        // An '=' is never combined with a following character. "==" therefore
                        // gives two equal tokens, and the parser then rejects the second as an
                        // unexpected token.
                        case '=': mCurrentType = ExpressionTokenType.OpCmpIsEqual; break;

                        case '(': mCurrentType = ExpressionTokenType.SymParanLeft; break;
                        case ')': mCurrentType = ExpressionTokenType.SymParanRight; break;
                        // The parser uses these two symbols only around names. '!' separates path
                        // segments or marks a global reference, and ':' introduces an extender.
                        case '!': mCurrentType = ExpressionTokenType.SymScope; break;
                        case ':': mCurrentType = ExpressionTokenType.SymExtend; break;

                        // The culture's list separator is checked after every fixed symbol. A
                        // culture that uses one of those symbols as its list separator therefore
                        // gets the symbol's meaning, not the separator's.
                        default:
                            if (ch == mListSep)
                            {
                                mCurrentType = ExpressionTokenType.SymFuncParamSep;
                            }
                            else
                            {
                                mCurrentType = ExpressionTokenType.Unknown;
                            }

                            break;
                    }

                    // Symbol tokens start and end at the current index, which already covers the
                    // second character of "<=", "<>" or ">=".
                    mCurrentStart = start;
                    mCurrentEnd = this.mIndex;
                }

                return true;
            }
        }

        /// <summary>
        /// Token kinds the tokenizer emits. None marks the end of the stream. Whitespace appears
        /// only when whitespace is not ignored. Unknown covers unrecognised characters and digit
        /// text that failed to parse as a number.
        /// </summary>
        internal enum ExpressionTokenType
        {
            None,
            UnterminatedString,
            Unknown,
            Whitespace,
            OpAdd,
            OpSub,
            OpMul,
            OpDiv,
            OpPwr,
            OpCat,
            OpCmpIsEqual,
            OpCmpIsNotEqual,
            OpCmpIsGreater,
            OpCmpIsGreaterOrEqual,
            OpCmpIsLesser,
            OpCmpIsLesserOrEqual,
            LitString,
            LitNumber,
            LitBoolean,
            /// <summary>
            /// A name immediately followed by '(', which the token's span includes.
            /// </summary>
            NmFuncName,
            NmRefName,
            SymFuncParamSep,
            SymScope,
            SymExtend,
            SymParanLeft,
            SymParanRight
        }

        /// <summary>
        /// Success means an operand was parsed and a current token is still present. Empty means
        /// the stream ended, either right after an operand or with no operand at all. Fail means an
        /// error has been recorded or parsing cannot go on.
        /// </summary>
        private enum ParseResultOuter
        {
            Success,
            Empty,
            Fail
        }
        /// <summary>
        /// Prime tails either finish or fail. Running out of tokens is a normal finish for them.
        /// </summary>
        private enum ParseResultPrime
        {
            Success,
            Fail
        }

        /// <summary>
        /// Mutable state shared across one parse. CurrentNode holds the most recently completed
        /// node and is read by the caller that combines it.
        /// </summary>
        private class ParseContext
        {
            internal readonly CultureInfo Culture;
            internal readonly ExpressionTokenizer TokenStream;
            /// <summary>
            /// Errors build up across the whole parse and are never removed. One failure can add
            /// several entries as it passes up through operator levels that each report
            /// PrematureEndOfRule.
            /// </summary>
            internal readonly List<ExpressionError> Errors;
            /// <summary>
            /// Every Reference that NameResolve builds is added, in reading order, including those
            /// inside function calls that later fail.
            /// </summary>
            internal readonly List<Reference> References;
            internal readonly List<CallOperation> Functions;
            /// <summary>
            /// A single slot shared by all levels. Each method reads it right after the call that
            /// filled it, before any further parse can overwrite it.
            /// </summary>
            internal NodeBase CurrentNode;

            public ParseContext(CultureInfo culture, ExpressionTokenizer tokenStream)
            {
                this.Culture = culture;
                this.TokenStream = tokenStream;

                this.Errors = new List<ExpressionError>();
                this.References = new List<Reference>();
                this.Functions = new List<CallOperation>();
            }
        }
    }
}
