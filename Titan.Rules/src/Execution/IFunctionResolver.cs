/*
 * Maps a function name and argument count to a function.
 */
namespace Titan.Rules.Execution
{
    public interface IFunctionResolver
    {
        IFunction TryResolveFunction(string name, int argumentCount);
    }
}
