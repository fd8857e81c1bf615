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

        // The names the callers use. Division is done in doubles and gives infinity, not an error,
        // so DivideByZero is never produced; it is read as a type mismatch.
        BadFunctionArguments = ArgumentException,
        BadValueType = TypeMismatch,
        DivideByZero = TypeMismatch,
        InvalidFunctionName = UnrecognizedFunction,
        InvalidName = UnrecognizedReference,
    }
}
