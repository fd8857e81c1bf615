using System;
using System.Collections.Generic;
using System.Data;
using System.Text;
using System.Text.RegularExpressions;
using Titan.Rules.Execution;

namespace Titan.Rules.Common
{
	/// <summary>
	/// Spreadsheet-style functions over tables held by a TableManager. Lookup failures return
	/// string.Empty or ErrorType.ArgumentException rather than throwing, so rule expressions keep
	/// evaluating.
	/// </summary>
	public class TableFunctions
	{
		//--------------------------------------------------------------------
		// FIELDS
		//--------------------------------------------------------------------

		private TableManager mManager = null;

		//--------------------------------------------------------------------
		// CONSTRUCTION
		//--------------------------------------------------------------------

		public TableFunctions(TableManager manager)
		{
			// Every function dereferences the manager, so it is required up front rather than
			// checked on each call.
			if (manager == null) throw new ArgumentNullException("manager");
			mManager = manager;
		}

		//--------------------------------------------------------------------
		// CORE FUNCTIONS
		//--------------------------------------------------------------------

		/// <summary>
		/// Performs the VLOOKUP core routine on a specific DataTable
		/// </summary>
		/// <param name="lookupValue">
		/// Value to lookup. This object can only be of the value types bool, double, DateTime, or string.
		/// </param>
		/// <param name="tableName">
		/// Name of DataTable to query
		/// </param>
		/// <param name="columnIndex">
		/// 1-based index of requested column. Passing 0 will result in an error.
		/// </param>
		/// <returns>
		/// Value of lookup. If lookupValue is of an unrecognized type, string.Empty will be returned.
		/// </returns>
		public object VLookup(object lookupValue, string tableName, double columnIndex)
		{
			return VLookup(lookupValue, tableName, columnIndex, true);
		}
		/// <summary>
		/// Performs the VLOOKUP core routine on a specific DataTable
		/// </summary>
		/// <param name="lookupValue">
		/// Value to lookup. This object can only be of the value types bool, double, DateTime, or string.
		/// </param>
		/// <param name="tableName">
		/// Name of DataTable to query
		/// </param>
		/// <param name="columnIndex">
		/// 1-based index of requested column. Passing 0 will result in an error.
		/// </param>
		/// <param name="closestMatch">
		/// true to return the value of the closest matching row when no exact match is found.
		/// Otherwise false.
		/// </param>
		/// <returns>
		/// Value of lookup. If lookupValue is of an unrecognized type, string.Empty will be returned.
		/// </returns>
		public object VLookup(object lookupValue, string tableName, double columnIndex, bool closestMatch)
		{
			return DWVLookup(lookupValue, tableName, 1, columnIndex, closestMatch);
		}

		/// <summary>
		/// Performs the VLOOKUP core routine on a specific DataTable using a custom key column
		/// </summary>
		/// <param name="lookupValue">
		/// Value to lookup. This object can only be of the value types bool, double, DateTime, or string.
		/// </param>
		/// <param name="tableName">
		/// Name of DataTable to query
		/// </param>
		/// <param name="lookupColumnIndex">
		/// 1-based index of lookup column. This column is examined for lookupValue.
		/// </param>
		/// <param name="columnIndex">
		/// 1-based index of requested column. Passing 0 will result in an error.
		/// </param>
		/// <returns>
		/// Value of lookup. If lookupValue is of an unrecognized type, string.Empty will be returned.
		/// </returns>
		public object DWVLookup(object lookupValue, string tableName, double lookupColumnIndex, double columnIndex)
		{
			return DWVLookup(lookupValue, tableName, lookupColumnIndex, columnIndex, true);
		}

		/// <summary>
		/// Performs the VLOOKUP core routine on a specific DataTable using a custom key column
		/// </summary>
		/// <param name="lookupValue">
		/// Value to lookup. This object can only be of the value types bool, double, DateTime, or string.
		/// </param>
		/// <param name="tableName">
		/// Name of DataTable to query
		/// </param>
		/// <param name="lookupIndex">
		/// 1-based index of lookup column. This column is examined for lookupValue.
		/// </param>
		/// <param name="columnIndex">
		/// 1-based index of requested column. Passing 0 will result in an error.
		/// </param>
		/// <param name="closestMatch">
		/// true to return the value of the closest matching row when no exact match is found.
		/// Otherwise false.
		/// </param>
		/// <returns>
		/// Value of lookup. If lookupValue is of an unrecognized type, string.Empty will be returned.
		/// </returns>
		public object DWVLookup(object lookupValue, string tableName, double lookupIndex, double columnIndex, bool closestMatch)
		{

