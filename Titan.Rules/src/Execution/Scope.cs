using System.Collections.Generic;
using System.Collections;
using System.Diagnostics;
using System;
using Titan.Rules.ObjectModel;
using Titan.Rules.Properties;
using System.Globalization;

namespace Titan.Rules.Execution {
	/// <summary>
	/// <para>This is the Cache Scope class. Cache Scopes are virtual scopes that contain <see cref="Slot"/>s or other Cache Scopes.</para>
	/// <para>Cache Scopes serve as a way to organize groups of slots, as well as share the data between them.</para>
	/// </summary>
	[DebuggerDisplay("[Scope] {Name,nq}")]
	public sealed class Scope {
		private string mName;
		private string[] mPath;
		private ExecutionEngine mEngine;
		private Scope mRoot;
		private Scope mParent;
		private ScopeCollection mScopes;
		private SlotCollection mSlots;

		/// <summary>
		/// Raised whenever the <see cref="Name"/> is changed.
		/// </summary>
		public event EventHandler<ScopeNameChangedEventArgs> NameChanged;

		/// <summary>
		/// A new scope has no parent, so its path is just its own name.
		/// </summary>
		internal Scope(ExecutionEngine engine, string name) {
			mEngine = engine;
			mName = name;
			mPath = new string[] { name };
			mSlots = new SlotCollection(this);
			mScopes = new ScopeCollection(this);
		}

		/* GETTERS/SETTERS
		 * =================================================================================== */

		/// <summary>
		/// Returns or sets the name associated with this scope.
		/// </summary>
		public string Name {
			get { return mName; }
			set {
				ChangeNameInternal(value);
			}
		}

		/// <summary>
		/// Returns the <see cref="ExecutionEngine"/> instance this scope belongs to.
		/// </summary>
		public ExecutionEngine Engine {
			get { return mEngine; }
		}

		/// <summary>
		/// Returns the root scope for this scope. If this scope has no parent, returns <b>null</b>.
		/// </summary>
		public Scope Root {
			get { return mRoot; }
		}

		/// <summary>
		/// Returns or sets the parent for this scope.
		/// </summary>
		public Scope Parent {
			get { return mParent; }
			set {
				// Assigning the same parent again does nothing, so no exception is raised for the
				// name already being in use.
				if (mParent == value) return;

				if (value == null) {
					Remove();
					return;
				}

				// Reparenting is done through the new parent's collection so that both lists and
				// the path are updated together.
				value.Scopes.Add(this);
			}
		}

		/// <summary>
		/// Returns the list of scopes that are children of this scope.
		/// </summary>
		public ScopeCollection Scopes {
			get { return mScopes; }
		}

		/// <summary>
		/// Returns the list of slots that are children of this scope.
		/// </summary>
		public SlotCollection Slots {
			get { return mSlots; }
		}

		/// <summary>
		/// Returns or sets a generic object that can be used to hold user specified data. This does not affect the operation of the engine.
		/// Defaults to <b>null</b>.
		/// </summary>
		public Object Tag { get; set; }

		/* METHODS
		 * =================================================================================== */

		/// <summary>
		/// Calculates a given expression, and returns the result.
		/// </summary>
		/// <param name="rule">The rule containing the expression to evaluate.</param>
		/// <returns>The result of the expression's evaluation.</returns>
		public object Calculate(string rule) {
			object result;
			if (TryCalculate(rule, out result)) return result;

			throw new InvalidRuleException();
		}

		/// <summary>
		/// Attempts to calculate an arbitrary expression.
		/// </summary>
		/// <param name="rule">The rule containing the expression to evaluate.</param>
		/// <param name="result">When this method returns, contains the result of the calculation. This parameter is undefined unless the return value of this function is true.</param>
		/// <returns>True if the calculation was successful (when object result is valid), or false if it failed (when object result is undefined).</returns>
		public bool TryCalculate(string rule, out object result) {
			// A null or empty rule succeeds with an empty string as the result. The "!= null"
			// idiom assigns result and returns a bool in one expression.
			if (String.IsNullOrEmpty(rule)) return (result = String.Empty) != null;

			var tree = ExpressionParser.Parse(rule, mEngine.Culture);
			// Parse errors give false with a null result. Nothing has been evaluated at this
			// point.
			if (tree == null || tree.Errors.Length != 0) return (result = null) != null;

			Slot tempSlot = Slot.CreateCalculationSlot(this);
			InstructionList list = InstructionList.FromExpression(tree, tempSlot);
			if (list == null) return (result = null) != null;

			// The references are resolved without registering as dependents on their targets, so
			// this one-off calculation slot leaves no lasting links behind.
			foreach (Reference reference in list.References) reference.Resolve(false);

			mEngine.Execute(list, false);

			result = tempSlot.Value;
			return true;
		}

