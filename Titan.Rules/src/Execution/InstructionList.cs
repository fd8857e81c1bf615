/*
 * Compiles a rule expression tree into a flat list of stack-machine instructions and then
 * interprets that list to produce a slot's value. FromExpression walks the tree recursively and
 * appends opcodes to one growing instruction list. Literals, resolved references and resolved
 * function calls go into side tables that opcodes address by index. Branches are emitted as
 * placeholders and patched with relative offsets once their targets are known. Execute runs the
 * opcodes over a private value stack, turns error values into either a caught result or the slot's
 * final value, and hands the value left by Return to the owning slot.
 */
namespace Titan.Rules.Execution {
	using System;
	using System.Collections.Generic;
	using System.Linq;
	using Titan.Rules.ObjectModel;

	#region InstructionList

	/// <summary>
	/// Represents a set of instructions for a virtual stack machine.
	/// </summary>
	internal sealed class InstructionList {

		#region Fields

		/// <summary>
		/// Collection of concrete, compiled virtual machine instructions.
		/// </summary>
		private Instruction[]			mInstructions;

		/// <summary>
		/// Collection of static evaluation data.
		/// </summary>
		private Value[]					mData;

		/// <summary>
		/// Collection of dynamic references.
		/// </summary>
		private Reference[]				mReferences;

		/// <summary>
		/// Collection of function references.
		/// </summary>
		private FunctionDesc[]			mFunctions;

		/// <summary>
		/// The execution engine to use.
		/// </summary>
		private ExecutionEngine			mEngine;

		/// <summary>
		/// The slot that owns this instruction list.
		/// </summary>
		private Slot					mOwner;

		#endregion Fields

		#region Constructors

		/// <summary>
		/// Initializes a new instance of the <see cref="InstructionList"/> class.
		/// </summary>
		/// <param name="slot">The slot that owns this instruction list.</param>
		/// <param name="instructions">The instructions.</param>
		/// <param name="data">The data.</param>
		/// <param name="references">The references.</param>
		/// <param name="functions">The functions.</param>
		private InstructionList ( Slot slot , Instruction [ ] instructions , Value [ ] data , Reference [ ] references , FunctionDesc [ ] functions ) {

			// Store off references.
			this.mOwner = slot;
			// The arrays are kept as given; instruction operands are indexes into data, references
			// and functions, so the three tables must stay in the order the compiler appended to
			// them.
			this.mInstructions = instructions;
			this.mData = data;
			this.mReferences = references;
			this.mFunctions = functions;

			// Store off the engine.
			this.mEngine = this.mOwner.Parent.Engine;
		}

		#endregion Constructors

		#region Methods

		/// <summary>
		/// Creates an instruction list from an expression tree.
		/// </summary>
		/// <param name="expression">The expression.</param>
		/// <param name="owner">The slot that owns the instruction list.</param>
		/// <returns>An InstructionList.</returns>
		public static InstructionList FromExpression ( ExpressionTree expression , Slot owner ) {

			// Create the lists.
			var instructions = new List<Instruction>();
			// Each literal, reference and call gets its own new entry even when the same one
			// appears twice in the expression; no lookup for an earlier equal entry is done.
			var data = new List<Value>();
			var references = new List<Reference>();
			var functions = new List<FunctionDesc>();

			// If there is an error, don't bother compiling the expression.
			if ( expression.Errors.Length != 0 ) {
				// A tree that carries any parse error yields no instruction list at all, so
				// callers must handle null.
				return null;
			}

			// Convert the expression tree to instructions.
			FromExpression( owner , instructions , data , references , functions , expression.Root , false );

			// Add return instruction.
			instructions.Add( new Instruction( InstructionCode.Return ) );

			// Create new list.
			return new InstructionList( owner , instructions.ToArray() , data.ToArray() , references.ToArray() , functions.ToArray() );
		}

		/// <summary>
		/// Gets the slot representing the owner of this instruction list.
		/// </summary>
		public Slot Owner {
			get { return this.mOwner; }
		}

		/// <summary>
		/// Gets all references referred to by this instruction list.
		/// </summary>
		public Reference [ ] References {
			// Array.Clone makes a shallow copy, so callers can read the Reference objects but
			// cannot replace entries in the internal table that Fetch operands index.
			get { return this.mReferences.Clone() as Reference []; }
		}