			// Lookup the value in the appropriate DataTable
			int colIndex = (int)Math.Truncate(columnIndex) - 1;
			// Both indexes arrive 1-based as doubles and are truncated toward zero, so 2.9 selects
			// the second column (index 1) and 0.5 becomes -1 and is rejected below.
			int lookupColumnIndex = (int)Math.Truncate(lookupIndex) - 1;
			DataTable table = mManager.GetTable(tableName);
			if (table == null)
			{
				// Error: Invalid DataTable
				return string.Empty;
			}

			// Verify that the column index is valid
			if (colIndex < 0 || colIndex >= table.Columns.Count || table.Columns.Count == 0)
			{
				// Error: Invalid column index
				return string.Empty;
			}

			// Verify that the lookup column index is valid
			if (lookupColumnIndex < 0 || lookupColumnIndex >= table.Columns.Count)
			{
				// Error: Invalid column index
				return string.Empty;
			}

			// Perform the processing
			if (lookupValue is bool)
				return VLookupBoolean((bool)lookupValue, table, lookupColumnIndex, colIndex, closestMatch);
			else if (lookupValue is double)
				return VLookupDouble((double)lookupValue, table, lookupColumnIndex, colIndex, closestMatch);
			else if (lookupValue is DateTime)
				return VLookupDateTime((DateTime)lookupValue, table, lookupColumnIndex, colIndex, closestMatch);
			else if (lookupValue is string)
				return VLookupString((string)lookupValue, table, lookupColumnIndex, colIndex, closestMatch);
			else
				return string.Empty;
		}
		/// <summary>
		/// Numeric lookup. Date keys are compared as OLE Automation day numbers, numeric strings
		/// are parsed, and any other key type is skipped. The first exact match wins; otherwise the
		/// row with the smallest absolute difference wins, and on ties the earliest such row is
		/// kept.
		/// </summary>
		private object VLookupDouble(double lookupValueNative, DataTable table, int lookupColumnIndex, int actualColumnIndex, bool closestMatch)
		{
			DataRow closest = null;
			double diff = double.MaxValue;

			// Loop through the target DataTable's rows
			foreach (DataRow row in table.Rows)
			{
				// Lookup the value for the key column
				object o = row[lookupColumnIndex];
				double actualKeyValue;
				// DateTime keys become OA dates so a numeric lookup value such as 45000 can match
				// a date cell.
				if (o is DateTime)
				{
					actualKeyValue = ((DateTime)o).ToOADate();
				}
				else if (o is string)
				{
					if (!double.TryParse((string)o, out actualKeyValue))
						continue;
				}
				else if (o is double)
				{
					actualKeyValue = (double)o;
				}
				else if (o is int)
				{
					actualKeyValue = (int)o;
				}
				else
					continue;

				// Compare
				if (actualKeyValue == lookupValueNative)
					return row[actualColumnIndex];
				else if (closestMatch)
				{
					// With keys 10 and 14 and a lookup of 13, the differences are 3 and 1, so the
					// row keyed 14 is chosen.
					double currentDiff = Math.Abs(actualKeyValue - lookupValueNative);
					// Strict less-than keeps the earlier row when two keys are equally distant.
					if (currentDiff < diff)
					{
						// Currently closest
						diff = currentDiff;
						closest = row;
					}
				}
			}

			// Not found
			if (closestMatch && (closest != null))
				return closest[actualColumnIndex];
			else
				return ErrorType.ArgumentException;
		}
		/// <summary>
		/// Date lookup, mirroring VLookupDouble. Numeric keys are read as OA dates, and the closest
		/// row is chosen by absolute time span.
		/// </summary>
		private object VLookupDateTime(DateTime lookupValueNative, DataTable table, int lookupColumnIndex, int actualColumnIndex, bool closestMatch)
		{
			DataRow closest = null;
			TimeSpan diff = TimeSpan.MaxValue;

