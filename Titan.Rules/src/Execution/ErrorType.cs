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

        // The names the callers use. A value of the wrong type fails to convert. Division is done in
        // doubles and gives infinity, not an error, so DivideByZero is never produced; it is read as
        // a failed conversion too.
        BadFunctionArguments = ArgumentException,
        BadValueType = ConvertFailed,
        DivideByZero = ConvertFailed,
        InvalidFunctionName = UnrecognizedFunction,
        InvalidName = UnrecognizedReference,
    }
}