		/// <summary>
		/// Converts a NodeBase expression to a collection of instructions.
		/// </summary>
		/// <param name="owner">The slot that owns the instruction list.</param>
		/// <param name="instructions">The collection of instructions.</param>
		/// <param name="data">The data associated with the instructions.</param>
		/// <param name="references">All references compiled.</param>
		/// <param name="functions">All calls to functions compiled.</param>
		/// <param name="expressionNode">The expression to compile.</param>
		/// <param name="isConditionalBranch">Value indicating whether the compiled code is on a conditional path.</param>
		private static StackValueType FromExpression ( Slot owner , List<Instruction> instructions , List<Value> data , List<Reference> references , List<FunctionDesc> functions
			, NodeBase expressionNode , bool isConditionalBranch ) {

			// A null node (for example a missing operand in a malformed tree) is rejected before
			// any type test is made.
			if ( expressionNode == null ) {
				throw new InvalidRuleException();
			}

			// Binary numeric operations.
			if ( expressionNode is ExponentiateOperation ) {
				// Both operands are forced to numbers before the operator runs, so the arithmetic
				// opcodes in Execute can read GetNumber without checking types; the method reports
				// Number so enclosing nodes can skip further conversion.
				InstructionList.ProcessAndConvert( owner , instructions , data , references , functions , expressionNode as BinaryOperationBase , InstructionCode.ConvToNumber , isConditionalBranch );
				instructions.Add( new Instruction( InstructionCode.Exponentiate ) );
				return StackValueType.Number;

			} else if ( expressionNode is MultiplyOperation ) {
				InstructionList.ProcessAndConvert( owner , instructions , data , references , functions , expressionNode as BinaryOperationBase , InstructionCode.ConvToNumber , isConditionalBranch );
				instructions.Add( new Instruction( InstructionCode.Multiply ) );
				return StackValueType.Number;

			} else if ( expressionNode is DivideOperation ) {
				InstructionList.ProcessAndConvert( owner , instructions , data , references , functions , expressionNode as BinaryOperationBase , InstructionCode.ConvToNumber , isConditionalBranch );
				instructions.Add( new Instruction( InstructionCode.Divide ) );
				return StackValueType.Number;

			} else if ( expressionNode is AddOperation ) {
				// Addition and subtraction are handled separately because they also cover
				// date/time arithmetic and choose static or dynamic opcodes from the operand types
				// reported at compile time.
				return InstructionList.ProcessAddOrSubtract( owner , instructions , data , references , functions , expressionNode as BinaryOperationBase , isConditionalBranch , true );

			} else if ( expressionNode is SubtractOperation ) {
				return InstructionList.ProcessAddOrSubtract( owner , instructions , data , references , functions , expressionNode as BinaryOperationBase , isConditionalBranch , false );

			// String operations.
			} else if ( expressionNode is ConcatenateOperation ) {
				// Concatenation converts each operand to a string right after that operand's code,
				// so the result is always a string regardless of the operand types.
				InstructionList.ProcessAndConvert( owner , instructions , data , references , functions , expressionNode as BinaryOperationBase , InstructionCode.ConvToString , isConditionalBranch );
				instructions.Add( new Instruction( InstructionCode.Concatenate ) );
				return StackValueType.String;


			// Unary numeric operations
			} else if ( expressionNode is NegateOperation ) {
				// A unary operation has a single inner expression, so the unary overload of
				// ProcessAndConvert emits the operand and one conversion before Negate.
				InstructionList.ProcessAndConvert( owner , instructions , data , references , functions , expressionNode as UnaryOperationBase , InstructionCode.ConvToNumber , isConditionalBranch );
				instructions.Add( new Instruction( InstructionCode.Negate ) );
				return StackValueType.Number;

			// Binary comparison operations.
			} else if ( expressionNode is IsEqualComparison ) {
				// Comparisons emit no conversions at compile time; both operands stay as they are
				// and Execute coerces them at run time through TryCoerce, which is why the six
				// comparison cases differ only in the final opcode.
				var node = expressionNode as IsEqualComparison;
				InstructionList.FromExpression( owner , instructions , data , references , functions , node.LeftHandSide , isConditionalBranch );
				InstructionList.FromExpression( owner , instructions , data , references , functions , node.RightHandSide , isConditionalBranch );
				instructions.Add( new Instruction( InstructionCode.IsEqual ) );
				return StackValueType.Bool;

			} else if ( expressionNode is IsGreaterComparison ) {
				var node = expressionNode as IsGreaterComparison;
				InstructionList.FromExpression( owner , instructions , data , references , functions , node.LeftHandSide , isConditionalBranch );
				InstructionList.FromExpression( owner , instructions , data , references , functions , node.RightHandSide , isConditionalBranch );
				instructions.Add( new Instruction( InstructionCode.IsGreater ) );
				return StackValueType.Bool;

			} else if ( expressionNode is IsGreaterOrEqualComparison ) {
				var node = expressionNode as IsGreaterOrEqualComparison;
				InstructionList.FromExpression( owner , instructions , data , references , functions , node.LeftHandSide , isConditionalBranch );
				InstructionList.FromExpression( owner , instructions , data , references , functions , node.RightHandSide , isConditionalBranch );
				instructions.Add( new Instruction( InstructionCode.IsGreaterOrEqual ) );
				return StackValueType.Bool;

			} else if ( expressionNode is IsLesserComparison ) {
				var node = expressionNode as IsLesserComparison;
				InstructionList.FromExpression( owner , instructions , data , references , functions , node.LeftHandSide , isConditionalBranch );
				InstructionList.FromExpression( owner , instructions , data , references , functions , node.RightHandSide , isConditionalBranch );
				instructions.Add( new Instruction( InstructionCode.IsLesser ) );
				return StackValueType.Bool;

			} else if ( expressionNode is IsLesserOrEqualComparison ) {
				var node = expressionNode as IsLesserOrEqualComparison;
				InstructionList.FromExpression( owner , instructions , data , references , functions , node.LeftHandSide , isConditionalBranch );
				InstructionList.FromExpression( owner , instructions , data , references , functions , node.RightHandSide , isConditionalBranch );
				instructions.Add( new Instruction( InstructionCode.IsLesserOrEqual ) );
				return StackValueType.Bool;

			} else if ( expressionNode is IsNotEqualComparison ) {
				var node = expressionNode as IsNotEqualComparison;
				InstructionList.FromExpression( owner , instructions , data , references , functions , node.LeftHandSide , isConditionalBranch );
				InstructionList.FromExpression( owner , instructions , data , references , functions , node.RightHandSide , isConditionalBranch );
				instructions.Add( new Instruction( InstructionCode.IsNotEqual ) );
				return StackValueType.Bool;

			// Literals
			} else if ( expressionNode is EmptyArgument ) {
				// An empty argument pushes a default Value and reports Any, since its type is not
				// known until TryCoerce or a conversion gives it one.
				int index = data.Count;
				data.Add( new Value() );
				instructions.Add( new Instruction( InstructionCode.Push , index ) );
				return StackValueType.Any;

			} else if ( expressionNode is LiteralString ) {
				int index = data.Count;
				// The literal is stored in the data table at the next free index, and Push carries
				// that index, so data and instruction order must stay aligned.
				data.Add( new Value( ( expressionNode as LiteralString ).Value ) );
				instructions.Add( new Instruction( InstructionCode.Push , index ) );
				return StackValueType.String;

			} else if ( expressionNode is LiteralNumber ) {
				int index = data.Count;
				data.Add( new Value( ( expressionNode as LiteralNumber ).Value ) );
				instructions.Add( new Instruction( InstructionCode.Push , index ) );
				return StackValueType.Number;

			} else if ( expressionNode is LiteralBoolean ) {
				int index = data.Count;
				data.Add( new Value( ( expressionNode as LiteralBoolean ).Value ) );
				instructions.Add( new Instruction( InstructionCode.Push , index ) );
				return StackValueType.Bool;

			// References
			} else if ( expressionNode is ObjectModel.Reference ) {
				// The engine resolves the path once at compile time; Execute only calls GetValue
				// on the resolved object through its table index.
				var node = expressionNode as ObjectModel.Reference;
				// Global references resolve from the root (the owner's parent when that is the root);
				// others resolve from the owner's parent.
				var actual = owner.Parent.Engine.ResolveReference( owner , node.IsGlobal ? ( owner.Parent.Root ?? owner.Parent ) : owner.Parent , node.Path );
				// A reference reached only inside an If branch or the second operand of
				// AndAlso/OrElse is marked conditional, because those paths are compiled with the
				// flag set to true.
				actual.SetConditional( isConditionalBranch );
				// Fetch addresses the reference by its position in the references table, so each
				// occurrence gets a new slot.
				int index = references.Count;
				references.Add( actual );
				instructions.Add( new Instruction( InstructionCode.Fetch , index ) );
				return StackValueType.Any;

			} else if ( expressionNode is IfOperation ) {
				/*
				 *   <code: eval condition>
				 *   branch_false @label_1  (branch if condition is false)
				 *   <code: eval ValueIfTrue>
				 *   branch @label_2
				 * @label_1:
				 *   <code: eval ValueIfFalse>
				 * @label_2:
				 */
				var node = expressionNode as IfOperation;

				// Prepare the branch instruction.
				Instruction jump1 = new Instruction( InstructionCode.Branch_False );
				int jump1Index;

				// Prepare second branch
				Instruction jump2 = new Instruction( InstructionCode.Branch );

				// Emit condition bytecode.
				InstructionList.FromExpression( owner , instructions , data , references , functions , node.Condition , isConditionalBranch );
				// Branch_False reads GetBoolean directly, so the condition is converted first; a
				// failed conversion becomes an error value that the error handling in Execute
				// picks up.
				instructions.Add( new Instruction( InstructionCode.ConvToBoolean ) );

				// An empty placeholder reserves the jump's position; its offset can only be
				// computed after the true branch has been emitted.
				jump1Index = instructions.Count;
				instructions.Add( Instruction.Empty );

				// Emit ValueIfTrue bytecode.
				int jump2Index;
				// An omitted branch compiles as the number 0, so If(cond, x) yields 0 when the
				// condition is false rather than an empty value.
				NodeBase valueIfTrue = node.ValueIfTrue is EmptyArgument ? new LiteralNumber { Value = 0 } : node.ValueIfTrue;
				// Both branch bodies are compiled as conditional, which marks any references
				// inside them through SetConditional.
				InstructionList.FromExpression( owner , instructions , data , references , functions , valueIfTrue , true );

				// This second placeholder becomes the unconditional jump that takes the true
				// branch over the false branch's code.
				jump2Index = instructions.Count;
				instructions.Add( Instruction.Empty );

				// Update the jump instruction.
				jump1.Data = instructions.Count - jump1Index - 1;
				// The offset is relative: Execute adds Data to pc and the loop then adds one.
				// Example: placeholder at 5 and 10 instructions so far gives Data 4, so pc goes 5
				// → 9 → 10, the first false-branch instruction.
				instructions[ jump1Index ] = jump1;

				// The empty-argument substitution mirrors the true branch, so both arms always
				// push exactly one value.
				NodeBase valueIfFalse = node.ValueIfFalse is EmptyArgument ? new LiteralNumber { Value = 0 } : node.ValueIfFalse;
				InstructionList.FromExpression( owner , instructions , data , references , functions , valueIfFalse , true );

				// Same relative arithmetic as above, landing just past the false branch; because
				// offsets are relative, later inserts made by ProcessAddOrSubtract elsewhere do
				// not invalidate them.
				jump2.Data = instructions.Count - jump2Index - 1;
				instructions[ jump2Index ] = jump2;
				// The two branches may produce different types, so the If result is reported as
				// Any and any enclosing add or subtract compiles its dynamic form.
				return StackValueType.Any;

			} else if ( expressionNode is AndAlsoOperation ) {
				/*
				 *   <code: eval Expression1>
				 *   branch_false_peek @label_1
				 *   <code: eval Expression2>
				 *   <code: convert: boolean>
				 * @label_1:
				 */
				AndAlsoOperation node = expressionNode as AndAlsoOperation;
				// The peek variant leaves a false first operand on the stack as the result and
				// jumps past the second operand; a true one is popped so the second operand's
				// value replaces it.
				Instruction jumpCode = new Instruction( InstructionCode.Branch_False_Peek );
				int jumpIndex;
				// Only the first operand keeps the enclosing conditional flag; the second is
				// always compiled as conditional because it may be skipped.
				InstructionList.FromExpression( owner , instructions , data , references , functions , node.Condition1 , isConditionalBranch );
				instructions.Add( new Instruction( InstructionCode.ConvToBoolean ) );
				// The jump target is unknown until the second operand has been emitted, so the
				// slot is reserved here and patched below.
				jumpIndex = instructions.Count;
				instructions.Add( Instruction.Empty );

				// The second operand is converted to boolean as well, so both exits of the
				// construct leave a boolean on the stack.
				InstructionList.FromExpression( owner , instructions , data , references , functions , node.Condition2 , true );
				instructions.Add( new Instruction( InstructionCode.ConvToBoolean ) );

				// The offset again points just past the last emitted instruction; for example, a
				// placeholder at 3 with 7 instructions emitted gives Data 3, and execution resumes
				// at index 7.
				jumpCode.Data = instructions.Count - jumpIndex - 1;
				instructions[ jumpIndex ] = jumpCode;
				return StackValueType.Bool;

			} else if ( expressionNode is OrElseOperation ) {
				/*
				 *   <code: eval Expression1>
				 *   branch_true_peek @label_1
				 *   <code: eval Expression2>
				 *   <code: convert: boolean>
				 * @label_1:
				 */
				OrElseOperation node = expressionNode as OrElseOperation;
				// Mirror image of AndAlso: a true first operand stays on the stack and
				// short-circuits; a false one is popped and the second operand decides the result.
				Instruction jumpCode = new Instruction( InstructionCode.Branch_True_Peek );
				int jumpIndex;
				// Only the first operand keeps the enclosing flag; the second operand below is
				// compiled as conditional because it may never run.
				InstructionList.FromExpression( owner , instructions , data , references , functions , node.Condition1 , isConditionalBranch );
				instructions.Add( new Instruction( InstructionCode.ConvToBoolean ) );
				jumpIndex = instructions.Count;
				instructions.Add( Instruction.Empty );

				InstructionList.FromExpression( owner , instructions , data , references , functions , node.Condition2 , true );
				instructions.Add( new Instruction( InstructionCode.ConvToBoolean ) );

				// The patched offset makes the jump skip the second operand's code and its
				// conversion.
				jumpCode.Data = instructions.Count - jumpIndex - 1;
				instructions[ jumpIndex ] = jumpCode;
				return StackValueType.Bool;

			} else if ( expressionNode is ObjectModel.ConvertStringOperation ) {
				// This prefix asserts that the operand is a string.
				var node = expressionNode as ObjectModel.ConvertStringOperation;
				// The explicit conversion nodes compile the inner expression and append one
				// conversion opcode, which lets enclosing add or subtract nodes see a fixed type
				// instead of Any.
				InstructionList.FromExpression( owner , instructions , data , references , functions , node.InnerExpression , isConditionalBranch );
				instructions.Add( new Instruction( InstructionCode.ConvToString ) );
				return StackValueType.String;

			} else if ( expressionNode is ObjectModel.ConvertNumberOperation ) {
				// This prefix asserts that the operand is a number.
				var node = expressionNode as ObjectModel.ConvertNumberOperation;
				InstructionList.FromExpression( owner , instructions , data , references , functions , node.InnerExpression , isConditionalBranch );
				instructions.Add( new Instruction( InstructionCode.ConvToNumber ) );
				return StackValueType.Number;

			} else if ( expressionNode is ObjectModel.ConvertBooleanOperation ) {
				// This prefix asserts that the operand is a boolean.
				var node = expressionNode as ObjectModel.ConvertBooleanOperation;
				InstructionList.FromExpression( owner , instructions , data , references , functions , node.InnerExpression , isConditionalBranch );
				instructions.Add( new Instruction( InstructionCode.ConvToBoolean ) );
				return StackValueType.Bool;

			} else if ( expressionNode is ObjectModel.ConvertDateTimeOperation ) {
				// This prefix asserts that the operand is a date/time.
				var node = expressionNode as ObjectModel.ConvertDateTimeOperation;
				InstructionList.FromExpression( owner , instructions , data , references , functions , node.InnerExpression , isConditionalBranch );
				instructions.Add( new Instruction( InstructionCode.ConvToDateTime ) );
				return StackValueType.DateTime;

			} else if ( expressionNode is ObjectModel.ValueOperation ) {
				// This prefix asserts that the operand is a number.
				var node = expressionNode as ObjectModel.ValueOperation;
				// ValueOperation emits the same code as the number conversion and likewise reports
				// Number.
				InstructionList.FromExpression( owner , instructions , data , references , functions , node.InnerExpression , isConditionalBranch );
				instructions.Add( new Instruction( InstructionCode.ConvToNumber ) );
				return StackValueType.Number;

			} else if ( expressionNode is ObjectModel.CallOperation ) {
				var node = expressionNode as ObjectModel.CallOperation;
				// Functions are looked up by name and argument count when the list is compiled,
				// not when it runs.
				var resolved = owner.Parent.Engine.ResolveFunction( owner , node.Name , node.Arguments.Length );
				int target = functions.Count;
				// The argument count is stored next to the target so Call knows how many values to
				// pop from the stack.
				functions.Add( new FunctionDesc( node.Arguments.Length , resolved ) );

				// Evaluate all arguments and push them onto the stack in order.
				for ( int idx = 0 ; idx < node.Arguments.Length ; idx++ ) {
					// Arguments are pushed left to right; Call pops them in reverse so the first
					// argument ends up at index 0.
					InstructionList.FromExpression( owner , instructions , data , references , functions , node.Arguments[ idx ] , isConditionalBranch );
				}

				// A function's return type is not known here, so the result is reported as Any.
				instructions.Add( new Instruction( InstructionCode.Call , target ) );
				return StackValueType.Any;

			} else if ( expressionNode is ObjectModel.IsErrorOperation ) {
				/*
				 *   begin_catch;
				 *   <code: eval InnerExpression>
				 *   endcatch_push_boolean;
				 */
				var node = expressionNode as ObjectModel.IsErrorOperation;
				// BeginCatch records the stack depth at this point, and the error handling in
				// Execute unwinds back to that depth if the inner expression fails.
				instructions.Add( new Instruction( InstructionCode.BeginCatch ) );
				// The inner expression keeps the enclosing conditional flag, since it always runs
				// once the catch has started.
				InstructionList.FromExpression( owner , instructions , data , references , functions , node.InnerExpression , isConditionalBranch );
				// Reached only when the inner expression produced no error; it discards whatever
				// the inner code left and pushes false.
				instructions.Add( new Instruction( InstructionCode.EndCatch_PushBoolean ) );
				return StackValueType.Bool;

			} else {
				// Any node type without a case above cannot be compiled.
				throw new NotSupportedException();
			}
		}