			// Loop through the target DataTable's rows
			foreach (DataRow row in table.Rows)
			{
				// Lookup the value for the key column
				object o = row[lookupColumnIndex];
				DateTime actualKeyValue;
				if (o is DateTime)
				{
					actualKeyValue = (DateTime)o;
				}
				else if (o is string)
				{
					if (!DateTime.TryParse((string)o, out actualKeyValue))
						continue;
				}
				else if (o is double)
				{
					actualKeyValue = DateTime.FromOADate((double)o);
				}
				else if (o is int)
				{
					actualKeyValue = DateTime.FromOADate((int)o);
				}
				else
					continue;

				// Compare
				if (actualKeyValue == lookupValueNative)
					return row[actualColumnIndex];
				else if (closestMatch)
				{
					// Subtracting the smaller date from the larger gives a non-negative span,
					// which is needed for the less-than comparison with the running minimum.
					TimeSpan currentDiff = actualKeyValue > lookupValueNative ? actualKeyValue.Subtract(lookupValueNative) : lookupValueNative.Subtract(actualKeyValue);
					if (currentDiff < diff)
					{
						// Currently closest
						diff = currentDiff;
						closest = row;
					}
				}
			}

			// Not found
			if (closestMatch && (closest != null))
				return closest[actualColumnIndex];
			else
				return ErrorType.ArgumentException;
		}
		/// <summary>
		/// Boolean lookup. Numbers and dates are true when nonzero, and only the strings "true" and
		/// "false" are accepted, ignoring case. With closestMatch, the first row holding any
		/// boolean key is returned when no row matches.
		/// </summary>
		private object VLookupBoolean(bool lookupValueNative, DataTable table, int lookupColumnIndex, int actualColumnIndex, bool closestMatch)
		{
			DataRow closest = null;

			// Loop through the target DataTable's rows
			foreach (DataRow row in table.Rows)
			{
				// Lookup the value for the key column
				object o = row[lookupColumnIndex];
				bool actualKeyValue;
				if (o is DateTime)
				{
					// Equates to double
					actualKeyValue = !0.0.Equals(((DateTime)o).ToOADate());
				}
				else if (o is string)
				{
					string s = (string)o;
					if (string.Equals("true", s, StringComparison.OrdinalIgnoreCase))
						actualKeyValue = true;
					else if (string.Equals("false", s, StringComparison.OrdinalIgnoreCase))
						actualKeyValue = false;
					else
						continue;
				}
				else if (o is double)
				{
					actualKeyValue = !0.0.Equals((double)o);
				}
				else if (o is int)
				{
					actualKeyValue = !0.Equals((int)o);
				}
				else
					continue;

				// Compare
				if (actualKeyValue == lookupValueNative)
					return row[actualColumnIndex];
				else if (closestMatch && (closest == null))
				{
					// Return first boolean found
					closest = row;
				}
			}

			// Not found
			if (closestMatch && (closest != null))
				return closest[actualColumnIndex];
			else
				return ErrorType.ArgumentException;
		}
		/// <summary>
		/// String lookup, ignoring case. Null keys are treated as empty. The closest row is the one
		/// sharing the longest common prefix; ties go to the smallest code-point gap at the first
		/// mismatching character after upper-casing.
		/// </summary>
		private object VLookupString(string lookupValueNative, DataTable table, int lookupColumnIndex, int actualColumnIndex, bool closestMatch)
		{
			DataRow closest = null;
			int matchedPrefixLength = 0;
			int characterDiff = int.MaxValue;

			// Loop through the target DataTable's rows
			foreach (DataRow row in table.Rows)
			{
				// Lookup the value for the key column
				object o = row[lookupColumnIndex];
				// Non-string keys are compared through ToString, so numeric cells can match text
				// lookups.
				string s = (o == null) ? string.Empty : o.ToString();

				// Compare strings
				if (string.Equals(s, lookupValueNative, StringComparison.OrdinalIgnoreCase))
				{
					// Found a match
					return row[actualColumnIndex];
				}
				else if (closestMatch && (s.Length > 0) && (lookupValueNative.Length > 0))
				{
					// Check the deviation between this value versus the current 'best' fit
					int minLength = Math.Min(s.Length, lookupValueNative.Length);
					int i;
					for (i = 0; i < minLength; i++)
					{
						string cs = new string(s[i], 1);

						string cl = new string(lookupValueNative[i], 1);

						// Is this letter of the string a match?
						if (!string.Equals(cs, cl, StringComparison.OrdinalIgnoreCase))
							break;
					}
					// When one string is a prefix of the other there is no mismatching character,
					// and int.MaxValue makes such a candidate lose a prefix-length tie against one
					// that has a mismatch.
					int ch = int.MaxValue;
					if(i < minLength)
					{
						// Determine the difference between the character that didn't match up
						char c1 = char.ToUpperInvariant(s[i]);
						char c2 = char.ToUpperInvariant(lookupValueNative[i]);
						// Integer difference between two uppercase characters of the string
						ch = Math.Abs((int)c1 - (int)c2);
					}

					// For the lookup "CAT", "CAR" (prefix 2, gap 2) beats "CUP" (prefix 1). "CAB"
					// also has prefix 2 but a gap of 18, so it loses to "CAR".
					if ((i > matchedPrefixLength) || 
						((i == matchedPrefixLength) && (ch < characterDiff)))
					{
						// Currently closest
						closest = row;
						matchedPrefixLength = i;
						characterDiff = ch;
					}
				}
			}