		/// <summary>
		/// Returns the path from the root scope to this scope.
		/// </summary>
		/// <returns>The path from the root scope to this scope, including this scope.</returns>
		public string[] GetPath() {
			return (string[])mPath.Clone();
		}

		/// <summary>
		/// Removes this scope from its parent. If this scope has no parent, this method does nothing.
		/// </summary>
		public void Remove() {
			if (Parent == null) return;
			Parent.Scopes.Remove(this);
		}

		private bool IsNameInUse(string name) {
			foreach (Scope scope in mScopes) {
				// Names are unique per parent across both child scopes and slots, and compared
				// without regard to case.
				if (String.Compare(name, scope.Name, true, CultureInfo.InvariantCulture) == 0) return true;
			}
			foreach (Slot slot in mSlots) {
				if (String.Compare(name, slot.Name, true, CultureInfo.InvariantCulture) == 0) return true;
			}
			return false;
		}

		private void ChangeNameInternal(string newName) {
			// A change that only alters case of the current name is allowed, even though
			// IsNameInUse would match the scope itself.
			if (mParent != null && mParent.IsNameInUse(newName) && String.Compare(newName, Name, true, CultureInfo.InvariantCulture) != 0) {
				throw new InvalidOperationException();
			}

			string[] newPath = (string[])mPath.Clone();
			// This scope's own path is updated here. The cached paths of child scopes and slots
			// are rebuilt once the new name is set.
			newPath[newPath.Length - 1] = newName;

			// The event arguments are built before the fields change, so they still carry the old
			// name.
			var e = new ScopeNameChangedEventArgs(this, mName, newName);
			mName = newName;
			mPath = newPath;
			PropagateChangedParent(mParent);
			OnNameChanged(e);
		}

		private void ChangeParentInternal(Scope newParent) {
			if (mParent == newParent) return;

			if (newParent != null) {
				// The check order matters: a different engine, then a name clash in the target,
				// then a move into its own subtree. Any of these throws before any state changes.
				if (newParent.mEngine != mEngine) throw new InvalidOperationException();
				if (newParent.IsNameInUse(mName)) throw new InvalidOperationException();
				if (newParent == this || ChangeParentInternal_IsChild(this, newParent)) throw new InvalidOperationException();
			}

			// Paths and roots are rebuilt before mParent is set. PropagateChangedParent reads
			// newParent.mPath directly and does not read mParent.
			PropagateChangedParent(newParent);

			mParent = newParent;
		}

		/// <summary>
		/// Recursive search for scopeToCheck below parentScope, used to stop a scope from becoming
		/// a child of its own descendant.
		/// </summary>
		private bool ChangeParentInternal_IsChild(Scope parentScope, Scope scopeToCheck) {
			foreach (Scope myScope in parentScope.mScopes) {
				if (myScope == scopeToCheck) return true;
				if (ChangeParentInternal_IsChild(myScope, scopeToCheck)) return true;
			}

			return false;
		}

		private void PropagateChangedParent(Scope newParent) {
			var newPath = new List<string>();
			mRoot = (newParent == null) ? null : ((newParent.Root == null) ? newParent : newParent.Root);
			if (newParent != null) newPath.AddRange(newParent.mPath);
			// For example, a parent path ["root","a"] with name "b" gives ["root","a","b"].
			// Children then extend this new array.
			newPath.Add(mName);

			string[] npA = newPath.ToArray();
			mPath = npA;

			foreach (Scope scope in mScopes) {
				scope.PropagateChangedParent(this);
			}
			foreach (Slot slot in mSlots) {
				slot.PropagateChangedParent(npA);
			}
		}

		private void OnNameChanged(ScopeNameChangedEventArgs e) {
			// The handler is copied first, so an unsubscribe between the check and the call cannot
			// cause a null call.
			var t = NameChanged;
			if (t != null) {
				t(this, e);
			}
		}

