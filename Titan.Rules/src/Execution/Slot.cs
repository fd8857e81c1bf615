using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Globalization;
using Titan.Rules.ObjectModel;

namespace Titan.Rules.Execution {
	/// <summary>
	/// <para>This is the Cache Slot class. A slot holds a value, or a rule whose result is its value.</para>
	/// <para>Slots that use this slot in their rules are its dependents, and are recalculated whenever its value changes.</para>
	/// </summary>
	[DebuggerDisplay("[Slot] {Name,nq}")]
	public sealed class Slot {
		private string mName;
		private string[] mPath;
		private ExecutionEngine mEngine;
		private Scope mParent;
		private long mIdentity;
		private Value mValue = new Value();
		private string mRule;
		private InstructionList mInstructions;
		private ExecutionPlan mPlan;
		private List<Reference> mDependents = new List<Reference>();
		private IList<Reference> mDependentsView;

		/// <summary>
		/// Raised whenever the <see cref="Name"/> is changed.
		/// </summary>
		public event EventHandler<SlotNameChangedEventArgs> NameChanged;

		/// <summary>
		/// Raised whenever the <see cref="Parent"/> is changed.
		/// </summary>
		public event EventHandler<SlotParentChangedEventArgs> ParentChanged;

		/// <summary>
		/// Raised whenever the value is assigned. While updates are suppressed, the event is raised on the last ResumeUpdate.
		/// </summary>
		public event EventHandler<SlotValueChangedEventArgs> ValueChanged;

		/// <summary>
		/// A new slot has no parent, so its path is just its own name.
		/// </summary>
		internal Slot(ExecutionEngine engine, string name) {
			mEngine = engine;
			mName = name;
			mPath = new string[] { name };
			mIdentity = engine.GetNextSlotIdentity();
			mDependentsView = mDependents.AsReadOnly();
		}

		/// <summary>
		/// Creates a slot for a one-off calculation in a scope. The parent is set without joining the scope's list,
		/// so no reference can find the slot.
		/// </summary>
		internal static Slot CreateCalculationSlot(Scope scope) {
			var slot = new Slot(scope.Engine, String.Empty);
			slot.mParent = scope;
			return slot;
		}

		/* GETTERS/SETTERS
		 * =================================================================================== */

		internal long Identity {
			get { return mIdentity; }
		}

		/// <summary>
		/// Returns the references, held by other slots' rules, that point to this slot.
		/// </summary>
		public IList<Reference> Dependents {
			get { return mDependentsView; }
		}

		/// <summary>
		/// Returns the scope this slot belongs to, or <b>null</b> if it has none.
		/// </summary>
		public Scope Parent {
			get { return mParent; }
		}

		/// <summary>
		/// Returns the <see cref="ExecutionEngine"/> instance this slot belongs to.
		/// </summary>
		public ExecutionEngine Engine {
			get { return mEngine; }
		}

		/// <summary>
		/// Returns or sets the name associated with this slot.
		/// </summary>
		public string Name {
			get { return mName; }
			set {
				// A change that only alters case of the current name is allowed.
				if (mParent != null && String.Compare(value, mName, true, CultureInfo.InvariantCulture) != 0
					&& (mParent.Slots[value] != null || mParent.Scopes[value] != null)) {
					throw new InvalidOperationException();
				}

				var e = new SlotNameChangedEventArgs(this, mName, value);
				mName = value;
				mPath = (string[])mPath.Clone();
				mPath[mPath.Length - 1] = value;

				// References to the old name are lost, and references waiting for the new name are found.
				ResolveDependents();
				mEngine.CheckUnresolvedSlots(false, true);
				OnNameChanged(e);
			}
		}

		/// <summary>
		/// Returns or sets the value of this slot: null, a number, a boolean, a date, a string or an <see cref="ErrorType"/>.
		/// Setting a value drops the rule, and recalculates the dependents.
		/// </summary>
		public object Value {
			get { return mValue.GetValue(); }
			set {
				Value newValue;
				switch (value) {
					case null: newValue = new Value(); break;
					case double d: newValue = new Value(d); break;
					case int i: newValue = new Value((double)i); break;
					case bool b: newValue = new Value(b); break;
					case DateTime dt: newValue = new Value(dt); break;
					case string s: newValue = new Value(s); break;
					case ErrorType et: newValue = new Value(et); break;
					default: throw new ArgumentException(null, "value");
				}

				ReleaseRule();
				AssignInternalValue(newValue);
				Recalculate();
			}
		}