		/// <summary>
		/// Handles compiling a sub-expression of the given types.
		/// </summary>
		/// <param name="owner">The slot that owns the instruction list being constructed.</param>
		/// <param name="instructions">The set of instructions being constructed.</param>
		/// <param name="data">The data being shared between instructions.</param>
		/// <param name="references">Any dynamic references being used.</param>
		/// <param name="functions">Any dynamic functions being called.</param>
		/// <param name="node">The expression being compiled.</param>
		/// <param name="convertInstruction">The instruction used to convert the sub-expression's operands.</param>
		/// <param name="isConditionalBranch">Value indicating whether the current code path is conditional.</param>
		private static void ProcessAndConvert ( Slot owner , List<Instruction> instructions , List<Value> data , List<Reference> references , List<FunctionDesc> functions , UnaryOperationBase node
			, InstructionCode convertInstruction , bool isConditionalBranch ) {

			// The conversion follows the operand's code directly, so the operator opcode finds an
			// already converted value on top of the stack.
			InstructionList.FromExpression( owner , instructions , data , references , functions , node.InnerExpression , isConditionalBranch );
			instructions.Add( new Instruction( convertInstruction ) );
		}

		/// <summary>
		/// Handles compiling a sub-expression of the given types.
		/// </summary>
		/// <param name="owner">The slot that owns the instruction list being constructed.</param>
		/// <param name="instructions">The set of instructions being constructed.</param>
		/// <param name="data">The data being shared between instructions.</param>
		/// <param name="references">Any dynamic references being used.</param>
		/// <param name="functions">Any dynamic functions being called.</param>
		/// <param name="node">The expression being compiled.</param>
		/// <param name="convertInstruction">The instruction used to convert the sub-expression's operands.</param>
		/// <param name="isConditionalBranch">Value indicating whether the current code path is conditional.</param>
		private static void ProcessAndConvert ( Slot owner , List<Instruction> instructions , List<Value> data , List<Reference> references , List<FunctionDesc> functions , BinaryOperationBase node
			, InstructionCode convertInstruction , bool isConditionalBranch ) {

			// Each side is converted right after its own code, before the other side is pushed, so
			// the conversion always acts on the top of the stack.
			InstructionList.FromExpression( owner , instructions , data , references , functions , node.LeftHandSide , isConditionalBranch );
			instructions.Add( new Instruction( convertInstruction ) );
			InstructionList.FromExpression( owner , instructions , data , references , functions , node.RightHandSide , isConditionalBranch );
			instructions.Add( new Instruction( convertInstruction ) );
		}