		/* SCOPECOLLECTION CLASS
		 * =================================================================================== */
		/// <summary>
		/// Collection class for <see cref="Scope"/>s, used by the <c>Scopes</c> property of a <see cref="Scope"/>.
		/// </summary>
		public class ScopeCollection : IList<Scope>, IEnumerable<Scope> {
			private Scope mParent;
			private List<Scope> mList = new List<Scope>();

			internal ScopeCollection(Scope parent) {
				mParent = parent;
			}

			/* GETTERS/SETTERS
			 * =================================================================================== */
			/// <summary>
			/// Returns the item that has a specified name. If nothing is found, this method returns null.
			/// </summary>
			/// <param name="name">The name of the item to find.</param>
			/// <returns>The scope item named <paramref name="name"/>.</returns>
			public Scope this[string name] {
				get {
					foreach (Scope scope in mList) {
						if (String.Compare(scope.Name, name, true, CultureInfo.InvariantCulture) == 0) return scope;
					}
					return null;
				}
			}

			/// <summary>
			/// Adds a new scope item with a specified name, and returns it.
			/// </summary>
			/// <param name="name">The name of the item to add.</param>
			/// <returns>The new scope.</returns>
			public Scope Add(string name) {
				var newScope = new Scope(mParent.Engine, name);
				Add(newScope);
				return newScope;
			}

			/* INTERFACE SUPPLYING
			 * =================================================================================== */
			/// <summary>
			/// Returns the index of a specific item in the collection.
			/// </summary>
			/// <param name="item">The item to find.</param>
			/// <returns>The index of <paramref name="item"/>.</returns>
			public int IndexOf(Scope item) {
				return mList.IndexOf(item);
			}

			/// <summary>
			/// Inserts an item at a specific index.
			/// </summary>
			/// <param name="index">The index to insert the item at.</param>
			/// <param name="item">The item to insert.</param>
			public void Insert(int index, Scope item) {
				var lastParent = item.Parent;
				// Parent checks and path updates run first. If they throw, neither list has been
				// modified.
				item.ChangeParentInternal(mParent);
				if (lastParent != null) {
					// The scope is taken out of the old parent's list directly. Calling Remove
					// there would reset its parent to null again.
					lastParent.Scopes.mList.Remove(item);
				}
				mList.Insert(index, item);
			}

			/// <summary>
			/// Removes an item at a specific index.
			/// </summary>
			/// <param name="index">The index of the item to remove.</param>
			public void RemoveAt(int index) {
				this.Remove(this[index]);
			}

			/// <summary>
			/// Returns or sets an item at a specific index.
			/// </summary>
			/// <param name="index">The index of the item to return or set.</param>
			/// <returns>The item at <paramref name="index"/>.</returns>
			public Scope this[int index] {
				get { return mList[index]; }
				set {
					Scope oldValue = mList[index];
					if (oldValue == value) return;

					// The new scope is attached before the replaced one is detached. If attaching
					// throws, the old scope keeps its parent and its place in the list.
					var lastParent = value.Parent;
					value.ChangeParentInternal(mParent);

					oldValue.ChangeParentInternal(null);
					if (lastParent != null && lastParent != mParent) {
						lastParent.Scopes.mList.Remove(value);
					}

					mList[index] = value;
				}
			}

			/// <summary>
			/// Adds an item to this list.
			/// </summary>
			/// <param name="item">The item to add.</param>
			public void Add(Scope item) {
				var lastParent = item.Parent;
				item.ChangeParentInternal(mParent);
				if (lastParent != null) {
					lastParent.Scopes.mList.Remove(item);
				}
				mList.Add(item);
			}

			/// <summary>
			/// Removes all items from this list.
			/// </summary>
			public void Clear() {
				// Items are removed from the end so that indexes still to be visited do not shift.
				for (int i = this.Count - 1; i >= 0; i--) {
					this.RemoveAt(i);
				}
			}

			/// <summary>
			/// Returns true if this list contains an item, or false if it does not.
			/// </summary>
			/// <param name="item">The item to find.</param>
			/// <returns>True if the item is in this list, or false if it isn't.</returns>
			public bool Contains(Scope item) {
				return mList.Contains(item);
			}

