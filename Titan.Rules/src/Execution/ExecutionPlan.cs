/*
 * Caches the instruction lists that the engine builds for a Slot's children, stamped with the
 * engine's calculation version at build time. While the engine's suppression level is nonzero,
 * Execute only queues the slot as a pending update. Otherwise it runs the slot's own instructions
 * first, then each cached child list in order.
 */
namespace Titan.Rules.Execution
{
	internal class ExecutionPlan
	{
		//--------------------------------------------------------------------
		// CONSTANTS
		//--------------------------------------------------------------------

		private const int DEPENDENCY_EVAL_DEFAULT_CAPACITY = 64;
		
		//--------------------------------------------------------------------
		// FIELDS
		//--------------------------------------------------------------------

		private Slot mOwner;
		private ExecutionEngine mEngine;
		private long mVersion;
		private InstructionList[] mInstructions;
		
		//--------------------------------------------------------------------
		// CONSTRUCTION
		//--------------------------------------------------------------------

		internal ExecutionPlan(Slot owner)
		{
			mOwner = owner;
			mEngine = owner.Engine;
			if(mEngine.SuppressionLevel == 0) Evaluate();
		}

		//--------------------------------------------------------------------
		// CORE CODE
		//--------------------------------------------------------------------

		private void Evaluate()
		{
			ExecutionEngine engine = mEngine;
			mInstructions = engine.EvaluateChildren(mOwner);
			mVersion = engine.CalculationVersion;
		}
		public void Execute()
		{
			// Execute the code...
			ExecutionEngine engine = mEngine;
			if (engine.SuppressionLevel != 0)
			{
				engine.QueuePendingUpdate(mOwner);
				return;
			}

			// The child lists are rebuilt only when the engine's calculation version differs from
			// the one stamped at the last Evaluate.
			if (mVersion != engine.CalculationVersion) Evaluate();

			InstructionList i = mOwner.GetInstructions();
			if (i != null) engine.Execute(i, false);

			foreach(InstructionList il in mInstructions)
			{
				engine.Execute(il, false);
			}
		}
	}
}
