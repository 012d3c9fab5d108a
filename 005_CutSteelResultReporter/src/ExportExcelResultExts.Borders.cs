/*
 * Draws continuous borders on the outer and inner edges of an Excel range, then widens each of its
 * columns by five.
 */
using System.Collections;
using Microsoft.Office.Interop.Excel;

namespace CutSteelResultReporter
{
	internal static partial class ExportExcelResultExts
	{
		public static void BorderAll(dynamic rgall)
		{
			dynamic borders = rgall.Borders;
			borders.Item[XlBordersIndex.xlEdgeTop].LineStyle = XlLineStyle.xlContinuous;
			borders.Item[XlBordersIndex.xlEdgeBottom].LineStyle = XlLineStyle.xlContinuous;
			borders.Item[XlBordersIndex.xlEdgeLeft].LineStyle = XlLineStyle.xlContinuous;
			borders.Item[XlBordersIndex.xlEdgeRight].LineStyle = XlLineStyle.xlContinuous;
			// The inside edges give the grid between cells; outer edges alone only frame the
			// range.
			borders.Item[XlBordersIndex.xlInsideHorizontal].LineStyle = XlLineStyle.xlContinuous;
			borders.Item[XlBordersIndex.xlInsideVertical].LineStyle = XlLineStyle.xlContinuous;
			// Each column's current width grows by 5, so repeated calls keep widening it.
			foreach (dynamic item in (IEnumerable)rgall.Columns)
				item.Columns.ColumnWidth = item.Columns.ColumnWidth + 5;
		}
	}
}
