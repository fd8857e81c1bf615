/*
 * Keeps a table of callable functions keyed by name and argument count, asks registered resolvers
 * when the table has no match, and hands out shared placeholders for names that cannot be found
 * yet. Adding functions or resolvers later binds those placeholders and invalidates the slots that
 * used them. It also batches recalculation: while SuppressUpdate has raised the level, Execute
 * queues the owning slot instead of running it, and the ResumeUpdate that returns the level to
 * zero re-checks unresolved slots, orders the queued slots through SlotDependentEvaluator and runs
 * them. Queued value-changed events are replayed on every ResumeUpdate.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Reflection;
using System.Text;
using System.ComponentModel;

namespace Titan.Rules.Execution
{
	public class ExecutionEngine
	{
		const int DEPENDENCY_EVAL_DEFAULT_CAPACITY = 64;

		/// <summary>
		/// Keys are the name, a colon and the fixed argument count, or the name plus ":*" for a
		/// function with a params array, compared case-insensitively; a method Sum(double, double)
		/// is stored as "Sum:2".
		/// </summary>
		private Dictionary<string, IFunction> mFunctions = new Dictionary<string,IFunction>(StringComparer.OrdinalIgnoreCase);
		/// <summary>
		/// Resolvers are tried in the order they were added, and only after both table lookups
		/// miss.
		/// </summary>
		private List<IFunctionResolver> mResolvers = new List<IFunctionResolver>();

		/// <summary>
		/// Slots whose references could not be bound yet; CheckUnresolvedSlots retries them.
		/// </summary>
		private List<Slot> mSlotsWithUnresolvedReferences = new List<Slot>();
		/// <summary>
		/// Placeholders grouped by bare function name, with at most one per argument count because
		/// ResolveFunction reuses a matching entry; bound entries leave the list but the name key
		/// remains.
		/// </summary>
		private Dictionary<string, List<DeferredFunction >> mDeferredFunctions = new Dictionary<string,List<DeferredFunction>>(StringComparer.OrdinalIgnoreCase);

		public EventHandler CultureChanged;

		public ExecutionEngine()
			: this(null)
		{
			// empty
		}

		/// <summary>
		/// A null culture falls back to CurrentUICulture.
		/// </summary>
		public ExecutionEngine(CultureInfo ci)
		{
			if (ci == null) {
				ci = CultureInfo.CurrentUICulture;
			}
			mCulture = ci;
		}

		public CultureInfo Culture {
			get { return mCulture; }
			// ChangeCulture runs while mCulture still holds the old culture, and it receives the
			// new one as its argument.
			set {
				ChangeCulture(value);
				mCulture = value;
			}
		}

		/// <summary>
		/// Created on first access and reused afterwards; GetSlotFullName compares against this
		/// instance to know where to stop.
		/// </summary>
		public Scope GlobalScope {
			get {
				if (mGlobal == null) {
					mGlobal = new Scope(this, "Global");
				}
				return mGlobal;
			}
		}

		private CultureInfo mCulture;
		private Scope mGlobal;
		/// <summary>
		/// Both counters start at long.MinValue, so the whole range of long is available before the
		/// checked increments overflow.
		/// </summary>
		private long mVersion = long.MinValue;
		private long mNextSlotNumber = long.MinValue;

		private void ChangeCulture(CultureInfo newCulture)
		{
			// empty
		}

		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public virtual void AddFunctionResolver(IFunctionResolver resolver)
		{
			if (resolver == null) {
				throw new ArgumentNullException("resolver");
			}
			mResolvers.Add(resolver);

			// See if any deferred functions can now be resolved by the new resolver.
			foreach (var deferredList in mDeferredFunctions.Values) {
				for (int i = deferredList.Count - 1; i >= 0; i--) {
					DeferredFunction deferred = deferredList[i];
					IFunction impl = resolver.TryResolveFunction(deferred.Name, deferred.ArgumentCount);
					if (impl != null) {
						deferred.UpdateTarget(impl);
						// Remove from the deferred function list, since it is now resolved.
						deferredList.RemoveAt(i);
					}
				}
			}
		}

		public virtual void AddFunctions(object obj)
		{
			AddFunctions(obj, obj.GetType());
		}

		public virtual void AddFunctions<T>()
		{
			AddFunctions(null, typeof(T));
		}

		public virtual void AddFunctions(Type t)
		{
			AddFunctions(null, t);
		}

		/// <summary>
		/// Public static methods are always registered; instance methods only when an instance is
		/// given, leaving out those declared on object such as ToString and GetHashCode. A
		/// signature MethodInfoFunction cannot map, or a name and count already in the table,
		/// throws partway through, leaving earlier methods registered.
		/// </summary>
		private void AddFunctions(object obj, Type t)
		{
			MethodInfo[] methods;

			// This bit adds all the public static functions.
			methods = t.GetMethods(System.Reflection.BindingFlags.Static | BindingFlags.Public | System.Reflection.BindingFlags.IgnoreCase);
			foreach (MethodInfo mInfo in methods) {
				AddFunction(null, mInfo);
			}

			if (obj != null) {
				methods = t.GetMethods(BindingFlags.Instance | BindingFlags.Public | BindingFlags.IgnoreCase);

				foreach (MethodInfo mInfo in methods) {
					// don't add inherited members of the base object
					if (mInfo.DeclaringType != typeof(object)) { 
						AddFunction(obj, mInfo);
					}
				}
			}
		}

		public virtual void AddFunction(object obj, MethodInfo mi)
		{
			AddFunction(mi.Name, new MethodInfoFunction(obj, mi));
		}

		/// <summary>
		/// Dictionary.Add throws when the key is already present. A placeholder binds on an equal
		/// argument count, or to a params function whose reported count is lower;
		/// MethodInfoFunction reports -1 for params, so a deferred "Max" with 3 arguments binds
		/// since 3 &gt; -1.
		/// </summary>
		public virtual void AddFunction(string name, IFunction function)
		{
			// It is safe to just add it. We'll do the resolution manually.
			if (function.HasParameterArray) {
				mFunctions.Add(name + ":*", function);
			} else {
				mFunctions.Add(name + ":" + function.ArgumentCount.ToString(), function);
			}

			// See if we can resolve any functions here.
			List<DeferredFunction> list;
			// Deferred lists are keyed by the bare name, not by the "name:count" key used in the
			// table.
			if (mDeferredFunctions.TryGetValue(name, out list)) {
				for (int i = list.Count - 1; i >= 0; i--) {
					DeferredFunction deferred = list[i];
					if (deferred.ArgumentCount == function.ArgumentCount) {
						// Exact resolution succeeded.
						deferred.UpdateTarget(function);
						list.RemoveAt(i);
					} else if ((deferred.ArgumentCount > function.ArgumentCount) && function.HasParameterArray) {
						// Resolved via params array.
						deferred.UpdateTarget(function);
						list.RemoveAt(i);
					}
				}
			}
		}

		// for updates
		private HashSet<long> mPendingUpdateIds = new HashSet<long>();
		private List<Slot> mPendingUpdates = new List<Slot>();
		private List<Action> mSuppressedEvents = new List<Action>();
		private int mSuppressionLevel;

		internal void QueuePendingUpdate(Slot slot)
		{
			// The identity set keeps each slot queued once per suppression period, while the list
			// keeps first-queued order.
			if (mPendingUpdateIds.Add(slot.Identity)) {
				mPendingUpdates.Add(slot);
			}
			
		}

		/// <summary>
		/// With allowSuspend false the instructions run even under suppression; ResumeUpdate relies
		/// on this to flush queued work.
		/// </summary>
		internal void Execute(InstructionList il, bool allowSuspend )
		{
			if (mSuppressionLevel == 0 || !allowSuspend) {
				il.Execute();
			} else {
				QueuePendingUpdate(il.Owner);
			}
		}

		internal void IncrementCalculationVersion()
		{
			mVersion = checked(mVersion + 1);
		}

		internal long CalculationVersion {
			get {
				return mVersion;
			}
		}

		/// <summary>
		/// Calls nest, and only the ResumeUpdate that brings the level back to zero runs the
		/// pending updates.
		/// </summary>
		public int SuppressUpdate()
		{
			return ++mSuppressionLevel;
		}

		/// <summary>
		/// At level zero this returns 0 and does nothing. Starting from level 2, the first call
		/// returns 1 and replays queued events but runs no updates; the second returns 0 after
		/// running them.
		/// </summary>
		public int ResumeUpdate()
		{
			if (mSuppressionLevel == 0) {
				return 0;
			}
			int nextLevel = mSuppressionLevel - 1;
			if (nextLevel == 0) {
				// The level is still 1 here, so ignoreSuppression must be true for the check to
				// run.
				CheckUnresolvedSlots(true, false);
				InstructionList[] results = EvaluateAll(mPendingUpdates);
				// The ordered results already hold the work, so the queue can be reset before
				// running it.
				mPendingUpdateIds.Clear();
				mPendingUpdates.Clear();
				// Lowered before the pending updates run, so any updates started during that
				// run are executed rather than queued.
				mSuppressionLevel = nextLevel;
				foreach (InstructionList il in results) {
					Execute(il, false);
				}
			}
			mSuppressionLevel = nextLevel;

			// Raise events one last time
			foreach (Action act in mSuppressedEvents) {
				act();
			}
			mSuppressedEvents.Clear();

			return nextLevel;
		}

		public int SuppressionLevel {
			get {
				return mSuppressionLevel;
			}
		}

		internal void QueueValueChangedEvent(Action eventInvoker)
		{
			mSuppressedEvents.Add(eventInvoker);
		}

		#region Functions

		/// <summary>
		/// Never returns null: a miss yields a DeferredFunction shared by every slot that asks for
		/// the same name and count, and the asking slot is recorded so it is invalidated once a
		/// target is bound.
		/// </summary>
		protected internal virtual IFunction ResolveFunction(Slot forSlot, string name, int argumentCount)
		{
			IFunction rc = ResolveFunctionCore(name, argumentCount);
			if (rc != null) {
				return rc;
			}

			// could not resolve function, create a deferred placeholder
			List<DeferredFunction> deferredList;
			if (mDeferredFunctions.TryGetValue(name, out deferredList)) {
				foreach (DeferredFunction df in deferredList) {
					if (df.ArgumentCount == argumentCount) {
						df.AddTarget(forSlot);
						return df;
					}
				}
			} else {
				deferredList = new List<DeferredFunction>();
				mDeferredFunctions.Add(name, deferredList);
			}
			DeferredFunction ndf = new DeferredFunction(name, argumentCount);
			ndf.AddTarget(forSlot);
			deferredList.Add(ndf);
			return ndf;
		}

		/// <summary>
		/// An exact count wins over a params function, and a params function is accepted only when
		/// argumentCount is at least its reported ArgumentCount.
		/// </summary>
		private IFunction ResolveFunctionCore(string name, int argumentCount)
		{
			// look up it in the table
			IFunction result;
			if (mFunctions.TryGetValue(name + ":" + argumentCount.ToString(), out result)) {
				return result;
			}

			// look up it in the table to see if we have a param array that satisfies this
			if (mFunctions.TryGetValue(name + ":*", out result)) {
				if (argumentCount >= result.ArgumentCount) {
					return result;
				}
			}

			// go through each resolver
			foreach (IFunctionResolver resolver in mResolvers) {
				result = resolver.TryResolveFunction(name, argumentCount);
				if (result != null) {
					return result;
				}
			}

			// fail
			return null;
		}
		#endregion

		internal Reference ResolveReference(Slot owner, Scope parentScope, params string[] path)
		{
			return new Reference(owner, parentScope, path);
		}

		internal void AddUnresolvedSlot(Slot withUnresolved)
		{
			// Keeps the list free of duplicates; Contains is a linear scan.
			if (!(mSlotsWithUnresolvedReferences.Contains(withUnresolved))) {
				mSlotsWithUnresolvedReferences.Add(withUnresolved);
			}
		}

		internal void RemoveUnresolvedSlot(Slot slot)
		{
			mSlotsWithUnresolvedReferences.Remove(slot);
		}

		/// <summary>
		/// Walks backwards so RemoveAt is safe, dropping slots whose CheckUnresolved returns true,
		/// and bumps the calculation version only if at least one slot was dropped.
		/// </summary>
		internal void CheckUnresolvedSlots(bool ignoreSuppression, bool calculateOnFullResolve)
		{
			if (ignoreSuppression || mSuppressionLevel == 0) {
				int count = mSlotsWithUnresolvedReferences.Count;
				for (int i = count - 1; i >= 0; i--) {
					Slot withUnresolved = mSlotsWithUnresolvedReferences[i];

					if (withUnresolved.CheckUnresolved(calculateOnFullResolve)) {
						mSlotsWithUnresolvedReferences.RemoveAt(i);
					}
				}
				if (count != mSlotsWithUnresolvedReferences.Count) {
					IncrementCalculationVersion();
				}
			}
		}

		internal long GetNextSlotIdentity()
		{
			// Post-increment, so the first identity handed out is long.MinValue.
			return checked(mNextSlotNumber++);
		}

		protected virtual void OnCultureChanged(EventArgs e)
		{
			EventHandler evt = CultureChanged;
			if (evt != null) {
				evt(this, e);
			}
		}

		/// <summary>
		/// Performs a dependent evaluation on all slots that depend on the initial set.
		/// </summary>
		/// <returns>An array of instruction lists in the order in which they must be safely evaluated.</returns>
		internal InstructionList[] EvaluateChildren(Slot initial)
		{
			// Gathers the owner slot of each dependent reference; an owner holding two references
			// to this slot appears twice.
			IList<Reference> children = initial.Dependents;
			Slot[] temp = new Slot[children.Count];
			for (int i = 0; i < temp.Length; i++) {
				temp[i] = children[i].Owner;
			}
			return EvaluateAll(temp);
		}

		internal InstructionList[] EvaluateAll(params Slot[] initial)
		{
			return EvaluateAll((IList<Slot>)initial);
		}

		internal InstructionList[] EvaluateAll(IList<Slot> initial)
		{
			return SlotDependentEvaluator.Instance.Evaluate(initial);
		}

		/// <summary>
		/// Creates an in-order list of all the dependency relationships. For debug only.
		/// </summary>
		public IList<KeyValuePair<string, IList<string>>> DumpDependencies()
		{
			List<KeyValuePair<string, IList<string>>> entries = new List<KeyValuePair<string, IList<string>>>();

			Stack<Scope> scopes = new Stack<Scope>();
			Scope gs = this.GlobalScope;
			while (true) {
				foreach (Scope s in gs.Scopes) {
					scopes.Push(s);
				}
				foreach (Slot s in gs.Slots) {
					KeyValuePair<string, IList<string>> newEntry = 
						new KeyValuePair<string,IList<string>>(GetSlotFullName(s), new List<String>());

					foreach (Reference r in s.Dependents) {
						newEntry.Value.Add(GetSlotFullName(r.Owner));
					}

					entries.Add(newEntry);
				}
				if (scopes.Count > 0) {
					gs = scopes.Pop();
				} else {
					break;
				}
			}
			return entries;
		}

		/// <summary>
		/// One line per slot, such as "Orders!Total: Report!Sum" or "Orders!Total: &lt;None&gt;".
		/// </summary>
		public string DumpDependenciesToString()
		{
			StringBuilder sb = new StringBuilder();
			IList<KeyValuePair<string, IList<string>>> deps = DumpDependencies();
			foreach (var dep in deps) {
				IList<string> dependents = dep.Value;
				sb.Append(dep.Key);
				sb.Append(": ");
				if (dependents.Count == 0) {
					sb.Append("<None>");
				} else {
					sb.Append(dependents[0]);
					for (int i = 1; i < dependents.Count; i++) {
						sb.Append(", ");
						sb.Append(dependents[i]);
					}
				}
				sb.AppendLine();
			}
			return sb.ToString();
		}

		/// <summary>
		/// Pushes names from the slot upward until the global scope or a null parent, then pops
		/// them so the outermost comes first; slot Total in scope Orders under Global gives
		/// "Orders!Total".
		/// </summary>
		static string GetSlotFullName(Slot slot)
		{
			Stack<string> names = new Stack<string>();
			Scope current = slot.Parent;
			names.Push(slot.Name);
			while (current != null && (current != slot.Engine.GlobalScope)) {
				names.Push(current.Name);
				current = current.Parent;
			}
			string cur = string.Empty;
			while (names.Count > 0) {
				// Names are joined with '!', as in a rule.
				cur += (cur.Length == 0 ? string.Empty : "!") + names.Pop();
			}
			return cur;
		}

		/// <summary>
		/// Placeholder that reports the requested argument count and no params array. Invoke
		/// retries the full lookup if nothing is bound and yields UnrecognizedFunction if that
		/// still fails. Each target change invalidates every recorded slot so they recompute
		/// against the new function.
		/// </summary>
		private class DeferredFunction : IFunction
		{
			internal DeferredFunction(string name, int argumentCount)
			{
				mName = name;
				mArgumentCount = argumentCount;
			}

			private IFunction mActualFunction;
			private string mName;
			private int mArgumentCount;
			private List<Slot> mDependentSlots = new List<Slot>();

			public int ArgumentCount {
				get { return mArgumentCount; }
			}

			public bool HasParameterArray {
				get { return false; }
			}

			public void Invoke(ExecutionEngine engine, Value[] args, Value result)
			{
				if (mActualFunction == null) {
					// A successful lookup here also invalidates the dependent slots through
					// UpdateTarget.
					UpdateTarget(engine, args);
					if (mActualFunction == null) {
						result.Assign(ErrorType.UnrecognizedFunction);
						return;
					}
				}

				mActualFunction.Invoke(engine, args, result);
			}

			internal string Name {
				get { return mName; }
			}

			internal void UpdateTarget(IFunction target)
			{
				// target is the actual function after resolution
				if (target == mActualFunction) {
					return;
				}
				mActualFunction = target;
				foreach (Slot slot in mDependentSlots) {
					slot.Invalidate();
				}
			}

			internal void AddTarget(Slot slot)
			{
				mDependentSlots.Add(slot);
			}

			private void UpdateTarget(ExecutionEngine engine, Value[] args)
			{
				UpdateTarget(engine.ResolveFunctionCore(mName, mArgumentCount));
			}

		}
	}
}
