/*
 * A WPF control for wall settings in the active AutoCAD drawing, built like BK_DoorProperties
 * except that width comes from the txt_w text box. Family name, level and their lists are
 * dependency properties bound through a DataContext set to the control, and Import_Excel fills
 * them from Sheet1 and Sheet2 of a chosen workbook. Click_Family re-reads Sheet1 from the stored
 * path to fill the width for the chosen family. btn_CapNhat redraws selected walls, btn_SelPL
 * calls ThuVien.AddMline, and btn_Draw queues the TS3 command.
 */
using System.Collections.Generic;
using System.Data;
using System.Windows;
using System.Windows.Controls;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Application = Autodesk.AutoCAD.ApplicationServices.Core.Application;

namespace GalleRia
{
    public partial class BK_Properties : UserControl
    {
        // Dependency properties
        public static readonly DependencyProperty ParameterProperty =
            DependencyProperty.Register("Familyname", typeof(string), typeof(BK_Properties));

        public static readonly DependencyProperty Lst_ParameterProperty =
            DependencyProperty.Register("Lst_Familyname", typeof(List<string>), typeof(BK_Properties));

        public static readonly DependencyProperty LevelProperty =
            DependencyProperty.Register("Level", typeof(string), typeof(BK_Properties));

        public static readonly DependencyProperty Lst_LevelProperty =
            DependencyProperty.Register("Lst_Level", typeof(List<string>), typeof(BK_Properties));

        // Properties
        public string Familyname
        {
            get => GetValue(ParameterProperty) as string;
            set => SetValue(ParameterProperty, value);
        }

        public List<string> Lst_Familyname
        {
            get => GetValue(Lst_ParameterProperty) as List<string>;
            set => SetValue(Lst_ParameterProperty, value);
        }

        public string Level
        {
            get => GetValue(LevelProperty) as string;
            set => SetValue(LevelProperty, value);
        }

        public List<string> Lst_Level
        {
            get => GetValue(Lst_LevelProperty) as List<string>;
            set => SetValue(Lst_LevelProperty, value);
        }

        /// <summary>
        /// Path of the last imported workbook; Click_Family reads it again, so a workbook must be
        /// imported before a family is chosen.
        /// </summary>
        public string filename { get; set; }
        public string width { get; set; }

        // Constructor
        public BK_Properties()
        {
            InitializeComponent();
            // Pointing DataContext at the control lets the XAML bind straight to its own
            // dependency properties.
            this.DataContext = this;
        }