			// Not found
			if (closestMatch && (closest != null))
				return closest[actualColumnIndex];
			else
				return ErrorType.ArgumentException;
		}
		/// <summary>
		/// Kept only as an alias of ListAll.
		/// </summary>
		[Obsolete("Exists for compatibility with old design masters")]
		public object ListAll2(string tableName, double columnIndex)
		{
			return ListAll(tableName, columnIndex);
		}
		/// <summary>
		/// All headers at a specified index in a DataTable delimited by | characters
		/// </summary>
		/// <param name="tableName">
		/// Name of DataTable to query
		/// </param>
		/// <param name="columnIndex">
		/// 1-based index of requested column. Passing 0 will result in an error.
		/// </param>
		/// <returns>
		/// All headers, in order, delimited by | characters.
		/// </returns>
		public object ListAll(string tableName, double columnIndex)
		{
			// Returns column values joined with '|', in row order.
			return ListAllCore(tableName, columnIndex, EmptyConditionPairArray, false);
		}
		public object ListAllDistinct(string tableName, double columnIndex)
		{
			return ListAllCore(tableName, columnIndex, EmptyConditionPairArray, true);
		}
		public object ListAllConditional(string tableName, double headerIndex, double conditionIndex, string condition)
		{
			// Condition arguments alternate between a 1-based column index (double) and a
			// condition string.
			return ListAllCore(tableName, headerIndex, BuildConditionPairs(new object[] { conditionIndex, condition }), false);
		}
		public object ListAllConditional(string tableName, double headerIndex, double conditionIndex, string condition, params object[] extraConditions)
		{
			List<object> conditions = new List<object>();
			conditions.AddRange(new object[] { conditionIndex, condition });
			conditions.AddRange(extraConditions);

			return ListAllCore(tableName, headerIndex, BuildConditionPairs(conditions.ToArray()), false);
		}
		public object ListAllConditionalDistinct(string tableName, double headerIndex, double conditionIndex, string condition)
		{
			return ListAllCore(tableName, headerIndex, BuildConditionPairs(new object[] { conditionIndex, condition }), true);
		}
		public object ListAllConditionalDistinct(string tableName, double headerIndex, double conditionIndex, string condition, params object[] extraConditions)
		{
			List<object> conditions = new List<object>();
			conditions.AddRange(new object[] { conditionIndex, condition });
			conditions.AddRange(extraConditions);

			return ListAllCore(tableName, headerIndex, BuildConditionPairs(conditions.ToArray()), true);
		}

		static readonly object[] EmptyObjectArray = new object[0];
		static readonly ConditionPair[] EmptyConditionPairArray = new ConditionPair[0] { };

		/// <summary>
		/// Shared worker for the ListAll variants. Row 0 is skipped, so the first row is treated as
		/// a header. Non-string cells are added as null, and string.Join renders them as empty, so
		/// "a||b" can occur.
		/// </summary>
		private object ListAllCore(string tableName, double columnIndex, ConditionPair[] conditionPairs, bool distinct)
		{
			HashSet<string> hashSet = new HashSet<string>();
			List<string> results = new List<string>();

			// Lookup the column in the DataTable specified
			int colIndex = (int)Math.Truncate(columnIndex) - 1;
			DataTable table = mManager.GetTable(tableName);
			if ((table == null) || (colIndex < 0) || (colIndex >= table.Columns.Count))
				return ErrorType.ArgumentException;

