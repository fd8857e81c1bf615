/*
 * Function contract: argument count, parameter-array flag, and Invoke taking the engine, arguments
 * and a result Value.
 */
namespace Titan.Rules.Execution
{
    public interface IFunction
    {
        int ArgumentCount
        {
            get;
        }

        bool HasParameterArray
        {
            get;
        }

        void Invoke(ExecutionEngine engine, Value[] args, Value result);
    }
}
