/*
 * Minimal node and evaluator pair for exercising the precedent walk directly: each node carries a
 * long identity and a list of precedents, and a node's result is its own identity, so Evaluate's
 * output reads as an ordered list of identities.
 */
using System.Collections.Generic;

namespace Titan.Rules.Algorithms;


[System.Diagnostics.DebuggerDisplay("{Identity}")]
internal sealed class TestPrecedentNode
{
    public long Identity { get; set; }
    public IList<TestPrecedentNode> Precedents { get; set; }
}

internal sealed class TestPrecedentEvaluator : PrecedentEvaluatorBase<TestPrecedentNode, long, long>
{
    protected override long GetResult(TestPrecedentNode node)
    {
        return node.Identity;
    }

    protected override long GetIdentity(TestPrecedentNode node)
    {
        return node.Identity;
    }

    protected override int GetPrecedentCount(TestPrecedentNode node)
    {
        return node.Precedents.Count;
    }

    /// <summary>
    /// Entries in the list may be null; the base evaluator skips a null precedent instead of
    /// pushing it.
    /// </summary>
    protected override TestPrecedentNode GetPrecedent(TestPrecedentNode node, int index)
    {
        return node.Precedents[index];
    }
}