		/// <summary>
		/// Returns or sets the rule whose result is this slot's value. A null or empty rule clears the value.
		/// A rule that does not parse throws <see cref="InvalidRuleException"/>, and one that refers back to this slot
		/// throws <see cref="CircularReferenceException"/>; either leaves the slot as it was.
		/// </summary>
		public string Rule {
			get { return mRule; }
			set {
				if (String.IsNullOrEmpty(value)) {
					Value = null;
					return;
				}

				var tree = ExpressionParser.Parse(value, mEngine.Culture);
				if (tree == null || tree.Errors.Length != 0) throw new InvalidRuleException();
				InstructionList list = InstructionList.FromExpression(tree, this);

				// The new references are bound before the old ones are released, so a circular one can be undone.
				Reference[] references = list.References;
				bool resolved = true;
				try {
					foreach (Reference reference in references) {
						if (!reference.Resolve(true)) resolved = false;
					}
				} catch (CircularReferenceException) {
					foreach (Reference reference in references) {
						if (reference.Target != null) reference.Target.RemoveDependent(reference);
					}
					throw;
				}

				ReleaseRule();
				mRule = value;
				mInstructions = list;
				// A reference not found yet is retried whenever a slot is added or renamed.
				if (!resolved) mEngine.AddUnresolvedSlot(this);
				Recalculate();
			}
		}

		/* METHODS
		 * =================================================================================== */

		/// <summary>
		/// Returns the path from the root scope to this slot.
		/// </summary>
		/// <returns>The path from the root scope to this slot, including this slot.</returns>
		public string[] GetPath() {
			return (string[])mPath.Clone();
		}

		internal InstructionList GetInstructions() {
			return mInstructions;
		}

		/// <summary>
		/// Takes over a value computed by the instruction list, and raises or queues <see cref="ValueChanged"/>.
		/// </summary>
		internal void AssignInternalValue(Value value) {
			var e = new SlotValueChangedEventArgs(this, mValue.GetValue(), value.GetValue());
			mValue = value;
			if (mEngine.SuppressionLevel == 0) OnValueChanged(e);
			else mEngine.QueueValueChangedEvent(() => OnValueChanged(e));
		}

		/// <summary>
		/// Returns a copy, because the virtual machine changes the values on its stack in place.
		/// </summary>
		internal Value RetrieveInternalValue() {
			return mValue.Clone();
		}

		internal void AddDependent(Reference reference) {
			mDependents.Add(reference);
			mEngine.IncrementCalculationVersion();
		}

		internal void RemoveDependent(Reference reference) {
			mDependents.Remove(reference);
			mEngine.IncrementCalculationVersion();
		}

		/// <summary>
		/// Retries the references that have no target. Returns true when none is left.
		/// </summary>
		internal bool CheckUnresolved(bool calculateOnFullResolve) {
			if (mInstructions == null) return true;
			foreach (Reference reference in mInstructions.References) {
				if (reference.Target == null && !reference.Resolve(true)) return false;
			}
			if (calculateOnFullResolve) Recalculate();
			return true;
		}

		/// <summary>
		/// Recalculates the rule, after a function it calls has been bound.
		/// </summary>
		internal void Invalidate() {
			if (mInstructions != null) Recalculate();
		}

		internal void PropagateChangedParent(string[] parentPath) {
			var path = new string[parentPath.Length + 1];
			parentPath.CopyTo(path, 0);
			path[parentPath.Length] = mName;
			mPath = path;
		}

		internal void ChangeParentInternal(Scope newParent) {
			if (mParent == newParent) return;

			if (newParent != null) {
				if (newParent.Engine != mEngine) throw new InvalidOperationException();
				if (newParent.Slots[mName] != null || newParent.Scopes[mName] != null) throw new InvalidOperationException();
			}

			var e = new SlotParentChangedEventArgs(this, mParent, newParent);
			PropagateChangedParent(newParent == null ? new string[0] : newParent.GetPath());
			mParent = newParent;
			ResolveDependents();
			OnParentChanged(e);
		}

		private void Recalculate() {
			if (mPlan == null) mPlan = new ExecutionPlan(this);
			mPlan.Execute();
		}

		private void ReleaseRule() {
			if (mInstructions != null) {
				foreach (Reference reference in mInstructions.References) {
					if (reference.Target != null) reference.Target.RemoveDependent(reference);
				}
			}
			mEngine.RemoveUnresolvedSlot(this);
			mInstructions = null;
			mRule = null;
		}