			/// <summary>
			/// Copies the contents of this <see cref="ScopeCollection"/> into a one dimensional array, starting at a given index in the array.
			/// </summary>
			/// <param name="array">The destination array.</param>
			/// <param name="arrayIndex">The index in the destination array to begin copying to.</param>
			public void CopyTo(Scope[] array, int arrayIndex) {
				mList.CopyTo(array, arrayIndex);
			}

			/// <summary>
			/// Returns the number of <see cref="Scope"/>s in this <see cref="ScopeCollection"/>.
			/// </summary>
			public int Count {
				get { return mList.Count; }
			}

			/// <summary>
			/// Returns a value indicating whether this <see cref="ScopeCollection"/> is read-only.
			/// </summary>
			/// <remarks>This property always returns <b>false</b> for this object.</remarks>
			public bool IsReadOnly {
				get { return false; }
			}

			/// <summary>
			/// Removes a specific instance of <see cref="Scope"/> from the collection.
			/// </summary>
			/// <param name="item">The value to remove from the list.</param>
			/// <returns>True if <paramref name="item"/> was found and successfully removed, or false otherwise.</returns>
			public bool Remove(Scope item) {
				// The parent is only cleared when the item was really in this list.
				if (mList.Remove(item)) {
					item.ChangeParentInternal(null);
					return true;
				}
				return false;
			}

			/// <summary>
			/// Returns an enumerator that iterates through this collection.
			/// </summary>
			/// <returns>An <see cref="IEnumerator{T}"/> object that can be used to iterate through this collection.</returns>
			public IEnumerator<Scope> GetEnumerator() {
				return mList.GetEnumerator();
			}

			IEnumerator IEnumerable.GetEnumerator() {
				return ((IEnumerable)mList).GetEnumerator();
			}
		} // ScopeCollection class
		   /* SLOTCOLLECTION CLASS
			* =================================================================================== */
		/// <summary>
		/// Collection class for <see cref="Slot"/>s, used by the <c>Slots</c> property of a <see cref="Scope"/>.
		/// </summary>
		public sealed class SlotCollection : IList<Slot>, IEnumerable<Slot> {
			private Scope mParent;
			private List<Slot> mList = new List<Slot>();

			internal SlotCollection(Scope parent) {
				mParent = parent;
			}

			/* GETTERS/SETTERS
			 * =================================================================================== */
			/// <summary>
			/// Returns the item that has a specified name. If nothing is found, this method returns null.
			/// </summary>
			/// <param name="name">The name of the item to find.</param>
			/// <returns>The scope item named <paramref name="name"/>.</returns>
			public Slot this[string name] {
				get {
					foreach (Slot slot in mList) {
						if (String.Compare(slot.Name, name, true, CultureInfo.InvariantCulture) == 0) return slot;
					}
					return null;
				}
			}

			/// <summary>
			/// Adds a new slot item with a specified name, and returns it.
			/// </summary>
			/// <param name="name">The name of the item to add.</param>
			/// <returns>The new slot.</returns>
			public Slot Add(string name) {
				var engine = mParent.Engine;
				var newSlot = new Slot(engine, name);
				Add(newSlot);
				return newSlot;
			}

			/* INTERFACE SUPPLYING
			 * =================================================================================== */
			/// <summary>
			/// Returns the index of a specific item in the collection.
			/// </summary>
			/// <param name="item">The item to find.</param>
			/// <returns>The index of <paramref name="item"/>.</returns>
			public int IndexOf(Slot item) {
				return mList.IndexOf(item);
			}

			/// <summary>
			/// Inserts an item at a specific index.
			/// </summary>
			/// <param name="index">The index to insert the item at.</param>
			/// <param name="item">The item to insert.</param>
			public void Insert(int index, Slot item) {
				item.ChangeParentInternal(mParent);
				mList.Insert(index, item);
				mParent.Engine.CheckUnresolvedSlots(false, true);
			}

			/// <summary>
			/// Removes an item at a specific index.
			/// </summary>
			/// <param name="index">The index of the item to remove.</param>
			public void RemoveAt(int index) {
				this.Remove(this[index]);
			}