			// Loop through all the rows in the table
			for (int i = 1; i < table.Rows.Count; i++)
			{
				DataRow row = table.Rows[i];

				// Do some conditional checking?
				bool passes = true;
				foreach (ConditionPair pair in conditionPairs)
				{
					// The index here is 0-based, already shifted by BuildConditionPairs. An
					// out-of-range condition column aborts the whole listing with an error.
					if ((pair.ConditionIndex >= 0) && (pair.ConditionIndex < row.ItemArray.Length))
					{
						// Check the condition, exit if we already know it doesn't pass
						if (!(pair.Evaluator(row[(int)pair.ConditionIndex])))
						{
							passes = false;
							break;
						}
					}
					else
					{
						// Can't properly check condition
						return ErrorType.ArgumentException;
					}
				}

				// Store the value
				if (passes)
				{
					string s = row[colIndex] as string;
					// With distinct set, only the first occurrence is kept; the comparison is
					// case-sensitive because the HashSet uses the default comparer.
					if (!distinct || hashSet.Add(s))
					{
						results.Add(s);
					}
				}
			}

			// Return a delimited set
			return string.Join("|", results.ToArray());
		}

		/// <summary>
		/// Pairs up (double index, string condition) values. Parsing stops at the first value of
		/// the wrong type, so an odd trailing index is dropped. Pairs whose condition cannot be
		/// turned into a comparator are omitted, which means they are not applied at all.
		/// </summary>
		private ConditionPair[] BuildConditionPairs(object[] values)
		{
			List<ConditionPair> pairs = new List<ConditionPair>();

			ConditionPair currentPair = null;
			foreach (object o in values)
			{
				if (currentPair == null)
				{
					// We need the double to start
					if (o is double)
					{
						currentPair = new ConditionPair();

						// Column index is 1-based in the functions (since that's how they always have been)
						currentPair.ConditionIndex = ((double)o) - 1;
					}
					else
						break;
				}
				else
				{
					// We need the string to wrap up the condition
					if (o is string)
					{
						currentPair.Condition = o as string;
						currentPair.Evaluator = GetComparator(o);

						// Don't include unusable pairs (we don't want to evaluate them, it will fail most likely)
						if (currentPair.Evaluator != null)
							pairs.Add(currentPair);

						currentPair = null;
					}
					else
						break;
				}
			}

			return pairs.ToArray();
		}

		private class ConditionPair
		{
			internal double ConditionIndex { get; set; }
			internal string Condition { get; set; }
			internal EquatorDelegate Evaluator { get; set; } // Comparison. Compares a value in a DataRow to an expected condition.
		}

		private delegate object ConverterDelegate(object value);
		private delegate bool EquatorDelegate(object value);

		/// <summary>
		/// Counts matching cells across every column of every row, including the first row, so one
		/// row can contribute several counts.
		/// </summary>
		public object CountIf(string tableName, object condition)
		{
			// Lookup the column in the DataTable specified
			DataTable table = mManager.GetTable(tableName);
			if (table == null)
				return ErrorType.ArgumentException;

			// Get the comparison delegate to use
			EquatorDelegate comparison = GetComparator(condition); 
			if (comparison == null)
				return ErrorType.ArgumentException;

			// Returned as a double to match the numeric type used throughout the rule functions.
			double retval = 0;

			foreach (DataRow row in table.Rows)
			{
				foreach (object o in row.ItemArray)
				{
					if (comparison(o))
					{
						retval++;
					}
				}
			}

			return retval;
		}

		public object DCount(string tableName, double columnIndex, object condition)
		{
			// Lookup the column in the DataTable specified
			DataTable table = mManager.GetTable(tableName);
			// The 1-based column index is range-checked before it is truncated, so 1.5 is accepted
			// and reads column 1.
			if ((table == null) || (columnIndex < 1) || (columnIndex > table.Columns.Count))
				return ErrorType.ArgumentException;

			// Get the comparison delegate to use
			EquatorDelegate comparison = GetComparator(condition);
			if (comparison == null)
				return ErrorType.ArgumentException;

			double retval = 0;

			foreach (DataRow row in table.Rows)
			{
				if (comparison(row[(int) columnIndex - 1]))
				{
					retval++;
				}
			}

			return retval;
		}

