using System;

namespace Titan.Rules.Execution {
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
