/*
 * A resolver that also holds other resolvers, which can be added and removed.
 */
namespace Titan.Rules.Execution
{
    public interface IFunctionResolverCollection
        : IFunctionResolver
    {
        void AddResolver(IFunctionResolver resolver);

        bool RemoveResolver(IFunctionResolver resolver);
    }
}
