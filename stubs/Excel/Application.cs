// Plain stand-in for Excel's Application (Excel can't be had here). CreateObject("Excel.Application") finds it by
// its ProgId; the workbooks it holds are ClosedXML workbooks, written to real files when the application is shown.
using System;
using System.Runtime.InteropServices;

namespace Microsoft.Office.Interop.Excel
{
    [ProgId("Excel.Application")]
    public partial class Application
    {
        /// <summary>The application this process started last, as the running-object lookup finds it.</summary>
        public static Application Running { get; private set; }

        public Application()
        {
            Workbooks = new Workbooks(this);
            Running = this;
        }

        public Workbooks Workbooks { get; }
        public Workbook ActiveWorkbook { get; internal set; }
        public Worksheet ActiveSheet => ActiveWorkbook?.ActiveSheet;
        public Sheets Worksheets => ActiveWorkbook?.Worksheets;
        public string Caption { get; set; } = "Excel";
        public bool ScreenUpdating { get; set; } = true;
        public bool DisplayAlerts { get; set; } = true;

        private bool visible;
        /// <summary>Showing the application writes each workbook to its file, where the user opens it.</summary>
        public bool Visible
        {
            get => visible;
            set
            {
                visible = value;
                if (value)
                    foreach (Workbook wb in Workbooks)
                        Console.WriteLine("Excel: " + wb.Show());
            }
        }

        /// <summary>Ends the application: its workbooks close unsaved, and it is no longer the running one.</summary>
        public void Quit()
        {
            while (Workbooks.Count > 0) Workbooks[1].Close();
            if (Running == this) Running = null;
        }

        /// <summary>
        /// Type 8 asks for a range: the address (such as A1:D9 or Sheet1!A1:D9) is read from standard input.
        /// An empty answer is a cancel, which gives false.
        /// </summary>
        public object InputBox(string Prompt, object Title = null, object Default = null, object Left = null, object Top = null,
            object HelpFile = null, object HelpContextID = null, object Type = null)
        {
            Console.WriteLine(Prompt);
            string answer = Console.ReadLine()?.Trim();
            if (string.IsNullOrEmpty(answer)) return false;
            if (Convert.ToInt32(Type ?? 2) != 8) return answer;
            int bang = answer.LastIndexOf('!');
            Worksheet ws = bang < 0 ? ActiveSheet : (Worksheet)ActiveWorkbook.Worksheets[answer.Substring(0, bang).Trim('\'')];
            return ws.Range[answer.Substring(bang + 1)];
        }
    }
}
