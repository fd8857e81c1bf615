using System.Collections.Generic;

namespace Titan.Rules.Algorithms;

/// <summary>
/// Base class that evaluates a collection of nodes and their dependents.
/// </summary>
/// <typeparam name="TNode">The node type. Nodes are reference type.</typeparam>
/// <typeparam name="TResult">The result of the evaluation</typeparam>
internal abstract class DependentEvaluatorBase<TNode, TNodeIdentity, TResult>
{
    /// <summary>
    /// Sizing hint only; the conversion below builds its own collections without using it.
    /// </summary>
    private const int DEPENDENCY_EVAL_DEFAULT_CAPACITY = 64;

    private static readonly TResult[] EmptyResults = new TResult[0];

    /// <summary>
    /// Node-With-Precedents associates a node, its identity and its precedents.
    /// It allows evaluating any type of nodes, without knowing the shape of node's
    /// internal structure.
    /// </summary>
    private sealed class NodeWithPrecedents : System.IEquatable<NodeWithPrecedents>
    {
        public readonly TNode Node;
        public readonly TNodeIdentity NodeIdentity;
        /// <summary>
        /// Filled while walking dependents, so a node's precedents are the nodes that listed it as
        /// a dependent.
        /// </summary>
        public readonly List<NodeWithPrecedents> Precedents = new List<NodeWithPrecedents>();

        internal NodeWithPrecedents(TNode node, TNodeIdentity identity)
        {
            Node = node;
            NodeIdentity = identity;
        }

        /// <summary>
        /// Equality is by identity alone, which is what lets Precedents.Contains skip a node
        /// already linked through another path.
        /// </summary>
        bool System.IEquatable<NodeWithPrecedents>.Equals(NodeWithPrecedents other)
        {
            return System.Collections.Generic.EqualityComparer<TNodeIdentity>.Default.Equals(NodeIdentity, other.NodeIdentity);
        }
    }

    /// <summary>
    /// This type enables evaluating a list of nodes with its precedents.
    /// The results are returned in the reverse order.
    /// The results are unique because all precedents are guaranteed to be evaluated
    /// only once.
    /// </summary>
    private sealed class NodeWithPrecedentsEvaluator : PrecedentEvaluatorBase<NodeWithPrecedents, TNodeIdentity, TResult>
    {
        /// <summary>
        /// Results are produced by the outer evaluator, so subclasses only supply node access and
        /// GetResult once.
        /// </summary>
        private DependentEvaluatorBase<TNode, TNodeIdentity, TResult> mParentEvaluator;

        internal NodeWithPrecedentsEvaluator(DependentEvaluatorBase<TNode, TNodeIdentity, TResult> parent)
        {
            mParentEvaluator = parent;
        }

        protected override TResult GetResult(NodeWithPrecedents node)
        {
            return mParentEvaluator.GetResult(node.Node);
        }

        protected override TNodeIdentity GetIdentity(NodeWithPrecedents node)
        {
            return node.NodeIdentity;
        }

        protected override int GetPrecedentCount(NodeWithPrecedents node)
        {
            return node.Precedents.Count;
        }

        protected override NodeWithPrecedents GetPrecedent(NodeWithPrecedents node, int index)
        {
            return node.Precedents[index];
        }
    }

    private readonly NodeWithPrecedentsEvaluator mChildEvaluator;

    protected DependentEvaluatorBase()
    {
        // Built here because the inner evaluator calls back into this instance for results.
        mChildEvaluator = new NodeWithPrecedentsEvaluator(this);
    }

    abstract protected TResult GetResult(TNode node);
    abstract protected TNodeIdentity GetIdentity(TNode node);
    abstract protected int GetDependentCount(TNode node);
    abstract protected TNode GetDependent(TNode node, int index);

    /// <summary>
    /// Evaluates a list of nodes and their dependents.
    /// </summary>
    public TResult[] Evaluate(IList<TNode> initial)
    {
        // Empty input skips the graph walk and shares one zero-length array.
        if (initial.Count == 0)
        {
            return EmptyResults;
        }

        var precedents = ConvertToPrecedents(initial);
        return mChildEvaluator.Evaluate(precedents);
    }

    /// <summary>
    /// Gets the list of unique nodes and their respective precedents, and converts it
    /// a list of <see cref="NodeWithPrecedents"/> that can be passed to
    /// <see cref="mChildEvaluator"/> to be evaluated.
    /// </summary>
    IList<NodeWithPrecedents> ConvertToPrecedents(IList<TNode> initial)
    {
        int capacity = System.Math.Max(DEPENDENCY_EVAL_DEFAULT_CAPACITY, initial.Count);
        // Every initial node is pushed, including duplicates; a duplicate just reuses the entry
        // found in the dictionary.
        var nodesToProcess = new Stack<TNode>(initial);
        var nodesAdded = new Dictionary<TNodeIdentity, NodeWithPrecedents>();
        var queue = new List<NodeWithPrecedents>();

        while (nodesToProcess.Count > 0)
        {
            // Get the top-most precedent node in the stack.
            var node = nodesToProcess.Pop();
            var nodeIdentity = GetIdentity(node);

            NodeWithPrecedents nodeWithPrecedents;
            if (!nodesAdded.TryGetValue(nodeIdentity, out nodeWithPrecedents))
            {
                // No value associated to the nodeIdentity, create a new instance.
                nodeWithPrecedents = new NodeWithPrecedents(node, nodeIdentity);
                nodesAdded.Add(nodeIdentity, nodeWithPrecedents);
                // The queue keeps discovery order, and every discovered node appears in it exactly
                // once.
                queue.Add(nodeWithPrecedents);
            }

            // Get all its dependents and push them in the stack
            int dependentCount = GetDependentCount(node);
            for (int i = 0; i < dependentCount; i++)
            {
                var dependent = GetDependent(node, i);
                var dependentIdentity = GetIdentity(dependent);

                if (!nodesAdded.TryGetValue(dependentIdentity, out var dependentWithPrecedents))
                {
                    dependentWithPrecedents = new NodeWithPrecedents(dependent, dependentIdentity);
                    nodesAdded.Add(dependentIdentity, dependentWithPrecedents);
                    queue.Add(dependentWithPrecedents);
                    // Only newly seen dependents are pushed, so each node's dependents are
                    // expanded once and cycles cannot loop forever.
                    nodesToProcess.Push(dependent);
                }

                // Add the node as its dependent's precedent.
                if (!dependentWithPrecedents.Precedents.Contains(nodeWithPrecedents))
                {
                    dependentWithPrecedents.Precedents.Add(nodeWithPrecedents);
                }
            }
        }

        // Every node is handed over as a starting point; the precedent evaluator removes repeats
        // through its identity set.
        return queue;
    }
}