		/// <summary>
		/// Parses a spreadsheet-style criterion such as "&gt;=10", "&lt;&gt;abc" or "a*" into a
		/// predicate. Quotes are stripped. A leading run of =, &lt;, &gt; and whitespace is taken
		/// as the operator, and "=" is used when there is none. The value is tried first as a
		/// number, then as a date, then falls back to string or wildcard matching. Returns null
		/// only for a null condition or an unrecognized operator on a number or date.
		/// </summary>
		private EquatorDelegate GetComparator(object condition)
		{
			EquatorDelegate emptyValueComparator = null;
			EquatorDelegate stringComparator = null;

			if (condition == null)
				return null;

			Predicate<char> isSymbol = delegate(char value) { return ((value == '=') || (value == '>') || (value == '<')); };
			string text = (condition as string) ?? (condition.ToString());
			text = text.Replace("\"", "");

			string conditionOperator = null;
			object conditionValue = null;
			// For "> = 5" the operator becomes "> =", which no numeric branch accepts.
			for (int index = 0; index < text.Length; index++)
			{
				if (!(isSymbol(text[index]) || char.IsWhiteSpace(text[index])))
				{
					conditionValue = text.Substring(index).Trim();

					if (index == 0)
					{
						conditionOperator = "=";
						break;
					}

					conditionOperator = text.Substring(0, index).Trim();
					break;
				}
			}
			if (conditionOperator == null)
				conditionOperator = string.IsNullOrEmpty(text) ? "=" : text;
			if (conditionValue == null)
				conditionValue = "";

			ConverterDelegate converter = delegate(object value) { return value; };
			Predicate<object> validator = delegate(object value) { return true; };

			{
				if (string.IsNullOrEmpty((string)conditionValue))
				{
					if (emptyValueComparator == null)
						emptyValueComparator = delegate(object value) { return CompareStrings(conditionOperator, value as string, conditionValue as string); };
					return emptyValueComparator;
				}
				else if (DoubleValid(conditionValue, true))
				{
					validator = DoubleValid;
					converter = DoubleConvert;
					double comparisonValue = (double)converter(conditionValue);

					if (conditionOperator == "=")
						return delegate(object value) { return validator(value) ? ((double)converter(value) == comparisonValue) : false; };
					else if (conditionOperator == ">")
						return delegate(object value) { return validator(value) ? ((double)converter(value) > comparisonValue) : false; };
					else if (conditionOperator == ">=")
						return delegate(object value) { return validator(value) ? ((double)converter(value) >= comparisonValue) : false; };
					else if (conditionOperator == "<")
						return delegate(object value) { return validator(value) ? ((double)converter(value) < comparisonValue) : false; };
					else if (conditionOperator == "<=")
						return delegate(object value) { return validator(value) ? ((double)converter(value) <= comparisonValue) : false; };
					else if (conditionOperator == "<>")
						return delegate(object value) { return validator(value) ? ((double)converter(value) != comparisonValue) : true; };
				}
				else if (DateValid(conditionValue, true))
				{
					validator = DateValid;
					converter = DateTimeConvert;
					DateTime comparisonValue = (DateTime)converter(conditionValue);

					if (conditionOperator == "=")
						return delegate(object value) { return validator(value) ? ((DateTime)converter(value) == comparisonValue) : false; };
					else if (conditionOperator == ">")
						return delegate(object value) { return validator(value) ? ((DateTime)converter(value) > comparisonValue) : false; };
					else if (conditionOperator == ">=")
						return delegate(object value) { return validator(value) ? ((DateTime)converter(value) >= comparisonValue) : false; };
					else if (conditionOperator == "<")
						return delegate(object value) { return validator(value) ? ((DateTime)converter(value) < comparisonValue) : false; };
					else if (conditionOperator == "<=")
						return delegate(object value) { return validator(value) ? ((DateTime)converter(value) <= comparisonValue) : false; };
					else if (conditionOperator == "<>")
						return delegate(object value) { return validator(value) ? ((DateTime)converter(value) != comparisonValue) : true; };
				}
				else
				{
					if (stringComparator == null)
						stringComparator = delegate(object value) { return CompareStrings(conditionOperator, value as string, conditionValue as string); };
					return stringComparator;
				}
			}
			return null;
		}