		/// <summary>
		/// Looks up again the references to this slot, after its name or place changed. The rules that lost it
		/// are recalculated.
		/// </summary>
		private void ResolveDependents() {
			var lost = new List<Slot>();
			// A copy is walked, because Resolve takes each reference out of this list first.
			foreach (Reference reference in new List<Reference>(mDependents)) {
				if (!reference.Resolve()) lost.Add(reference.Owner);
			}
			foreach (InstructionList il in mEngine.EvaluateAll(lost)) mEngine.Execute(il, true);
		}

		private void OnNameChanged(SlotNameChangedEventArgs e) {
			var t = NameChanged;
			if (t != null) t(this, e);
		}

		private void OnParentChanged(SlotParentChangedEventArgs e) {
			var t = ParentChanged;
			if (t != null) t(this, e);
		}

		private void OnValueChanged(SlotValueChangedEventArgs e) {
			var t = ValueChanged;
			if (t != null) t(this, e);
		}
	} // class Slot

	/// <summary>
	/// <para>EventArgs class for <see cref="Slot.NameChanged"/>.</para>
	/// </summary>
	public class SlotNameChangedEventArgs : EventArgs {
		/// <summary>
		/// Constructs a new <see cref="SlotNameChangedEventArgs"/> with a specified source slot, old name, and new name.
		/// </summary>
		/// <param name="slot">The slot that was changed.</param>
		/// <param name="oldName">The slot's old name.</param>
		/// <param name="newName">The slot's new name.</param>
		public SlotNameChangedEventArgs(Slot slot, string oldName, string newName) {
			SourceSlot = slot;
			OldName = oldName;
			NewName = newName;
		}

		/// <summary>
		/// Returns the slot's old name.
		/// </summary>
		public string OldName { get; private set; }

		/// <summary>
		/// Returns the slot's new name.
		/// </summary>
		public string NewName { get; private set; }

		/// <summary>
		/// Returns the slot that was changed.
		/// </summary>
		public Slot SourceSlot { get; private set; }
	} // class SlotNameChangedEventArgs

	/// <summary>
	/// <para>EventArgs class for <see cref="Slot.ParentChanged"/>.</para>
	/// </summary>
	public class SlotParentChangedEventArgs : EventArgs {
		private Scope mOldParent;
		private Scope mNewParent;

		/// <summary>
		/// Constructs a new <see cref="SlotParentChangedEventArgs"/> with a specified source slot, old parent, and new parent.
		/// </summary>
		/// <param name="slot">The slot that was changed.</param>
		/// <param name="oldParent">The slot's old parent.</param>
		/// <param name="newParent">The slot's new parent.</param>
		public SlotParentChangedEventArgs(Slot slot, Scope oldParent, Scope newParent) {
			mOldParent = oldParent;
			mNewParent = newParent;

			SourceSlot = slot;
		}

		/// <summary>
		/// Returns the slot's old parent.
		/// </summary>
		public Scope OldParent {
			get { return mOldParent; }
		}

		/// <summary>
		/// Returns the slot's new parent.
		/// </summary>
		public Scope NewParent {
			get { return mNewParent; }
		}

		/// <summary>
		/// Returns the slot that was changed.
		/// </summary>
		public Slot SourceSlot { get; private set; }
	} // class SlotParentChangedEventArgs

	/// <summary>
	/// <para>EventArgs class for Which value was last changed in a slot.</para>
	/// </summary>
	public class SlotValueChangedEventArgs : EventArgs {
		/// <summary>
		/// The old and new values are held as plain objects. Nothing is copied here, so any mutable
		/// value is shared with the caller.
		/// </summary>
		private object mOldValue;
		private object mNewValue;

		/// <summary>
		/// Constructs a new <see cref="SlotValueChangedEventArgs"/> with a specified source slot, old value, and new value.
		/// </summary>
		/// <param name="slot">The slot that was changed.</param>
		/// <param name="oldValue">The slot's old value.</param>
		/// <param name="newValue">The slot's new value.</param>
		public SlotValueChangedEventArgs(Slot slot, object oldValue, object newValue) {
			mOldValue = oldValue;
			mNewValue = newValue;

			SourceSlot = slot;
		}

		/// <summary>
		/// Returns the slot's last value.
		/// </summary>
		public object OldValue {
			get { return mOldValue; }
		}

		/// <summary>
		/// Returns the slot's new value.
		/// </summary>
		public object NewValue {
			get { return mNewValue; }
		}

		/// <summary>
		/// Returns the slot that was changed.
		/// </summary>
		public Slot SourceSlot { get; private set; }
	} // class SlotValueChangedEventArgs
} // namespace Titan.Rules.Execution
