/*
 * Adds typed columns to a DataTable, folding a prompt and an optional expression into the column
 * caption.
 */
using System;
using System.Data;
using System.Linq;

namespace lorlaVik.Windows.Forms
{
	public static class DataTableExtensions
	{
		public static DataColumn AddNewColumn(this DataTable table, string name, string prompt = null, string expression = null, Type type = null)
		{
			// Repeated calls with the same name return the existing column unchanged.
			if (!table.Columns.Contains(name)) table.Columns.Add(DataTableExtensions.NewColumn(name, prompt, expression, type));
			return table.Columns[name];
		}

		public static DataColumn NewColumn(string name, string prompt = null, string expression = null, Type type = null)
		{
			var c = new DataColumn(name);
			c.DataType = type == null ? Type.GetType("System.String") : type;
			// For example, name Len with prompt Length gives "Length?A*2" for expression A*2, but
			// "Length?" for Len*2, because expressions mentioning the column name are dropped.
			c.Caption = (prompt ?? name) + "?" + (expression != null && !expression.Contains(name) ? expression : "");
			return c;
		}
	}
}