		/// <summary>
		/// "=" and "&lt;&gt;" compare ordinally and case-sensitively; "*" and "?" in value2 turn
		/// the comparison into a regular expression match. Ordering operators use a culture-aware
		/// comparison against value2 cut at its first '*'. value2 is assumed not to be null;
		/// GetComparator always passes a string.
		/// </summary>
		private bool CompareStrings(string comparison, string value1, string value2)
		{
			if (comparison == "=" || comparison == "<>")
			{
				bool notEqual = "<>".Equals(comparison);

				// Support wildcards
				if (value2.Contains("?") || value2.Contains("*"))
				{
					StringBuilder pattern = new StringBuilder( );
					bool hasWildcard = false;

					foreach(char c in value2)
					{
						if ('"'.Equals(c))
						{
							pattern.Append( '"' );
						}

						if((hasWildcard) && ('?'.Equals( c ) || '*'.Equals( c )))
						{
							hasWildcard = false;

							// End the capture group
							pattern.Append( ')' );
						}
						if((!hasWildcard) && (!('?'.Equals( c ) || '*'.Equals( c ))))
						{
							hasWildcard = true;

							// Begin the capture group
							pattern.Append( '(' );
						}

						// Add a match to the "character" the wildcard matches (all but the newline just to be safe)
						if(('.'.Equals(c)) || ('['.Equals(c)) || ('\\'.Equals(c)) || ('^'.Equals(c)) || ('$'.Equals(c)) ||
							(','.Equals(c)) || ('|'.Equals(c)) || ('+'.Equals(c)) || ('('.Equals(c)) || (')'.Equals(c)))
							pattern.Append( '\\' );
						if ('?'.Equals(c))
							pattern.Append( '.' );

						// Replace the wildcard
						if ('*'.Equals(c))
							pattern.Append( ".*?" );
						else if (!'?'.Equals(c))
							pattern.Append( c );
					}

					// End the capture group
					if (hasWildcard)
					{
						pattern.Append(')');
					}

					// The pattern is not anchored, so "a*" matches anywhere in value1. XOR with
					// notEqual inverts the result for "<>".
					return new Regex( pattern.ToString() ).IsMatch( value1 ?? "" ) ^ notEqual;
				}

				return string.Equals(value1, value2, StringComparison.Ordinal) ^ notEqual;
			}

			// Only support pattern matching
			value2 = value2.Replace('?', '0');
			int wildCard = value2.IndexOf('*');
			// A bare leading '*' means "any non-empty value". It is handled by the special cases
			// in the switch below.
			if (wildCard == 0)
			{
				value2 = "*";
			}
			else if(wildCard > 0)
			{
				value2 = value2.Substring( 0, wildCard );
			}
			int order = string.Compare( value1, value2, false);

			switch (comparison)
			{
				case ">":
					if (value2 == "*")
						return !string.IsNullOrEmpty(value1);
					return order > 0;
				case ">=":
					if (value2 == "*")
						return !string.IsNullOrEmpty(value1);
					return order >= 0;
				case "<":
					return (value2 !=  "*") && (order < 0);
				case "<=":
					return (value2 != "*") && (order <= 0);
				case "<>":
					if (value2 == "*")
						return string.IsNullOrEmpty(value1);
					return order != 0;
			}

			return false;
		}
		private bool DoubleValid(object value)
		{
			return DoubleValid(value, false);

		}
		private bool DateValid(object value)
		{
			return DateValid(value, false);

		}
		/// <summary>
		/// Strict mode accepts only real numbers; non-strict mode also accepts date strings,
		/// because DoubleConvert can turn those into OA dates. DateValid applies the same rule the
		/// other way round.
		/// </summary>
		private bool DoubleValid(object value, bool strict)
		{
			return
				(value is double) ||
				(value is int) ||
				(value is DateTime) ||
				((double.TryParse(value as string, out double d))) ||
				((!strict) && ((DateTime.TryParse(value as string, out DateTime dt))));
		}
		private bool DateValid(object value, bool strict)
		{
			return
				(value is DateTime) ||
				(value is double) ||
				((DateTime.TryParse(value as string, out DateTime dt))) ||
				((!strict) && (double.TryParse(value as string, out double d)));
		}
		private object DoubleConvert(object value)
		{
			if ((value is double) || (value is int))
			{
				return Convert.ToDouble(value);
			}
			else if (value is DateTime)
			{
				DateTime dt = (DateTime)value;
				return dt.ToOADate();
			}
			else if (double.TryParse(value as string, out double dbl))
			{
				return dbl;
			}
			else
			{
				return DateTime.Parse(value as string).ToOADate();
			}
		}
		private object DateTimeConvert(object value)
		{
			if (value is DateTime)
			{
				return (DateTime)value;
			}
			else if (value is double)
			{
				// FromOADate(0) is 30 Dec 1899, so adding the day count equals FromOADate for the
				// same value.
				DateTime dt = DateTime.FromOADate(0);
				return dt.AddDays((double)value);
			}
			else if (DateTime.TryParse(value as string, out DateTime dt))
			{
				return dt;
			}
			return DateTime.FromOADate(0).AddDays(double.Parse(value as string));
		}

