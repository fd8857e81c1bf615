namespace Titan.Rules.ObjectModel
{
    /// <summary>
    /// Base class to all node types which represent literals.
    /// </summary>
    public abstract class LiteralBase
        : NodeBase
    {
        /// <summary>
        /// Protected so that only derived literal types can be constructed.
        /// </summary>
        protected LiteralBase()
        {
        }
    }
}
