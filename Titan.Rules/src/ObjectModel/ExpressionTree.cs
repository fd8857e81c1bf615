/*
 * Bundles a root node with the errors, references and call operations gathered for it, all fixed
 * by an internal constructor and exposed read-only.
 */
namespace Titan.Rules.ObjectModel
{
    public class ExpressionTree
    {
        private NodeBase mRootNode;
        private ExpressionError[] mRuleErrors;
        private Reference[] mRuleReferences;
        private CallOperation[] mRuleFunctions;

        internal ExpressionTree(NodeBase rootNode, ExpressionError[] ruleErrors, Reference[] ruleReferences, CallOperation[] ruleFunctions)
        {
            this.mRootNode = rootNode;
            this.mRuleErrors = ruleErrors;
            this.mRuleReferences = ruleReferences;
            this.mRuleFunctions = ruleFunctions;
        }

        public NodeBase Root
        {
            get
            {
                return mRootNode;
            }
        }

        public ExpressionError[] Errors
        {
            get
            {
                // Callers get a shallow copy, so they can't replace entries in the stored array; a
                // null array given to the constructor makes this throw.
                return (ExpressionError[])mRuleErrors.Clone();
            }
        }

        public Reference[] References
        {
            get
            {
                // The stored array itself is returned, so changes by one caller are seen by all.
                return mRuleReferences;
            }
        }

        public CallOperation[] FunctionCalls
        {
            get
            {
                return mRuleFunctions;
            }
        }
    }
}
