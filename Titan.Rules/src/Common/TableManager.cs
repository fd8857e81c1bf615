/*
 * Keeps a registry of DataTables keyed by name, with names matched case-insensitively by ordinal
 * comparison.
 */
using System;
using System.Collections.Generic;
using System.Data;


namespace Titan.Rules.Common
{
	public class TableManager
	{
		//--------------------------------------------------------------------
		// FIELDS
		//--------------------------------------------------------------------

		private Dictionary<string, DataTable> mTables = new Dictionary<string, DataTable>( StringComparer.OrdinalIgnoreCase );

		//--------------------------------------------------------------------
		// INTERFACE
		//--------------------------------------------------------------------

		public void AddTable(string name, DataTable table)
		{
			if (name == null) throw new ArgumentNullException("name");
			if (table == null) throw new ArgumentNullException("table");

			// Dictionary.Add throws on a duplicate name, including one that differs only in case,
			// so an existing name must be removed before it is reused.
			mTables.Add(name, table);
		}

		public DataTable GetTable(string name)
		{
			DataTable table;

			if (mTables.TryGetValue(name, out table))
				return table;
			return null;
		}

		public bool RemoveTable(string name)
		{
			return mTables.Remove(name);
		}
	}
}
