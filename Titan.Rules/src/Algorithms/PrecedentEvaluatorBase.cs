using System.Collections.Generic;

namespace Titan.Rules.Algorithms;

/// <summary>
/// This method implements the core algorithm of evaluating a list of nodes' precedents
/// using a stack-based state-machine.
/// </summary> 
/// <remarks>
/// Each node has a property called 'Precedents' which is a collection of precedent nodes.
/// When identities are used, all evaluated nodes must have unique identities. No node will 
/// be evaluated with the same identity. If a node is a precedent of the other, then the 
/// precedent is evaluated first, and results are returned in that order, so a precedent comes
/// before the nodes that depend on it. Results are unique. Precedents
/// will be evaluated only once, even if a precedent has multiple precedents. This type
/// implements the algorithm in a non-recursive way, and thus avoiding stack overflow 
/// problems. Implementations must provide the identity mechanism and getters for precedent
/// information.
/// </remarks>
internal abstract class PrecedentEvaluatorBase<TNode, TNodeIdentity, TResult> where TNode : class
{
    [System.Diagnostics.DebuggerDisplay("Node = {Node}, NextPrecedent = {NextPrecedent} ")]
    private struct NodeToProcess
    {
        public TNode Node;
        public int NextPrecedent;
    }

    private const int DEPENDENCY_EVAL_DEFAULT_CAPACITY = 64;
    private static readonly TResult[] EmptyResults = new TResult[0];

    abstract protected TResult GetResult(TNode node);
    abstract protected TNodeIdentity GetIdentity(TNode node);
    abstract protected int GetPrecedentCount(TNode node);
    abstract protected TNode GetPrecedent(TNode node, int index);

    /// <summary>
    /// Evaluates a list of nodes and their precedents.
    /// This method implements the core algorithm of evaluating a list of nodes' precedents
    /// using a stack-based state-machine.
    /// </summary>
    public TResult[] Evaluate(IList<TNode> initial)
    {
        if (initial.Count == 0)
        {
            return EmptyResults;
        }

        // Capacity is only a starting size; both collections grow as needed.
        int capacity = System.Math.Max(DEPENDENCY_EVAL_DEFAULT_CAPACITY, initial.Count);
        var nodesToProcess = new Stack<NodeToProcess>(capacity);
        var resultList = new List<TNode>(capacity);

        // Push all nodes in the initial list onto the stack
        // in the REVERSE order,
        //
        // -> Make letter A be the first to be visited.
        // -> And have B C D be pushed into the stack, because A depends (uses) them.
        // -> Finally hit the bottom where none of A's dependencies has dependents, that A is the only dependent.
        // -> Add A to the list of results, and repeat the same operation for B (A is its dependent) and so on.
        //
        // A -- B
        //   -- C
        //   -- D -- E

        // In the reverse order, stack will look like this: { D, C, B } with D at the top
        for (int i = 0; i < initial.Count; i++)
        {
            nodesToProcess.Push(new NodeToProcess() { Node = initial[i] });
        }

        // A hash set to store results
        var unique = new HashSet<TNodeIdentity>();

        while (nodesToProcess.Count > 0)
        {
            var node = nodesToProcess.Pop();

            // If the given node hasn't yet been processed,
            // select the 'next' precedent node,
            // that is, the next node that the current node depends on.
            int precedentCount = GetPrecedentCount(node.Node);
            TNode precedentNode = null;
            // Post-increment advances the cursor even on the break, so the re-pushed frame resumes
            // after this precedent.
            for (int next; (next = node.NextPrecedent++) < precedentCount;)
            {
                precedentNode = GetPrecedent(node.Node, next);

                // If the instruction  has not been visited, process it next.
                if (precedentNode != null)
                {
                    var identity = GetIdentity(precedentNode);
                    if (!unique.Contains(identity))
                    {
                        break;
                    }
                    // Cleared so a fully visited list falls through to the emit branch instead of
                    // pushing a visited node.
                    precedentNode = null;
                }
            }

            if (precedentNode != null)
            {
                // Push this instruction onto the stack,
                // with a revised value of NextPrecedent.
                nodesToProcess.Push(node);
                // Push the precedent onto the stack.
                nodesToProcess.Push(new NodeToProcess() { Node = precedentNode });
            }
            else
            {
                // Got here because this instruction has no unvisited precedents.
                if (unique.Add(GetIdentity(node.Node)))
                {
                    resultList.Add(node.Node);
                }
            }
        }

        var results = new List<TResult>(resultList.Count);
        for (int i = 0; i < resultList.Count; i++)
        {
            var result = GetResult(resultList[i]);
            // Null results are dropped, so the returned array can be shorter than the number of
            // nodes visited.
            if (result != null)
            {
                results.Add(result);
            }
        }

        return results.ToArray();
    }
}
