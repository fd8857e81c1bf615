/*
 * Adapts a reflected .NET method into an IFunction. SetMethod maps the return type and parameter
 * types onto the rule value types (string, double, DateTime, bool, object), and treats a trailing
 * params array separately. Invoke converts each rule Value using the engine culture, packs
 * trailing arguments into a typed array, calls the method through reflection and writes the return
 * into the result Value. Conversion and numeric problems come back as error values, not
 * exceptions. Instruction and FunctionDesc are small data holders pairing a code with an operand
 * and an argument count with a target.
 */
using System;
using System.Diagnostics;
using System.Collections.Generic;
using System.Reflection;

namespace Titan.Rules.Execution
{
	/// <summary>
	/// Opcode plus integer operand; Empty is the all-default instance.
	/// </summary>
	[DebuggerDisplay("{Code}: {Data}")]
	internal struct Instruction
	{
		public InstructionCode Code;
		public int Data;

		public static Instruction Empty = new Instruction();

		public Instruction(InstructionCode code)
		{
			Code = code;
			Data = 0;
		}

		public Instruction(InstructionCode code, int data)
		{
			Code = code;
			Data = data;
		}
	}

	internal sealed class FunctionDesc
	{
		public FunctionDesc(int argumentCount, IFunction target)
		{
			mArgumentCount = argumentCount;
			mTarget = target;
		}

		public int ArgumentCount {
			get { return mArgumentCount; }
		}

		public IFunction Target {
			get { return mTarget; }
		}

		private int mArgumentCount;
		private IFunction mTarget;
	}

	internal sealed class MethodInfoFunction : IFunction
	{
		public MethodInfoFunction(object obj, MethodInfo mi)
		{
			SetMethod(obj, mi);
		}

		/// <summary>
		/// Every check runs before any field is written. An instance method needs an object
		/// assignable to its declaring type. For double Sum(double a, params double[] rest),
		/// mParameterTypes becomes [Number], mParamArrayType Number and the native element type
		/// double.
		/// </summary>
		public void SetMethod(object obj, MethodInfo mi)
		{
			FunctionValueType returnType;
			var parameterTypes = new List<FunctionValueType>();
			FunctionValueType? paramType = null;
			Type nativeParamType = null;

			if (!TypeToWeakValueType(mi.ReturnType, out returnType)) {
				throw new InvalidOperationException();
			}

			if (!mi.IsStatic) {
				if (obj == null || !(mi.DeclaringType.IsAssignableFrom(obj.GetType()))) {
					throw new InvalidOperationException();
				}
			}

			ParameterInfo[] parameters = mi.GetParameters();
			if (parameters.Length > 0) {
				ParameterInfo lastParam = parameters[parameters.Length - 1];
				// An array last parameter without ParamArrayAttribute is treated as a fixed
				// parameter, and the type mapping then throws for it.
				if (lastParam.ParameterType.IsArray) {
					if (lastParam.IsDefined(typeof(ParamArrayAttribute), false)) {
						Type elementType = lastParam.ParameterType.GetElementType();
						FunctionValueType paramValueType;
						if (TypeToWeakValueType(elementType, out paramValueType)) {
							paramType = paramValueType;
							nativeParamType = elementType;
						} else {
							throw new InvalidOperationException();
						}
					}
				}

				// The params parameter is left out of the fixed list.
				for (int i = 0, limit = paramType.HasValue ? parameters.Length - 1
				                                           : parameters.Length; 
					i < limit; i++) {

					ParameterInfo p = parameters[i];
					FunctionValueType paramValueType;
					if (TypeToWeakValueType(p.ParameterType, out paramValueType)) {
						parameterTypes.Add(paramValueType);
					} else {
						throw new InvalidOperationException();
					}
				}

			}
			

			mMethod = mi;
			mObject = obj;
			mReturnType = returnType;
			mParameterTypes = parameterTypes.ToArray();

			mParamArrayType = paramType;
			mParamArrayNativeType = nativeParamType;
		}

		/// <summary>
		/// Only exact types match, so int, float or a nullable type is rejected.
		/// </summary>
		private static bool TypeToWeakValueType(Type inType, out FunctionValueType outType)
		{
			if (inType == typeof(string)) {
				outType = FunctionValueType.String;
				return true;
			} else if (inType == typeof(double)) {
				outType = FunctionValueType.Number;
				return true;
			} else if (inType == typeof(DateTime)) {
				outType = FunctionValueType.DateTime;
				return true;
			} else if (inType == typeof(bool)) {
				outType = FunctionValueType.Boolean;
				return true;
			} else if (inType == typeof(object)) {
				outType = FunctionValueType.Any;
				return true;
			} else {
				outType = (FunctionValueType)0 - 1;
				return false;
			}
		}

		/// <summary>
		/// -1 marks a variable count; the engine files such functions under ":*".
		/// </summary>
		public int ArgumentCount {
			get {
				if (mParamArrayType.HasValue) {
					return -1;
				} else {
					return mParameterTypes.Length;
				}
			}	
		}

		public bool HasParameterArray {
			get {
				return this.mParamArrayType.HasValue;
			}
		}

