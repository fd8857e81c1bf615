/*
 * Holds one dynamically typed value (empty, error, boolean, date-time, number or string) as a type
 * tag plus one backing field per kind. Each Assign overload sets its field and the tag together.
 * The typed getters check the tag through AssertType. TryConvert and its per-type helpers rewrite
 * the value in place to another kind, using culture-aware parsing and formatting from
 * GlobalizationUtil. Date-times and numbers convert to each other through OLE Automation dates,
 * and every conversion of an error value returns false.
 */
using System;
using System.Diagnostics;
using System.Globalization;
using Titan.Rules.Common;

namespace Titan.Rules.Execution
{
	[DebuggerDisplay("Value: {GetValue()} ({GetValueType(),nq})")]
	public sealed class Value : ICloneable
	{
		/// <summary>
		/// OLE Automation dates 0 and 1. The conversions below use them as the date forms of
		/// false/true and of the numbers 0 and 1.
		/// </summary>
		static DateTime DATE_ZERO = DateTime.FromOADate(0d);
		static DateTime DATE_ONE = DateTime.FromOADate(1d);

		/// <summary>
		/// The tag decides which field below is current. The other fields may still hold data from
		/// earlier assignments.
		/// </summary>
		ValueType mType;
		ErrorType mErrorType;
		DateTime mValueDateTime;
		string mValueString;
		double mValueNumber;
		bool mValueBoolean;

		public Value()
		{
			mType = ValueType.Empty;
		}

		public Value(ErrorType value)
		{
			Assign(value);
		}

		public Value(DateTime value)
		{
			Assign(value);
		}

		public Value(string value)
		{
			Assign(value);
		}

		public Value(double value)
		{
			Assign(value);
		}

		public Value(bool value)
		{
			Assign(value);
		}

		public Value(Value value)
		{
			if (value == null)
				throw new ArgumentNullException();

			Assign(value);
		}

		public bool IsError
		{
			get
			{
				return mType == ValueType.Error;
			}
		}

		public bool IsEmpty
		{
			get
			{
				return mType == ValueType.Empty;
			}
		}

		public object GetValue()
		{
			switch (mType)
			{
				case ValueType.Empty:
					return null;
				case ValueType.Error:
					return mErrorType;
				case ValueType.Boolean:
					return mValueBoolean;
				case ValueType.DateTime:
					return mValueDateTime;
				case ValueType.Number:
					return mValueNumber;
				case ValueType.String:
					return mValueString;
			}

			// Reached only if the tag holds a value outside the six cases above.
			throw new InvalidOperationException();
		}

		public ValueType GetValueType()
		{
			return mType;
		}

		public DateTime GetDateTime()
		{
			AssertType(ValueType.DateTime);
			return mValueDateTime;
		}

		public string GetString()
		{
			AssertType(ValueType.String);
			return mValueString;
		}

		public double GetNumber()
		{
			AssertType(ValueType.Number);
			return mValueNumber;
		}

		public bool GetBoolean()
		{
			AssertType(ValueType.Boolean);
			return mValueBoolean;
		}

		public ErrorType GetError()
		{
			AssertType(ValueType.Error);
			return mErrorType;
		}

		/// <summary>
		/// Returns quietly when the tag matches. On an Empty value, asking for boolean, date-time,
		/// number or string resets that field to false, date zero, 0.0 or null and returns without
		/// changing the tag, so GetNumber on an empty value yields 0.0. Asking an Empty value for
		/// Error, or any other mismatch, throws InvalidOperationException.
		/// </summary>
		void AssertType(ValueType type)
		{
			if (type != mType)
			{
				if (mType == ValueType.Empty)
				{
					switch (type)
					{
						case ValueType.Boolean:
							mValueBoolean = false;
							return;
						case ValueType.DateTime:
							mValueDateTime = DATE_ZERO;
							return;
						case ValueType.Number:
							mValueNumber = 0.0;
							return;
						case ValueType.String:
							mValueString = null;
							return;
					}
				}

				throw new InvalidOperationException();
			}
		}

		/// <summary>
		/// Empty and Error are not valid targets and throw ArgumentOutOfRangeException. Each helper
		/// returns false and leaves the value unchanged when it cannot convert.
		/// </summary>
		public bool TryConvert(CultureInfo culture, ValueType desiredType)
		{
			switch (desiredType)
			{
				case ValueType.Boolean:
					return TryConvertToBoolean(culture);
				case ValueType.DateTime:
					return TryConvertToDateTime(culture);
				case ValueType.Number:
					return TryConvertToNumber(culture);
				case ValueType.String:
					return TryConvertToString(culture);
				default:
					throw new ArgumentOutOfRangeException("desiredType");
			}
		}

