/*
 * A WPF control for door settings in the active AutoCAD drawing. Its four dependency properties
 * (family name, level and the two lists they are chosen from) are bound through a DataContext set
 * to the control itself, and Import_Excel fills them from a workbook. The slider picks a door type
 * and stores a block name, which btn_Draw inserts from a DWG file beside the application and lets
 * the user place with a jig. btn_CapNhat redraws selected walls with the chosen family, level and
 * height, and btn_SelPL passes the same values to ThuVien.AddMline.
 */
using System;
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
    public partial class BK_DoorProperties : UserControl
    {
        // Dependency properties
        public static readonly DependencyProperty ParameterProperty =
            DependencyProperty.Register("Familyname", typeof(string), typeof(BK_DoorProperties));

        /// <summary>
        /// Import_Excel assigns a whole new list each time, because a List&lt;string&gt; raises no
        /// change notifications and bindings would not see items added to an existing list.
        /// </summary>
        public static readonly DependencyProperty Lst_ParameterProperty =
            DependencyProperty.Register("Lst_Familyname", typeof(List<string>), typeof(BK_DoorProperties));

        public static readonly DependencyProperty LevelProperty =
            DependencyProperty.Register("Level", typeof(string), typeof(BK_DoorProperties));

        public static readonly DependencyProperty Lst_LevelProperty =
            DependencyProperty.Register("Lst_Level", typeof(List<string>), typeof(BK_DoorProperties));

        // Properties
        public string Familyname
        {
            // Returns null until a value is set, because the property was registered without a
            // default.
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
        /// Path of the last imported workbook; only Import_Excel sets it.
        /// </summary>
        public string filename { get; set; }
        public string width { get; set; }

        /// <summary>
        /// Block name set by ProgressUpdate; it stays null until the slider first moves, and
        /// btn_Draw then falls back to "PRIROLOR-DOOR".
        /// </summary>
        public string block { get; set; }

        public BK_DoorProperties()
        {
            InitializeComponent();
            // Pointing DataContext at the control lets the XAML bind straight to its own
            // dependency properties.
            this.DataContext = this;
            // Subscribed after InitializeComponent, since Slider1 exists only once the XAML has
            // loaded.
            Slider1.ValueChanged += ProgressUpdate;
        }


        private void btn_CapNhat(object sender, RoutedEventArgs e)
        {
            Document doc = Application.DocumentManager.MdiActiveDocument;
            Editor ed = doc.Editor;
            Database db = doc.Database;
            // The lock is needed to write to the drawing from a control event rather than from a
            // command.
            using ( doc.LockDocument() )
            {
                // The style is named "W" plus the width and gets half the width, so a db_w of 200
                // gives style "W200" with 100.
                double db_w = lorlaVik.Maths.CDouble(200, 0);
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
                    // A single transaction covers every selected wall and commits once, after the
                    // loop.
                    using ( Transaction tr = db.TransactionManager.StartTransaction() )
                    {
                        foreach ( ObjectId MlineId in selRes.Value.GetObjectIds() )
                        {
                            DBObject acEnt = tr.GetObject(MlineId, OpenMode.ForWrite);
                            Mline mLine = acEnt as Mline;
                            // Only MLINEs that carry a "WallInf" xrecord are redrawn; others are
                            // skipped with a message.
                            var wallzz = ThuVien.GetXrecord(MlineId, "WallInf");
                            if(wallzz==null)
                            {
                                ed.WriteMessage("\nNone xrecord");
                                continue;
                            }
                            var Wallpoints = new List<Autodesk.AutoCAD.Geometry.Point3d>();
                            // Vertices are copied in order, so the new MLINE follows the same path
                            // as the old one with the new style.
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
                                lorlaVik.Maths.CDouble(200, 0));
                            ed.WriteMessage("\nUpdate Done");
                            // The old MLINE is erased only after its replacement is drawn and
                            // updated; it was opened ForWrite above, which the erase requires.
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
            Database dwg1 = document.Database;
            string blockName = this.block;
            if ( string.IsNullOrEmpty(this.block) )
            {
                blockName = "PRIROLOR-DOOR";
            }
            string DWG = PrireTia.Defs.DWG;
            string baseDir = AppDomain.CurrentDomain.BaseDirectory;
            string dwgFull = System.IO.Path.Combine(baseDir, DWG);
            string blk_Path = System.IO.Path.GetFullPath(dwgFull);
            // The block definition is brought in before the block table is opened, so the lookup
            // by blockName below can find it.
            ThuVien.InsertBlock(blk_Path, blockName);
            // Insert the block into the database
            using ( document.LockDocument() )
            {
                using ( Transaction tr = dwg1.TransactionManager.StartTransaction() )
                {
                    BlockTable blockTable = tr.GetObject(dwg1.BlockTableId, OpenMode.ForRead) as BlockTable;
                    // Opened ForRead only to obtain the definition's ObjectId for the new
                    // reference.
                    BlockTableRecord btrBlk = tr.GetObject(blockTable[blockName], OpenMode.ForRead) as BlockTableRecord;

                    if ( btrBlk != null )
                    {
                        // The reference starts at the origin, and the jig moves and rotates it; it
                        // is not in the database until it is appended.
                        BlockReference blockReferece = new BlockReference(new Autodesk.AutoCAD.Geometry.Point3d(0, 0, 0), btrBlk.ObjectId);
                        bool test = BlockMovingRotating.Jig(blockReferece);
                        // A true result appends the reference to model space and commits;
                        // otherwise the transaction is aborted and the reference is never added.
                        if ( test )
                        {
                            BlockTableRecord ms = tr.GetObject(blockTable[BlockTableRecord.ModelSpace], OpenMode.ForWrite) as BlockTableRecord;
                            ms.AppendEntity(blockReferece);
                            tr.AddNewlyCreatedDBObject(blockReferece, true);
                            tr.Commit();

                        }
                        else
                        {
                            tr.Abort();
                        }
                    }
                }
            }
        }
        private void btn_SelPL(object sender, RoutedEventArgs e)
        {
            try
            {
                // Height comes from txt_h, and the width is the same lorlaVik.Maths.CDouble(200,
                // 0) value that btn_CapNhat uses.
                ThuVien.AddMline(Familyname, Level, lorlaVik.Maths.ToDouble(txt_h.Text, 0), lorlaVik.Maths.CDouble(200, 0));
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
            Microsoft.Win32.OpenFileDialog dlg = new Microsoft.Win32.OpenFileDialog();
            dlg.Filter = "Excel files (*.xlsx;*.xls)|*.xlsx;*.xls|All files (*.*)|*.*";
            if ( dlg.ShowDialog() != true )
            {
                return;
            }
            filename = dlg.FileName;
            List<string> str1 = new List<string>();
            List<string> str2 = new List<string>();
            // Only column 0 of each row on "Sheet1" and "Sheet2" is read, into the family and
            // level lists respectively.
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
            // The first entry of each list is preselected; an empty sheet leaves its list empty,
            // so indexing [0] throws ArgumentOutOfRangeException.
            Familyname = str1[0];
            Lst_Level = str2;
            Level = str2[0];
        }

        private void ProgressUpdate(object sender, RoutedPropertyChangedEventArgs<double> e)
        {
            // The labels and block names are parallel lists: the entry at each position in str1
            // matches the entry at the same position in str2.
            List<string> str1 = new List<string> 
            {
                    "Lổ mở",
                    "Cửa 1 cánh",
                    "Cửa 2 cánh",
                    "Cửa 4 cánh",
                    ""
            };
            List<string> str2 = new List<string>
            {
                "PRIROLOR-DOOR",
                "PRIROLOR-DOOR-1",
                "PRIROLOR-DOOR-2",
                "PRIROLOR-DOOR-4",
                ""
            };
            // The slider snaps to 0 to 3, so the trailing empty entries are never reached. For
            // example, 2 gives "Cửa 2 cánh" and the block "PRIROLOR-DOOR-2".
            int index = (int)e.NewValue;
            Type.Text = str1[index];
            // IndexOf finds the first match for the label, which is the slider index itself
            // because the first four labels are all different.
            this.block = str2[str1.IndexOf(Type.Text)];
        }

        private void Click_Family(object sender, SelectionChangedEventArgs e)
        {

        }
    }
}