		/// <summary>
		/// Handles compiling a sub-expression of the given types.
		/// </summary>
		/// <param name="owner">The slot that owns the instruction list being constructed.</param>
		/// <param name="instructions">The set of instructions being constructed.</param>
		/// <param name="data">The data being shared between instructions.</param>
		/// <param name="references">Any dynamic references being used.</param>
		/// <param name="functions">Any dynamic functions being called.</param>
		/// <param name="node">The expression being compiled.</param>
		/// <param name="isConditionalBranch">Value indicating whether the current code path is conditional.</param>
		/// <param name="isAdd">Value indicating whether to add.</param>
		private static StackValueType ProcessAddOrSubtract ( Slot owner , List<Instruction> instructions , List<Value> data , List<Reference> references , List<FunctionDesc> functions , BinaryOperationBase node , bool isConditionalBranch
			, bool isAdd ) {

			// Each operand's static type decides which conversions and which opcode are emitted.
			var lhs = InstructionList.FromExpression( owner , instructions , data , references , functions , node.LeftHandSide , isConditionalBranch );
			// Remembers where the right operand's code starts, so a conversion for the left
			// operand can later be inserted between the two operands' code.
			var index = instructions.Count;
			var rhs = InstructionList.FromExpression( owner , instructions , data , references , functions , node.RightHandSide , isConditionalBranch );

			ProcessAddOrSubtractResult result;

			// Case table: Number with Number is plain arithmetic, Number with DateTime converts
			// the date and turns the result back into a date, Number with Any defers to run time,
			// and Number with String or Bool converts the right side.
			if ( lhs == StackValueType.Number ) {
				if ( rhs == StackValueType.Number ) {
					result = ProcessAddOrSubtractResult.Static;

				} else if ( rhs == StackValueType.DateTime) {
					// The date on the right is turned into a number so Add/Subtract can run, and
					// the result is turned back into a date afterwards.
					instructions.Add( new Instruction( InstructionCode.ConvToNumber ) );
					result = ProcessAddOrSubtractResult.StaticWithConvertToDateTime;

				} else if ( rhs == StackValueType.Any ) {
					// With an operand of unknown type, the dynamic opcode decides the conversions
					// at run time.
					result = ProcessAddOrSubtractResult.Dynamic;

				} else {
					instructions.Add( new Instruction( InstructionCode.ConvToNumber ) );
					result = ProcessAddOrSubtractResult.Static;
				}
			} else if ( lhs == StackValueType.DateTime ) {
				// Two dates are both converted to numbers and the result stays a number, so date
				// minus date yields a plain numeric difference rather than a date.
				if ( rhs == StackValueType.DateTime ) {
					instructions.Insert( index , new Instruction( InstructionCode.ConvToNumber ) );
					instructions.Add( new Instruction( InstructionCode.ConvToNumber ) );
					result = ProcessAddOrSubtractResult.Static;

				} else if ( rhs == StackValueType.Number ) {
					// Date combined with a number: only the date needs conversion, and the result
					// is converted back to a date, so date + 1 remains a date.
					instructions.Insert( index , new Instruction( InstructionCode.ConvToNumber ) );
					result = ProcessAddOrSubtractResult.StaticWithConvertToDateTime;

				} else if ( rhs == StackValueType.Any ) {
					result = ProcessAddOrSubtractResult.Dynamic;

				} else {
					instructions.Insert( index , new Instruction( InstructionCode.ConvToNumber ) );
					instructions.Add( new Instruction( InstructionCode.ConvToNumber ) );
					result = ProcessAddOrSubtractResult.Static;
				}
			} else if ( lhs == StackValueType.Any || rhs == StackValueType.Any ) {
				result = ProcessAddOrSubtractResult.Dynamic;

			} else {
				// The remaining pairs are combinations of String and Bool; both sides are
				// converted to numbers and the result is a number.
				instructions.Insert( index , new Instruction( InstructionCode.ConvToNumber ) );
				instructions.Add( new Instruction( InstructionCode.ConvToNumber ) );
				result = ProcessAddOrSubtractResult.Static;
			}

			// The emitted opcode depends only on the classification, so a change to the table
			// above needs no change here.
			if ( isAdd ) {
				switch ( result ) {
					case ProcessAddOrSubtractResult.Static: {
							instructions.Add( new Instruction( InstructionCode.Add ) );
							return StackValueType.Number;
						}

					case ProcessAddOrSubtractResult.StaticWithConvertToDateTime: {
							instructions.Add( new Instruction( InstructionCode.Add ) );
							instructions.Add( new Instruction( InstructionCode.ConvToDateTime ) );
							return StackValueType.DateTime;
						}

					case ProcessAddOrSubtractResult.Dynamic: {
							instructions.Add( new Instruction( InstructionCode.AddDynamic ) );
							return StackValueType.Any;
						}

					// All three enum values are handled, so this is reached only if the enum gains
					// a member.
					default: throw new EvaluationException();
				}
			} else {
				switch ( result ) {
					case ProcessAddOrSubtractResult.Static: {
							instructions.Add( new Instruction( InstructionCode.Subtract  ) );
							return StackValueType.Number;
						}

					case ProcessAddOrSubtractResult.StaticWithConvertToDateTime: {
							instructions.Add( new Instruction( InstructionCode.Subtract ) );
							instructions.Add( new Instruction( InstructionCode.ConvToDateTime ) );
							return StackValueType.DateTime;
						}

					case ProcessAddOrSubtractResult.Dynamic: {
							instructions.Add( new Instruction( InstructionCode.SubtractDynamic ) );
							return StackValueType.Any;
						}

					default: throw new EvaluationException();
				}
			}
		}