		/// <summary>
		/// Reads a raw cell by 1-based row and column. Unlike ListAllCore, row 1 is the first
		/// DataTable row. Any invalid input yields string.Empty.
		/// </summary>
		public object GetTableValue(string tableName, double rowIndex, double columnIndex)
		{
			// No error for zero index
			if (rowIndex == 0)
				return string.Empty;
			if (columnIndex == 0)
				return string.Empty;

			// Lookup the value in the appropriate DataTable
			int colIndex = (int)Math.Truncate(columnIndex) - 1;
			int rowIdx = (int)Math.Truncate(rowIndex) - 1;
			DataTable table = mManager.GetTable(tableName);
			if (table == null)
			{
				// Error: Invalid DataTable
				return string.Empty;
			}

			// Verify that the column index is valid
			if (colIndex < 0 || colIndex >= table.Columns.Count || table.Columns.Count == 0)
			{
				// Error: Invalid column index
				return string.Empty;
			}

			// Verify that the row index is valid
			if (rowIdx < 0 || rowIdx >= table.Rows.Count || table.Rows.Count == 0)
			{
				// Error: Invalid row index
				return string.Empty;
			}

			DataRow row = table.Rows[rowIdx];
			if (row == null)
			{
				// Error: Row is invalid for some reason
				return string.Empty;
			}

			// RETURN *RAW* DATA CELL VALUE
			return row.ItemArray[colIndex];
		}

		/// <summary>
		/// Sum all of the values in a single DataTable column
		/// </summary>
		/// <param name="tableName">
		/// Name of DataTable to query
		/// </param>
		/// <param name="columnIndex">
		/// 1-based index of requested column. Passing 0 will result in an error.
		/// </param>
		/// <returns>
		/// Sum of all values in the specified DataTable column
		/// </returns>
		public double SumTableColumn(string tableName, double columnIndex)
		{
			// Column 0 and every other invalid input sum to 0 rather than raising an error.
			if (columnIndex == 0)
				return 0;
			int colIndex = (int)Math.Truncate(columnIndex) - 1;

			DataTable table = mManager.GetTable(tableName);
			double sum = 0;

			if (table == null)
				return 0;

			// Verify that the column index is valid
			if (colIndex < 0 || colIndex >= table.Columns.Count || table.Columns.Count == 0)
				return 0;

			foreach (DataRow row in table.Rows)
			{
				// Get cell value for column
				object value = row.ItemArray[colIndex];

				double valueAsDouble;
				// Non-numeric strings, along with cell types other than string, int and double
				// (DBNull, decimal, long), are silently skipped.
				if (value is string)
				{
					// Try to convert the string to a double value
					valueAsDouble = 0;
					if (double.TryParse(value.ToString(), out valueAsDouble))
						sum += valueAsDouble;
				}
				else if ((value is int) || (value is double))
					sum += Convert.ToDouble(value);
			}
			return sum;
		}

		/// <summary>
		/// Returns the corresponding value to an input argument provided as a list of value and result pairs.
		/// </summary>
		/// <param name="input">
		/// The input value.
		/// </param>
		/// <param name="defaultResult">
		/// The default value to return if no match is found.
		/// </param>
		/// <param name="values">
		/// An even number of input - result pairs to use for processing.
		/// </param>
		/// <returns></returns>
		public string ChooseFrom(string input, string defaultResult, params string[] values)
		{
			// An odd-length list is treated as malformed and yields the default result.
			if (values.Length % 2 != 0)
				return defaultResult;
			for (int i = 0; i < values.Length; i += 2)
			{
				// The match is exact and case-sensitive; a null input throws.
				if (input.Equals(values[i]))
					return values[i + 1];
			}
			return defaultResult;
		}


	}
}
