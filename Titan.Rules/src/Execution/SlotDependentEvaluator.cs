/*
 * Binds the dependent walk to slots: a slot is identified by its long Identity, its dependents are
 * the Owner of each entry in its Dependents list, and its result is the instruction list it
 * returns.
 */
namespace Titan.Rules.Execution;

using Algorithms;

/// <summary>
/// Evaluates a slot dependency tree.
/// </summary>
internal sealed class SlotDependentEvaluator : DependentEvaluatorBase<Slot, long, InstructionList>
{
    /// <summary>
    /// A single shared instance serves all callers because Evaluate keeps its working collections
    /// in locals, not fields.
    /// </summary>
    public static readonly SlotDependentEvaluator Instance = new SlotDependentEvaluator();

    protected override InstructionList GetResult(Slot node)
    {
        return node.GetInstructions();
    }

    protected override long GetIdentity(Slot node)
    {
        return node.Identity;
    }

    protected override int GetDependentCount(Slot node)
    {
        return node.Dependents.Count;
    }

    protected override Slot GetDependent(Slot node, int index)
    {
        return node.Dependents[index].Owner;
    }
}