			/// <summary>
			/// Returns or sets an item at a specific index.
			/// </summary>
			/// <param name="index">The index of the item to return or set.</param>
			/// <returns>The item at <paramref name="index"/>.</returns>
			public Slot this[int index] {
				get { return mList[index]; }
				set {
					Slot oldValue = mList[index];
					if (oldValue == value) return;

					oldValue.ChangeParentInternal(null);

					value.ChangeParentInternal(mParent);

					mList[index] = value;
					mParent.Engine.CheckUnresolvedSlots(false, true);
				}
			}

			/// <summary>
			/// Adds an item to this list.
			/// </summary>
			/// <param name="item">The item to add.</param>
			public void Add(Slot item) {
				if (item == null) throw new ArgumentNullException(Resources.ExArgumentNull);
				// Adding a slot to the parent it already has is refused, rather than listing it
				// twice.
				if (item.Parent == mParent) throw new ArgumentException(Resources.ExArgumentAlreadyAdded);
				item.ChangeParentInternal(mParent);
				mList.Add(item);
				// A slot put in the list may satisfy references that failed before, so pending
				// references are retried.
				mParent.Engine.CheckUnresolvedSlots(false, true);
			}

			/// <summary>
			/// Removes all items from this list.
			/// </summary>
			public void Clear() {
				for (int i = this.Count - 1; i >= 0; i--) {
					this.RemoveAt(i);
				}
			}

			/// <summary>
			/// Returns true if this list contains an item, or false if it does not.
			/// </summary>
			/// <param name="item">The item to find.</param>
			/// <returns>True if the item is in this list, or false if it isn't.</returns>
			public bool Contains(Slot item) {
				return mList.Contains(item);
			}

			/// <summary>
			/// Copies the contents of this <see cref="SlotCollection"/> into a one dimensional array, starting at a given index in the array.
			/// </summary>
			/// <param name="array">The destination array.</param>
			/// <param name="arrayIndex">The index in the destination array to begin copying to.</param>
			public void CopyTo(Slot[] array, int arrayIndex) {
				mList.CopyTo(array, arrayIndex);
			}

			/// <summary>
			/// Returns the number of <see cref="Slot"/>s in this <see cref="SlotCollection"/>.
			/// </summary>
			public int Count {
				get { return mList.Count; }
			}

			/// <summary>
			/// Returns a value indicating whether this <see cref="SlotCollection"/> is read-only.
			/// </summary>
			public bool IsReadOnly {
				get { return false; }
			}

			/// <summary>
			/// Removes a specific instance of <see cref="Slot"/> from the collection.
			/// </summary>
			/// <param name="item">The value to remove from the list.</param>
			/// <returns>True if <paramref name="item"/> was found and successfully removed, or false otherwise.</returns>
			public bool Remove(Slot item) {
				if (mList.Remove(item)) {
					item.ChangeParentInternal(null);
					return true;
				}
				return false;
			}

			/// <summary>
			/// Returns an enumerator that iterates through this collection.
			/// </summary>
			/// <returns>An <see cref="IEnumerator{T}"/> object that can be used to iterate through this collection.</returns>
			public IEnumerator<Slot> GetEnumerator() {
				return mList.GetEnumerator();
			}

			IEnumerator IEnumerable.GetEnumerator() {
				return ((IEnumerable)mList).GetEnumerator();
			}
		} // SlotCollection class
	} // class Scope

	/// <summary>
	/// <para>EventArgs class for <see cref="Scope.NameChanged"/>.</para>
	/// </summary>
	public class ScopeNameChangedEventArgs : EventArgs {
		/// <summary>
		/// Constructs a new <see cref="ScopeNameChangedEventArgs"/> with a specified source scope, old name, and new name.
		/// </summary>
		/// <param name="scope">The scope that was changed.</param>
		/// <param name="oldName">The scope's old name.</param>
		/// <param name="newName">The scope's new name.</param>
		public ScopeNameChangedEventArgs(Scope scope, string oldName, string newName) {
			SourceScope = scope;
			OldName = oldName;
			NewName = newName;
		}

		/// <summary>
		/// Returns the scope's old name.
		/// </summary>
		public string OldName { get; private set; }

		/// <summary>
		/// Returns the scope's new name.
		/// </summary>
		public string NewName { get; private set; }

		/// <summary>
		/// Returns the scope that was changed.
		/// </summary>
		public Scope SourceScope { get; private set; }
	} // class ScopeNameChangedEventArgs
} // namespace Titan.Rules.Execution