		public bool TryConvertToString(CultureInfo culture)
		{
			switch (mType)
			{
				case ValueType.Boolean:
					Assign(GlobalizationUtil.ConvertToString(mValueBoolean));
					return true;
				case ValueType.DateTime:
					// A date becomes the text of its OLE Automation number, so DATE_ONE is
					// formatted as the number 1 in the given culture.
					Assign(GlobalizationUtil.ConvertToString(mValueDateTime.ToOADate(), culture));
					return true;
				case ValueType.Number:
					Assign(GlobalizationUtil.ConvertToString(mValueNumber, culture));
					return true;
				case ValueType.String:
					return true;
				case ValueType.Empty:
					Assign(string.Empty);
					return true;
			}

			return false;
		}

		public bool TryConvertToNumber(CultureInfo culture)
		{
			switch (mType)
			{
				case ValueType.Boolean:
					Assign(mValueBoolean ? 1.0 : 0.0);
					return true;
				case ValueType.DateTime:
					Assign(mValueDateTime.ToOADate());
					return true;
				case ValueType.Number:
					return true;
				case ValueType.String:
					{
						double dblTmp;
						if (GlobalizationUtil.TryParse(mValueString, culture, out dblTmp))
						{
							Assign(dblTmp);
							return true;
						}

						// Text that does not parse as a number is tried as a date and stored as
						// its OLE Automation number.
						DateTime datTmp;
						if (GlobalizationUtil.TryParse(mValueString, culture, out datTmp))
						{
							Assign(datTmp.ToOADate());
							return true;
						}

						return false;
					}
				case ValueType.Empty:
					Assign(0.0);
					return true;
			}

			return false;
		}

		public bool TryConvertToBoolean(CultureInfo culture)
		{
			switch (mType)
			{
				case ValueType.Boolean:
					return true;
				case ValueType.DateTime:
					// Only date zero maps to false; any other date is true.
					Assign(mValueDateTime == DATE_ZERO ? false : true);
					return true;
				case ValueType.Number:
					// Any nonzero number, for example 2.5 or -1, becomes true.
					Assign(mValueNumber == 0.0 ? false : true);
					return true;
				case ValueType.String:
					{
						bool blnTmp;
						if (GlobalizationUtil.TryParse(mValueString, culture, out blnTmp))
						{
							Assign(blnTmp);
							return true;
						}

						return false;
					}
				case ValueType.Empty:
					Assign(false);
					return true;
			}

			return false;
		}

		public bool TryConvertToDateTime(CultureInfo culture)
		{
			switch (mType)
			{
				case ValueType.Boolean:
					// Maps true and false to date one and date zero, matching the 1.0 and 0.0 that
					// TryConvertToNumber gives for booleans.
					Assign(mValueBoolean ? DATE_ONE : DATE_ZERO);
					return true;
				case ValueType.DateTime:
					return true;
				case ValueType.Number:
					Assign(DateTime.FromOADate(mValueNumber));
					return true;
				case ValueType.String:
					{
						DateTime datTmp;
						if (GlobalizationUtil.TryParse(mValueString, culture, out datTmp))
						{
							Assign(datTmp);
							return true;
						}

						return false;
					}
				case ValueType.Empty:
					Assign(DATE_ZERO);
					return true;
			}

			return false;
		}

		/// <summary>
		/// Only the tag is reset. The old field values stay in place, but GetValue no longer reads
		/// them.
		/// </summary>
		public void Clear()
		{
			mType = ValueType.Empty;
		}

		public void Assign(ErrorType value)
		{
			mErrorType = value;
			mType = ValueType.Error;
		}

		public void Assign(string value)
		{
			mValueString = value;
			mType = ValueType.String;
		}

		public void Assign(double value)
		{
			mValueNumber = value;
			mType = ValueType.Number;
		}

		public void Assign(DateTime value)
		{
			mValueDateTime = value;
			mType = ValueType.DateTime;
		}

		public void Assign(bool value)
		{
			mValueBoolean = value;
			mType = ValueType.Boolean;
		}

		/// <summary>
		/// Copies every field, not just the current one, so the copy matches the source field for
		/// field. The copy constructor and Clone both rely on this.
		/// </summary>
		public void Assign(Value value)
		{
			mType = value.mType;
			mErrorType = value.mErrorType;
			mValueBoolean = value.mValueBoolean;
			mValueString = value.mValueString;
			mValueNumber = value.mValueNumber;
			mValueDateTime = value.mValueDateTime;
		}

		#region ICloneable Members

		/// <summary>
		/// Returns a separate Value, so later Assign or conversion calls on either instance do not
		/// affect the other.
		/// </summary>
		public Value Clone()
		{
			return new Value(this);
		}

		object ICloneable.Clone()
		{
			return this.Clone();
		}

		#endregion
	}
}