		/// <summary>
		/// Executes the current instruction list using the current execution context.
		/// </summary>
		internal void Execute () {

			// Execute is run against the instance's tables only; the stacks are local, so each
			// call starts with empty stacks.
			var engine = this.mEngine;
			// Values on this stack are changed in place by Assign and the TryConvert methods;
			// binary operators pop the right operand and overwrite the left one that remains on
			// top.
			var stack = new Stack<Value>();
			// Created only when a BeginCatch runs; it holds stack depths, one per open protected
			// block.
			Stack<int> catchStack = null;

			#region Execution Loop.

			// Inside the switch, continue skips the error check below; break falls through to it,
			// which is how failed conversions, calls and fetches report errors.
			for ( int pc = 0 ; pc < mInstructions.Length ; pc++ ) {

				var instruction = mInstructions[ pc ];
				switch ( instruction.Code ) {
					case InstructionCode.Push: {
							// A new Value is built from the data-table entry, so the in-place
							// operations that follow act on that new object and not on the stored
							// literal.
							stack.Push( new Value( this.mData[ instruction.Data ] ) );
							continue;
						}

					#region Numeric Operations

					// The operand is already a number because the compiler emitted ConvToNumber
					// right before this opcode.
					case InstructionCode.Negate: {
							var top = stack.Peek();
							top.Assign( -top.GetNumber() );
							continue;
						}

					// The static opcodes rely on compile-time conversions and do not check types;
					// for example, with 2 then 3 pushed, 3 is popped and the remaining 2 becomes
					// 5.
					case InstructionCode.Add: {
							var rhs = stack.Pop();
							var top = stack.Peek();
							top.Assign( top.GetNumber() + rhs.GetNumber() );
							continue;
						}

					case InstructionCode.Subtract: {
							var rhs = stack.Pop();
							var top = stack.Peek();
							top.Assign( top.GetNumber() - rhs.GetNumber() );
							continue;
						}

					// Used when an operand's type was Any at compile time, so types are examined
					// here.
					case InstructionCode.AddDynamic: {
							var rhs = stack.Pop();
							var top = stack.Peek();

							var rhsType = rhs.GetValueType();
							var topType = top.GetValueType();
							// The date test is made before conversion, because the conversions
							// below change both values into numbers.
							var onlyOneIsDate = topType == ValueType.DateTime && rhsType != ValueType.DateTime || rhsType == ValueType.DateTime && topType != ValueType.DateTime;

							// A failed conversion pushes an error on top of the left operand;
							// break then takes the error path, which unwinds the left operand
							// along with it.
							if ( !top.TryConvertToNumber( engine.Culture ) ) {
								stack.Push( new Value( ErrorType.ConvertFailed ) );
								break;
							}

							if ( !rhs.TryConvertToNumber( engine.Culture ) ) {
								stack.Push( new Value( ErrorType.ConvertFailed ) );
								break;
							}

							// Exactly one date operand makes the result a date again; two dates or
							// none leave a plain number, matching the static rules in
							// ProcessAddOrSubtract.
							top.Assign( top.GetNumber() + rhs.GetNumber() );
							if ( !onlyOneIsDate ) {
								continue;
							}

							// The sum, still numeric, is reinterpreted as a date in place.
							top.TryConvertToDateTime( engine.Culture );
							continue;
						}

					case InstructionCode.SubtractDynamic: {
							var rhs = stack.Pop();
							var top = stack.Peek();

							var rhsType = rhs.GetValueType();
							var topType = top.GetValueType();
							var onlyOneIsDate = topType == ValueType.DateTime && rhsType != ValueType.DateTime || rhsType == ValueType.DateTime && topType != ValueType.DateTime;

							if ( !top.TryConvertToNumber( engine.Culture ) ) {
								stack.Push( new Value( ErrorType.ConvertFailed ) );
								break;
							}

							if ( !rhs.TryConvertToNumber( engine.Culture ) ) {
								stack.Push( new Value( ErrorType.ConvertFailed ) );
								break;
							}

							top.Assign( top.GetNumber() - rhs.GetNumber() );
							if ( !onlyOneIsDate ) {
								continue;
							}

							top.TryConvertToDateTime( engine.Culture );
							continue;
						}

					// Like Add, the compiler converted both operands to numbers before this opcode
					// ran.
					case InstructionCode.Multiply: {
							var rhs = stack.Pop();
							var top = stack.Peek();
							top.Assign( top.GetNumber() * rhs.GetNumber() );
							continue;
						}

					case InstructionCode.Divide: {
							var rhs = stack.Pop();
							var top = stack.Peek();
							top.Assign( top.GetNumber() / rhs.GetNumber() );
							continue;
						}

					// Pushes a separate clone so that later in-place operations on the top do not
					// change the value beneath it.
					case InstructionCode.Duplicate: {
							stack.Push( stack.Peek().Clone() );
							continue;
						}

					case InstructionCode.Exponentiate: {
							var rhs = stack.Pop();
							var top = stack.Peek();
							// The left operand is the base and the right operand the exponent, so
							// 2 then 3 gives Math.Pow(2, 3) = 8.
							top.Assign( Math.Pow( top.GetNumber() , rhs.GetNumber() ) );
							continue;
						}

					case InstructionCode.Concatenate: {
							var rhs = stack.Pop();
							var top = stack.Peek();
							// Both values were converted to strings at compile time; the left
							// operand's text comes first.
							top.Assign( top.GetString() + rhs.GetString() );
							continue;
						}
						#endregion Numeric Operations

					#region Comparison Operations

					// The right operand is popped and the boolean result overwrites the left
					// operand on top of the stack.
					case InstructionCode.IsEqual: {
							var rhs = stack.Pop();
							var top = stack.Peek();
							// When the pair cannot be coerced to a common type, equality is false
							// and inequality true, with no error raised.
							if ( !InstructionList.TryCoerce( engine.Culture , top , rhs ) ) {
								top.Assign( false );
								continue;
							}

							var type = top.GetValueType();
							switch ( type ) {
								case ValueType.Boolean: { top.Assign( top.GetBoolean() == rhs.GetBoolean() ); break; }
								case ValueType.DateTime: { top.Assign( top.GetDateTime() == rhs.GetDateTime() ); break; }
								case ValueType.Number: { top.Assign( top.GetNumber() == rhs.GetNumber() ); break; }
								// The three-argument String.Compare ignores case and uses the
								// current culture, not engine.Culture.
								case ValueType.String: { top.Assign( String.Compare( top.GetString() , rhs.GetString() , true ) == 0 ); break; }
								default: throw new EvaluationException();
							}
							continue;
						}

					case InstructionCode.IsNotEqual: {
							var rhs = stack.Pop();
							var top = stack.Peek();
							// Incompatible types count as not equal, so the result is true without
							// comparing the values.
							if ( !InstructionList.TryCoerce( engine.Culture , top , rhs ) ) {
								top.Assign( true );
								continue;
							}

							var type = top.GetValueType();
							switch ( type ) {
								case ValueType.Boolean: { top.Assign( top.GetBoolean() != rhs.GetBoolean() ); break; }
								case ValueType.DateTime: { top.Assign( top.GetDateTime() != rhs.GetDateTime() ); break; }
								case ValueType.Number: { top.Assign( top.GetNumber() != rhs.GetNumber() ); break; }
								case ValueType.String: { top.Assign( String.Compare( top.GetString() , rhs.GetString() , true ) != 0 ); break; }
								default: throw new EvaluationException();
							}
							continue;
						}

					case InstructionCode.IsLesser: {
							var rhs = stack.Pop();
							var top = stack.Peek();
							if ( !InstructionList.TryCoerce( engine.Culture , top , rhs ) ) {
								// When the types cannot be coerced, the ordering opcodes fall back
								// to comparing the ValueType members themselves.
								top.Assign( top.GetValueType() < rhs.GetValueType() );
								continue;
							}

							var type = top.GetValueType();
							switch ( type ) {
								case ValueType.Boolean: { top.Assign( CompareBoolean( top.GetBoolean() , rhs.GetBoolean() ) < 0 ); break; }
								case ValueType.DateTime: { top.Assign( top.GetDateTime() < rhs.GetDateTime() ); break; }
								case ValueType.Number: { top.Assign( top.GetNumber() < rhs.GetNumber() ); break; }
								case ValueType.String: { top.Assign( String.Compare( top.GetString() , rhs.GetString() , true ) < 0 ); break; }
								default: throw new EvaluationException();
							}
							continue;
						}

					case InstructionCode.IsLesserOrEqual: {
							var rhs = stack.Pop();
							var top = stack.Peek();
							if ( !InstructionList.TryCoerce( engine.Culture , top , rhs ) ) {
								top.Assign( top.GetValueType() <= rhs.GetValueType() );
								continue;
							}

							var type = top.GetValueType();
							switch ( type ) {
								case ValueType.Boolean: { top.Assign( CompareBoolean( top.GetBoolean() , rhs.GetBoolean() ) <= 0 ); break; }
								case ValueType.DateTime: { top.Assign( top.GetDateTime() <= rhs.GetDateTime() ); break; }
								case ValueType.Number: { top.Assign( top.GetNumber() <= rhs.GetNumber() ); break; }
								case ValueType.String: { top.Assign( String.Compare( top.GetString() , rhs.GetString() , true ) <= 0 ); break; }
								default: throw new EvaluationException();
							}
							continue;
						}

					case InstructionCode.IsGreater: {
							var rhs = stack.Pop();
							var top = stack.Peek();
							if ( !InstructionList.TryCoerce( engine.Culture , top , rhs ) ) {
								top.Assign( top.GetValueType() > rhs.GetValueType() );
								continue;
							}

							var type = top.GetValueType();
							switch ( type ) {
								case ValueType.Boolean: { top.Assign( CompareBoolean( top.GetBoolean() , rhs.GetBoolean() ) > 0 ); break; }
								case ValueType.DateTime: { top.Assign( top.GetDateTime() > rhs.GetDateTime() ); break; }
								case ValueType.Number: { top.Assign( top.GetNumber() > rhs.GetNumber() ); break; }
								case ValueType.String: { top.Assign( String.Compare( top.GetString() , rhs.GetString() , true ) > 0 ); break; }
								default: throw new EvaluationException();
							}
							continue;
						}
					case InstructionCode.IsGreaterOrEqual: {
							var rhs = stack.Pop();
							var top = stack.Peek();
							if ( !InstructionList.TryCoerce( engine.Culture , top , rhs ) ) {
								top.Assign( top.GetValueType() > rhs.GetValueType() );
								continue;
							}

							var type = top.GetValueType();
							switch ( type ) {
								case ValueType.Boolean: { top.Assign( CompareBoolean( top.GetBoolean() , rhs.GetBoolean() ) >= 0 ); break; }
								case ValueType.DateTime: { top.Assign( top.GetDateTime() >= rhs.GetDateTime() ); break; }
								case ValueType.Number: { top.Assign( top.GetNumber() >= rhs.GetNumber() ); break; }
								case ValueType.String: { top.Assign( String.Compare( top.GetString() , rhs.GetString() , true ) >= 0 ); break; }
								default: throw new EvaluationException();
							}
							continue;
						}

					#endregion Comparison Operations

					#region Conversion

					// A conversion failure leaves the original value under the pushed error; both
					// are removed when the error path unwinds.
					case InstructionCode.ConvToBoolean: {
							if ( !stack.Peek().TryConvertToBoolean( engine.Culture ) ) {
								stack.Push( new Value( ErrorType.ConvertFailed ) );
								break;
							}
							continue;
						}

					case InstructionCode.ConvToString: {
							if ( !stack.Peek().TryConvertToString( engine.Culture ) ) {
								stack.Push( new Value( ErrorType.ConvertFailed ) );
								break;
							}
							continue;
						}

					case InstructionCode.ConvToNumber: {
							if ( !stack.Peek().TryConvertToNumber( engine.Culture ) ) {
								stack.Push( new Value( ErrorType.ConvertFailed ) );
								break;
							}
							continue;
						}

					case InstructionCode.ConvToDateTime: {
							if ( !stack.Peek().TryConvertToDateTime( engine.Culture ) ) {
								stack.Push( new Value( ErrorType.ConvertFailed ) );
								break;
							}
							continue;
						}

					#endregion Conversion

					// The result starts as the number 0 and the target fills it through Invoke; an
					// error result goes through the same error path as other failures.
					case InstructionCode.Call: {
							var desc = this.mFunctions[ instruction.Data ];
							var args = new Value[ desc.ArgumentCount ];
							var result = new Value( 0d );

							// Arguments were pushed first to last, so popping from the end
							// restores their original order; with three arguments, the last pushed
							// fills index 2.
							for ( int argIndex = args.Length - 1 ; argIndex >= 0 ; argIndex-- ) {
								args[ argIndex ] = stack.Pop();
							}

							// The result is pushed even when it is an error, so the error check
							// below can find it on top of the stack.
							desc.Target.Invoke( this.mEngine , args , result );
							stack.Push( result );

							// A successful result skips the error check; an error breaks to it.
							if ( !result.IsError ) {
								continue;
							}
							break;
						}

					#region Control Flow

					// References resolve their value each time the list runs; the compiled list
					// holds only the resolved Reference objects.
					case InstructionCode.Fetch: {
							var reference = this.mReferences[ instruction.Data ];
							var result = reference.GetValue();
							// A null value means the reference has nothing to return, and it is
							// reported as an UnrecognizedReference error.
							if ( result != null ) {
								stack.Push( result );
								if ( !result.IsError ) {
									continue;
								}
							} else {
								// Falls to the error check, so an IsError wrapper can catch the
								// missing value.
								stack.Push( new Value( ErrorType.UnrecognizedReference ) );
							}

							break;
						}

					case InstructionCode.Branch: {
							// The loop increment runs after this, so the effective target is pc +
							// Data + 1, matching the offsets the compiler computed.
							pc += instruction.Data;
							continue;
						}

					// Pops the condition and jumps only when it is true; a false condition simply
					// falls through.
					case InstructionCode.Branch_True: {
							var condition = stack.Pop();
							if ( !condition.GetBoolean() ) {
								continue;
							}
							pc += instruction.Data;
							continue;
						}

					// On true the value stays on the stack as the OrElse result; on false it is
					// popped so the second operand supplies the result.
					case InstructionCode.Branch_True_Peek: {
							var condition = stack.Peek();
							if ( condition.GetBoolean() ) {
								pc += instruction.Data;
							} else {
								stack.Pop();
							}
							continue;
						}

					// Used by If: the condition is always consumed, and a false value jumps to the
					// else branch.
					case InstructionCode.Branch_False: {
							var condition = stack.Pop();
							if ( condition.GetBoolean() ) {
								continue;
							}
							pc += instruction.Data;
							continue;
						}

					// On false the value stays as the AndAlso result; on true it is popped and the
					// second operand is evaluated.
					case InstructionCode.Branch_False_Peek: {
							var condition = stack.Peek();
							if ( !condition.GetBoolean() ) {
								pc += instruction.Data;
							} else {
								stack.Pop();
							}
							continue;
						}

					#endregion Control Flow

					case InstructionCode.Return: {
							// The compiler appends Return after the root expression, so popping
							// here takes the expression's single result and ends execution.
							this.mOwner.AssignInternalValue( stack.Pop() );
							return;
						}

					#region Exception Handling

					// The catch stack is created on first use, so expressions without IsError
					// never allocate it.
					case InstructionCode.BeginCatch: {
							if ( catchStack == null ) {
								catchStack = new Stack<int>();
							}
							// Saves how many values are on the stack now, so everything pushed
							// inside the protected block can be discarded.
							catchStack.Push( stack.Count );
							continue;
						}

					case InstructionCode.EndCatch_PushBoolean: {
							// Normal exit from an IsError block: the values left by the inner
							// expression are discarded and false replaces them, since no error
							// occurred.
							var depth = catchStack.Pop();
							while ( stack.Count > depth ) {
								stack.Pop();
							}
							stack.Push( new Value( false ) );
							continue;
						}

					// On normal exit this variant pushes 0; the error path pushes 1 plus the error
					// code instead.
					case InstructionCode.EndCatch_PushCode: {
							catchStack.Pop();
							stack.Push( new Value( 0d ) );
							continue;
						}

					#endregion // Exception Handling

					default: throw new EvaluationException();
				}

				// Errors are found only as values on top of the stack after an opcode that broke
				// out of the switch.
				if ( stack.Count > 0 && stack.Peek().IsError ) {
					var error = stack.Pop();

					// An open protected block catches the error; otherwise the error becomes the
					// slot's value and execution stops.
					if ( catchStack != null && catchStack.Count > 0 ) {

						// Unwind the stack to the depth at which the protected block began.
						var depth = catchStack.Pop();
						// Removes operands left by the failed code, for example a value that a
						// conversion failed on.
						while ( stack.Count > depth ) {
							stack.Pop();
						}

						// Skip forward to the end of the protected block, passing over any nested
						// protected blocks whole.
						int nested = 0;
						// Scanning starts after the failing instruction; inner BeginCatch/EndCatch
						// pairs are counted so only this block's end marker ends the scan.
						for ( pc++ ; pc < mInstructions.Length ; pc++ ) {
							var code = mInstructions[ pc ].Code;
							if ( code == InstructionCode.BeginCatch ) {
								nested++;
								continue;
							}
							// An end marker that closes a nested block just lowers the count and
							// is passed over.
							if ( nested > 0 && ( code == InstructionCode.EndCatch_PushBoolean || code == InstructionCode.EndCatch_PushCode ) ) {
								nested--;
								continue;
							}
							// pc is left on the end marker, so the loop increment resumes at the
							// instruction after it, with true pushed as the IsError result.
							if ( code == InstructionCode.EndCatch_PushBoolean ) {
								stack.Push( new Value( true ) );
								break;
							}
							if ( code == InstructionCode.EndCatch_PushCode ) {
								// The code form pushes the error's enum value plus one, so a
								// successful block's 0 can never collide with any error.
								stack.Push( new Value( (double) ( 1 + (int) error.GetError() ) ) );
								break;
							}
						}

					} else {
						// With no catch active, the error becomes the slot's result directly,
						// without a Return.
						this.mOwner.AssignInternalValue( error );
						return;
					}
				}

			}

			#endregion Execution Loop

			#region Cleanup

			#region Sanity Check
			// Reached only if the instructions run out without a Return; anything left on the
			// stack then is treated as an evaluation error.
			if ( stack.Count != 0 ) {
				throw new EvaluationException();
			}
			#endregion Sanity Check

			#endregion Cleanup
		}

