/*
 * Kinds of parse error an expression can report, from leftover tokens to general syntax errors.
 */
namespace Titan.Rules.ObjectModel
{
    public enum ExpressionErrorType
    {
        TailingTokens,
        PrematureEndOfRule,
        ExpectedBeginParanthesis,
        ExpectedEndParanthesis,
        ExpectedName,
        ExpectedSeperatorOrEndOfFunction,
        UnexpectedToken,
        UnterminatedString,
        SyntaxError,
    }
}