        private void btn_CapNhat(object sender, RoutedEventArgs e)
        {
            Document doc = Application.DocumentManager.MdiActiveDocument;
            Editor ed = doc.Editor;
            Database db = doc.Database;
            using ( doc.LockDocument() )
            {
                double db_w = lorlaVik.Maths.CDouble(txt_w.Text, 1000);
                // A width of 250 gives style "W250" with 125 as its second argument.
                ObjectId MLID = ThuVien.Createmlinestyle("W"+ db_w, db_w/2);
                // Define where to look for MLINE entities
                TypedValue[] typedValue = new TypedValue[]
                {
                    new TypedValue((int)DxfCode.Start, "MLINE"),
                    new TypedValue((int)DxfCode.LayoutName, "Model")
                };
                // Apply the filter to our SelectionFilter object
                SelectionFilter selectFilter = new SelectionFilter(typedValue);
                // Request for objects to be selected in the drawing area
                PromptSelectionResult selRes = ed.GetSelection(selectFilter);
                // If the prompt status is OK, objects were selected
                if(selRes.Status == PromptStatus.OK)
                { 
                    using ( Transaction tr = db.TransactionManager.StartTransaction() )
                    {
                        // Every selected wall is handled in one transaction, which commits after
                        // the loop.
                        foreach ( ObjectId MlineId in selRes.Value.GetObjectIds() )
                        {
                            DBObject acEnt = tr.GetObject(MlineId, OpenMode.ForWrite);
                            Mline mLine = acEnt as Mline;
                            // MLINEs without a "WallInf" xrecord are skipped and reported.
                            var wallzz = ThuVien.GetXrecord(MlineId, "WallInf");
                            if(wallzz==null)
                            {
                                ed.WriteMessage("\nNone xrecord");
                                continue;
                            }
                            var Wallpoints = new List<Autodesk.AutoCAD.Geometry.Point3d>();
                            for ( int i = 0 ; i < mLine.NumberOfVertices ; i++ )
                            {
                                Wallpoints.Add(mLine.VertexAt(i));
                            }
                            var tm = ThuVien.DrawMlineList(doc, Wallpoints, MLID);
                            ThuVien.CapNhat_OBJ(
                                tm.Id,
                                Familyname,
                                Level,
                                lorlaVik.Maths.ToDouble(txt_h.Text,0),
                                lorlaVik.Maths.ToDouble(txt_w.Text, 0));
                            ed.WriteMessage("\nUpdate Done");
                            // The original is erased only after its replacement is drawn and
                            // updated.
                            mLine.Erase();
                        }


                        tr.Commit();
                    }
                }
            }

        }
        private void btn_Draw(object sender, RoutedEventArgs e)
        {
            Document document = Application.DocumentManager.MdiActiveDocument;
            if ( document != null )
            {
                // The trailing space acts as Enter, and the command is queued to run after this
                // handler returns, with no document activation and with echo on.
                document.SendStringToExecute("TS3 ", false, false, true);
            }
        }
        private void btn_SelPL(object sender, RoutedEventArgs e)
        {
            try
            {
                // Height and width both come from the text boxes, each converted with 0 as the
                // second argument.
                ThuVien.AddMline(Familyname, Level, lorlaVik.Maths.ToDouble(txt_h.Text, 0), lorlaVik.Maths.ToDouble(txt_w.Text, 0));
            }
            catch
            {

            }

        }
        private void Sel_Fam(object sender, RoutedEventArgs e)
        {

        }
        private void Sel_LV(object sender, RoutedEventArgs e)
        {

        }
        private void Sel_Height(object sender, RoutedEventArgs e)
        {

        }
        private void Sel_Width(object sender, RoutedEventArgs e)
        {

        }
        private void Export_Excel(object sender, RoutedEventArgs e)
        {

        }
        private void Import_Excel(object sender, RoutedEventArgs e)
        {
            var dlg = new Microsoft.Win32.OpenFileDialog { Filter = "Excel files (*.xlsx;*.xls)|*.xlsx;*.xls" };
            if ( dlg.ShowDialog() != true )
            {
                return;
            }
            filename = dlg.FileName;
            List<string> str1 = new List<string>();
            List<string> str2 = new List<string>();
            // Only column 0 of each row is kept: Sheet1 rows become families and Sheet2 rows
            // become levels.
            DataRowCollection row1 = ThuVien.ReadExcel_API(filename, "Sheet1").Rows;
            DataRowCollection row2 = ThuVien.ReadExcel_API(filename, "Sheet2").Rows;
            foreach ( DataRow row in row1 )
            {
                str1.Add(row[0].ToString());
            }
            foreach ( DataRow row in row2 )
            {
                str2.Add(row[0].ToString());
            }
            Lst_Familyname = str1;
            // The first entry is preselected; an empty sheet makes str1[0] or str2[0] throw
            // ArgumentOutOfRangeException.
            Familyname = str1[0];
            Lst_Level = str2;
            Level = str2[0];
        }
        private void Click_Family(object sender, SelectionChangedEventArgs e)
        {
            // The sheet is read again on every selection change. The first row whose column 0
            // equals Familyname copies its column 2 into txt_w; if no row matches, txt_w is left
            // as it was.
            DataRowCollection row1 = ThuVien.ReadExcel_API(filename, "Sheet1").Rows;
            foreach ( DataRow row in row1 )
            {
                if ( row[0].ToString() == Familyname )
                {
                    txt_w.Text = row[2].ToString();
                    break;
                }
            }

        }
    }
}
