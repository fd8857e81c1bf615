namespace Titan.Rules.Execution
{
    /// <summary>
    /// Execution-time error categories, distinct from parse-time ExpressionErrorType.
    /// </summary>
    public enum ErrorType
    {
        TypeMismatch,
        ConvertFailed,
        UnrecognizedFunction,
        UnrecognizedReference,
        ArgumentException,
    }
}
