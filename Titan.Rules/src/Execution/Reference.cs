using System;
using System.Collections.Generic;
using System.Linq;

namespace Titan.Rules.Execution {
	/// <summary>
	/// <para>This is the reference class. It specifies a reference to another slot, along with where that reference's path starts from.</para>
	/// <para>References are distributed to <see cref="Slot"/>s over the course of expression evaluation. They're also used as dependents by the slots they reference.</para>
	/// </summary>
	public sealed class Reference {
		private Slot mOwner;
		private Scope mParentScope;
		private string[] mPath;

		private Slot mTarget;
		private bool mIsConditional;

		/// <summary>
		/// The path is kept as given. Its last element names a slot, and every element before it
		/// names a child scope, searched from each enclosing scope in turn.
		/// </summary>
		internal Reference(Slot owner, Scope parentScope, string[] path) {
			mOwner = owner;
			mParentScope = parentScope;
			mPath = path;
		}

		internal void SetConditional(bool isConditional) {
			mIsConditional = isConditional;
		}

		/* GET ONLY ========================================================================= */

		/// <summary>
		/// Returns the slot that owns this reference.
		/// </summary>
		public Slot Owner {
			get { return mOwner; }
		}

		/// <summary>
		/// Returns the cache slot that is being referenced. If the reference isn't resolved, this returns null.
		/// </summary>
		public Slot Target {
			get { return mTarget; }
		}

		/// <summary>
		/// Gets a value indicating whether this reference is "ignore errors" mode or not.
		/// </summary>
		public bool IsConditional {
			get { return mIsConditional; }
		}

		/* METHODS ========================================================================== */

		/// <summary>
		/// Re-resolves this slot's reference.
		/// </summary>
		/// <returns>
		/// True if the target could be found, or false if the target couldn't be found.
		/// </returns>
		public bool Resolve() {
			// The old target loses this dependent before the lookup, so a failed or changed lookup
			// never leaves a stale link on the previous slot.
			Slot lastTarget = mTarget;
			if (lastTarget != null) {
				lastTarget.RemoveDependent(this);
				mTarget = null;
			}

			if (Resolve(true)) return true;

			// The slot goes back to the engine's unresolved list only if it had been resolved
			// before, so a reference that never resolved is not queued again each time it is
			// retried.
			if (lastTarget != null) mOwner.Engine.AddUnresolvedSlot(mOwner);
			return false;
		}

		internal bool Resolve(bool addToTarget) {
			// The lookup goes outward through the enclosing scopes, and the nearest match wins.
			// For a path "a.b", the owner's own scope is tried first, then its parent, and so on
			// up to the root.
			for (Scope current = mParentScope; current != null; current = current.Parent) {
				if (ResolveImpl(current, addToTarget)) return true;
			}
			return false;
		}

		private bool ResolveImpl(Scope resolveFrom, bool addToTarget) {
			Scope currentTarget = resolveFrom;
			Slot myTarget;

			int pathPosition = 0;
			if (mPath.Length > 1) {
				for (; pathPosition < mPath.Length - 1; pathPosition++) {
					if ((currentTarget = currentTarget.Scopes[mPath[pathPosition]]) == null) return false;
				}
			}

			// This is the last path element, or the only one when the path has length 1, looked up
			// as a slot name, without regard to case.
			if ((myTarget = currentTarget.Slots[mPath[pathPosition]]) == null) return false;

			// Binding would close a loop if the target already depends on the owner, directly or
			// through other slots. An exception is thrown here instead of returning false.
			if (DependsOn(mOwner, myTarget)) throw new CircularReferenceException();

			mTarget = myTarget;
			if (addToTarget) mTarget.AddDependent(this);
			return true;
		}

		/// <summary>
		/// Breadth-first walk over the slots that depend on toCheck, through each Reference's
		/// Owner. checkedList is keyed by Identity so each slot is queued at most once, and the
		/// walk ends on cycles.
		/// </summary>
		private static bool DependsOn(Slot toCheck, Slot toFind) {
			var checkedList = new HashSet<long>();
			var avoidList = new Queue<Slot>();
			Slot nextCheck = toCheck;
			while (true) {
				if (nextCheck == toFind) return true;

				for (int i = 0; i < nextCheck.Dependents.Count; i++) {
					Slot dependentSlot = nextCheck.Dependents[i].Owner;
					if (checkedList.Add(dependentSlot.Identity)) {
						avoidList.Enqueue(dependentSlot);
					}
				}

				if (avoidList.Count <= 0) break;
				nextCheck = avoidList.Dequeue();
			}
			return false;
		}

		/// <summary>
		/// Returns the value currently stored in this reference target.
		/// </summary>
		/// <returns>
		/// The value currently stored in this reference target, or <b>null</b> if this reference couldn't resolve its target.
		/// </returns>
		public Value GetValue() {
			if (mTarget == null) {
				// A lazy retry, so a target added after this reference was built can still be
				// found.
				Resolve();
				if (mTarget == null) return null;
			}

			return mTarget.RetrieveInternalValue();
		}
	} // class Reference
} // namespace Titan.Rules.Execution
