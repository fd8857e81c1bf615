/*
 * Minimal node and evaluator pair for exercising the dependent walk: each node carries a long
 * identity and a list of dependents, and a node's result is its own identity, so Evaluate's output
 * reads as an ordered list of identities.
 */
using System.Collections.Generic;

namespace Titan.Rules.Algorithms;

[System.Diagnostics.DebuggerDisplay("{Identity}")]
internal sealed class TestDependentNode
{
    public long Identity { get; set; }
    public IList<TestDependentNode> Dependents { get; set; }
}

internal sealed class TestDependentEvaluator : DependentEvaluatorBase<TestDependentNode, long, long>
{
    protected override long GetResult(TestDependentNode node)
    {
        return node.Identity;
    }

    protected override long GetIdentity(TestDependentNode node)
    {
        return node.Identity;
    }

    protected override int GetDependentCount(TestDependentNode node)
    {
        // Dependents must be a list, even an empty one; a null list throws here.
        return node.Dependents.Count;
    }

    protected override TestDependentNode GetDependent(TestDependentNode node, int index)
    {
        return node.Dependents[index];
    }
}