		/// <summary>
		/// Fewer arguments than fixed parameters gives UnrecognizedFunction; without a params
		/// array, arguments past the fixed ones are not read.
		/// </summary>
		public void Invoke(ExecutionEngine engine, Value[] args, Value result)
		{
			if (mMethod == null) {
				result.Assign(ErrorType.UnrecognizedFunction);
				return;
			}

			object[] methodArgs;
			if (mParamArrayType.HasValue) {
				methodArgs = new object[mParameterTypes.Length + 1];
			} else {
				methodArgs = new object[mParameterTypes.Length];
			}

			for (int i = 0; i < mParameterTypes.Length; i++) {
				if (i >= args.Length) {
					result.Assign(ErrorType.UnrecognizedFunction);
					return;
				}
				if (!TryConvertArgumentValue(engine, args[i], mParameterTypes[i], out methodArgs[i])) {
					result.Assign(ErrorType.ConvertFailed);
					return;
				}
			}

			if (mParamArrayType.HasValue) {
				// Sum(a, params rest) called with 4 arguments gives baseArgCount 1 and a 3-element
				// array filled from args[1] to args[3].
				int extraArgCount = args.Length;
				int baseArgCount = mParameterTypes.Length;

				Array paramArray = Array.CreateInstance(mParamArrayNativeType, extraArgCount - baseArgCount);
				for (int j = 0; j < paramArray.Length; j++) {
					object converted;
					if (TryConvertArgumentValue(engine, args[baseArgCount + j], mParamArrayType.Value, out converted)) {
						paramArray.SetValue(converted, j);
					} else {
						result.Assign(ErrorType.ConvertFailed);
						return;
					}
				}
				methodArgs[methodArgs.Length - 1] = paramArray;
			}

			// Exceptions thrown by the target method propagate, wrapped by reflection in
			// TargetInvocationException.
			object retVal = mMethod.Invoke(mObject, methodArgs);

			switch (mReturnType) {
				
				case FunctionValueType.Boolean:
					result.Assign((bool)retVal);
					break;
				case FunctionValueType.DateTime:
					result.Assign((DateTime)retVal);
					break;
				case FunctionValueType.Number:
					double dblRetVal = (double)retVal;
					// NaN or infinity becomes an ArgumentException error value, not a number.
					if (double.IsNaN(dblRetVal) || double.IsInfinity(dblRetVal)) {
						result.Assign(ErrorType.ArgumentException);
					} else {
						result.Assign((double)retVal);
					}
					break;
				case FunctionValueType.String:
					result.Assign((string)retVal);
					break;
				case FunctionValueType.Any:
					
					// A null return is stored as a null string.
					if (retVal == null) {
						result.Assign((string)retVal);
					} else {
						Type actualReturnType = retVal.GetType();
						if (actualReturnType == typeof(string)) {
							result.Assign((string)retVal);
						} else if (actualReturnType == typeof(double)) {
							result.Assign((double)retVal);
						} else if (actualReturnType == typeof(DateTime)) {
							result.Assign((DateTime)retVal);
						} else if (actualReturnType == typeof(bool)) {
							result.Assign((bool)retVal);
						} else if (actualReturnType == typeof(ErrorType)) {
							result.Assign((ErrorType)retVal);
						} else {
							// Any other runtime type, such as int, gives TypeMismatch.
							result.Assign(ErrorType.TypeMismatch);
						}
					}
					break;
				default:
					throw new ExecutionEngineException();
			}

		}

		/// <summary>
		/// Each typed branch reads the value only after the matching culture-aware TryConvertTo
		/// call succeeds; Any passes GetValue through unconverted.
		/// </summary>
		private bool TryConvertArgumentValue(ExecutionEngine engine, Value valueToConvert, FunctionValueType targetType, out object result)
		{
			switch (targetType) {
				case FunctionValueType.Boolean:
					if (valueToConvert.TryConvertToBoolean(engine.Culture)) {
						result = valueToConvert.GetBoolean();
						return true;
					} else {
						result = null;
						return false;
					}	
				case FunctionValueType.DateTime:
					if (valueToConvert.TryConvertToDateTime(engine.Culture)) {
						result = valueToConvert.GetDateTime();
						return true;
					} else {
						result = null;
						return false;
					}
				case FunctionValueType.Number:
					if (valueToConvert.TryConvertToNumber(engine.Culture)) {
						result = valueToConvert.GetNumber();
						return true;
					} else {
						result = null;
						return false;
					}
				case FunctionValueType.String:
					if (valueToConvert.TryConvertToString(engine.Culture)) {
						result = valueToConvert.GetString();
						return true;
					} else {
						result = null;
						return false;
					}
				case FunctionValueType.Any:
					result = valueToConvert.GetValue();
					return true;
				default:
					throw new ExecutionEngineException();
			}
		}

		private object mObject;
		private MethodInfo mMethod;
		private FunctionValueType mReturnType;
		private FunctionValueType[] mParameterTypes;
		private FunctionValueType? mParamArrayType;
		private Type mParamArrayNativeType;
	}
}