		/// <summary>
		/// Tries to coerce the values to their respective correct types.
		/// </summary>
		/// <param name="lhs">The left-hand-side variable.</param>
		/// <param name="rhs">The right-hand-side variable.</param>
		/// <returns>A boolean.</returns>
		private static bool TryCoerce ( System.Globalization.CultureInfo culture , Value lhs , Value rhs ) {

			// Both types are read before any conversion, so the empty cases convert toward the
			// other operand's original type.
			var lhsType = lhs.GetValueType();
			var rhsType = rhs.GetValueType();

			// Two empty values both become numbers; a single empty value takes the other operand's
			// type, and the pair counts as compatible even if that conversion fails.
			if ( lhs.IsEmpty ) {
				if ( rhs.IsEmpty ) {
					lhs.TryConvertToNumber( culture );
					rhs.TryConvertToNumber( culture );
					return true;
				}

				// Only lhs is empty here, so it is converted toward rhs's type.
				lhs.TryConvert( culture , rhsType );
				return true;

			} else if ( rhs.IsEmpty ) {
				rhs.TryConvert( culture , lhsType );
				return true;
			}

			// Same-type pairs need no conversion; the caller then switches on lhs's type.
			if ( lhsType == rhsType ) {
				return true;

			} else if ( lhsType == ValueType.Number ) {
				// Number against String converts the string side to a number; any other partner
				// type, such as Boolean or DateTime, is incompatible.
				return rhsType == ValueType.String && rhs.TryConvertToNumber( culture );

			} else if ( lhsType == ValueType.String ) {
				// String against Number or Boolean converts the string side; String against
				// DateTime falls through to false.
				if ( rhsType == ValueType.Number ) {
					return lhs.TryConvertToNumber( culture );

				} else if ( rhsType == ValueType.Boolean ) {
					return lhs.TryConvertToBoolean( culture );
				}

			} else if ( lhsType == ValueType.Boolean ) {
				// Boolean against String converts the string side to a boolean; Boolean against
				// Number is incompatible.
				return rhsType == ValueType.String && rhs.TryConvertToBoolean( culture );
			}

			// Any other pair, such as Number with Boolean or DateTime with String, cannot be
			// compared by value.
			return false;
		}

		/// <summary>
		/// Compares two booleans, treating false as lesser than true.
		/// </summary>
		/// <param name="lhs">The left-hand side boolean.</param>
		/// <param name="rhs">The right-hand side boolean.</param>
		/// <returns>-1, 0, or 1 as appropriate.</returns>
		private static int CompareBoolean ( bool lhs , bool rhs ) {

			// false maps to 0 and true to 1, so the difference is -1, 0 or 1; for example true
			// against false gives 1, so true orders after false.
			var left = lhs == true ? 1 : 0;
			var right = rhs == true ? 1 : 0;
			return left - right;
		}

		#endregion Methods

		#region Nested Types

		/// <summary>
		/// The kind of code emitted for an addition or subtraction.
		/// </summary>
		private enum ProcessAddOrSubtractResult {
			/// <summary>
			/// Static emits a plain Add or Subtract with a Number result;
			/// StaticWithConvertToDateTime adds ConvToDateTime after it; Dynamic emits the run-time
			/// opcode whose result type is Any.
			/// </summary>
			Static = 0,
			StaticWithConvertToDateTime = 1,
			Dynamic = 2,
		}

		#endregion Nested Types
	}
	#endregion InstructionList
}
