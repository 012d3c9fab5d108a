// Plain stand-in for Excel's Workbooks, Workbook and Sheets (Excel can't be had here), over ClosedXML workbooks.
using System.Collections;
using System.Collections.Generic;
using System.IO;
using ClosedXML.Excel;

namespace Microsoft.Office.Interop.Excel
{
    public partial class Workbooks : IEnumerable
    {
        private readonly Application app;
        private readonly List<Workbook> items = new List<Workbook>();
        private static int made;
        internal Workbooks(Application app) => this.app = app;

        public int Count => items.Count;
        public Workbook this[object index] => items[System.Convert.ToInt32(index) - 1];
        public IEnumerator GetEnumerator() => items.GetEnumerator();

        /// <summary>A new workbook with one sheet, "Sheet1", named Book1, Book2... in the order they are made.</summary>
        public Workbook Add(object Template = null)
        {
            var wb = new Workbook(app, new XLWorkbook(), "Book" + ++made);
            wb.ActiveSheet = new Worksheet(wb, wb.Book.AddWorksheet("Sheet1"));
            items.Add(wb);
            app.ActiveWorkbook = wb;
            return wb;
        }
    }

    public partial class Workbook
    {
        internal readonly XLWorkbook Book;
        internal Worksheet ActiveSheet;

        internal Workbook(Application app, XLWorkbook book, string name)
        {
            Application = app;
            Book = book;
            Name = name;
            FullName = name;
            Worksheets = new Sheets(this);
        }

        public Application Application { get; }
        public string Name { get; private set; }
        public string FullName { get; private set; }
        public Sheets Worksheets { get; }
        public Sheets Sheets => Worksheets;

        /// <summary>Writes the workbook to its file; an unsaved one goes to the temp folder under its name.</summary>
        internal string Show()
        {
            if (!Path.IsPathRooted(FullName)) FullName = Path.Combine(Path.GetTempPath(), Name + ".xlsx");
            Book.SaveAs(FullName);
            return FullName;
        }
    }

    public partial class Sheets : IEnumerable
    {
        private readonly Workbook wb;
        internal Sheets(Workbook wb) => this.wb = wb;

        public int Count => wb.Book.Worksheets.Count;

        /// <summary>By position from 1, or by name.</summary>
        public object this[object index] => new Worksheet(wb,
            index is string name ? wb.Book.Worksheet(name) : wb.Book.Worksheet(System.Convert.ToInt32(index)));

        public IEnumerator GetEnumerator()
        {
            foreach (var ws in wb.Book.Worksheets) yield return new Worksheet(wb, ws);
        }
    }
}
