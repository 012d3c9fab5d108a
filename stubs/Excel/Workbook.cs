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

        /// <summary>Opens a workbook file; it becomes the active one.</summary>
        public Workbook Open(string Filename, object UpdateLinks = null, object ReadOnly = null, object Format = null, object Password = null,
            object WriteResPassword = null, object IgnoreReadOnlyRecommended = null, object Origin = null, object Delimiter = null,
            object Editable = null, object Notify = null, object Converter = null, object AddToMru = null, object Local = null, object CorruptLoad = null)
        {
            var wb = new Workbook(app, new XLWorkbook(new MemoryStream(File.ReadAllBytes(Filename))), Path.GetFileName(Filename)) { FullName = Path.GetFullPath(Filename) };
            wb.ActiveSheet = new Worksheet(wb, wb.Book.Worksheet(1));
            items.Add(wb);
            app.ActiveWorkbook = wb;
            return wb;
        }

        /// <summary>Closes every workbook, unsaved.</summary>
        public void Close()
        {
            while (items.Count > 0) items[items.Count - 1].Close();
        }

        internal void Remove(Workbook wb)
        {
            items.Remove(wb);
            if (app.ActiveWorkbook == wb) app.ActiveWorkbook = items.Count == 0 ? null : items[items.Count - 1];
        }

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
        /// <summary>The workbook that holds a ClosedXML workbook, for a range's Parent.</summary>
        internal static readonly System.Runtime.CompilerServices.ConditionalWeakTable<XLWorkbook, Workbook> Of =
            new System.Runtime.CompilerServices.ConditionalWeakTable<XLWorkbook, Workbook>();

        internal Workbook(Application app, XLWorkbook book, string name)
        {
            Application = app;
            Book = book;
            Name = name;
            FullName = name;
            Worksheets = new Sheets(this);
            Of.Add(book, this);
        }

        public Application Application { get; }
        public string Name { get; private set; }
        public string FullName { get; internal set; }
        public Sheets Worksheets { get; }
        public Sheets Sheets => Worksheets;

        public void Save() => Show();

        public void SaveAs(object Filename)
        {
            FullName = Path.GetFullPath(System.Convert.ToString(Filename));
            Name = Path.GetFileName(FullName);
            Write();
        }

        /// <summary>Closes the workbook, saving it first when SaveChanges is true.</summary>
        public void Close(object SaveChanges = null, object Filename = null)
        {
            if (SaveChanges != null && System.Convert.ToBoolean(SaveChanges)) Show();
            Application.Workbooks.Remove(this);
        }

        /// <summary>
        /// The workbook's file always holds an xlsx workbook, also under an .xls name. The stream stays open:
        /// ClosedXML reads the last one it saved to when it saves again.
        /// </summary>
        private void Write()
        {
            var ms = new MemoryStream();
            Book.SaveAs(ms);
            File.WriteAllBytes(FullName, ms.ToArray());
        }

        /// <summary>Writes the workbook to its file; an unsaved one goes to the temp folder under its name.</summary>
        internal string Show()
        {
            if (!Path.IsPathRooted(FullName)) FullName = Path.Combine(Path.GetTempPath(), Name + ".xlsx");
            Write();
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

        /// <summary>A new sheet, Sheet2, Sheet3..., before Before or after After (else before the active one); it becomes active.</summary>
        public Worksheet Add(object Before = null, object After = null, object Count = null, object Type = null)
        {
            int position = Before is Worksheet b ? b.Sheet.Position : After is Worksheet a ? a.Sheet.Position + 1
                : wb.ActiveSheet?.Sheet.Position ?? 1;
            int n = wb.Book.Worksheets.Count + 1;
            while (wb.Book.Worksheets.Contains("Sheet" + n)) n++;
            var ws = new Worksheet(wb, wb.Book.AddWorksheet("Sheet" + n, position));
            ws.Activate();
            return ws;
        }

        public IEnumerator GetEnumerator()
        {
            foreach (var ws in wb.Book.Worksheets) yield return new Worksheet(wb, ws);
        }
    }
}
