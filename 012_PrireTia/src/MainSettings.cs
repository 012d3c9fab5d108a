/*
 * Settings panel that is filled on load with controls storing values under the "MIVELIA\\BR"
 * registry key. These cover a library update button, one family-name combo per item type, beam
 * width and length limits, and the label text options that CreateViews reads. The text-height row
 * is shown only while the fixed-height yes/no option is true.
 */
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.Runtime;
using lorlaVik;
using lorlaVik.AutoCad;
using lorlaVik.Controls;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Controls.Primitives;
using System.Windows.Media;
namespace PrireTia
{
    public partial class MainSettings : System.Windows.Controls.UserControl
    {
        /// <summary>
        /// Maps each item type to its family-name combo, filled on load and reloaded from the
        /// registry by the shortcut label.
        /// </summary>
        public Dictionary<ItemType, DarkCombobox> DCBS = new Dictionary<ItemType, DarkCombobox>();
        private DarkCombobox ItemViewTextStyle = new DarkCombobox();
        private DarkCombobox ItemViewTextHeight = new DarkCombobox();

        public MainSettings()
        {
            InitializeComponent();
        }

        #region Events
        private void UserControl_Loaded(object sender, RoutedEventArgs e)
        {
            cmdUtils.AssignCMDAsync(gbMain, "", "");
            Button btUD = grE0.AddButton("Thư viện", Defs.DWG, "UpdateDWG", "Tải thư viện");
            btUD.Click += (s1, e1) =>
            {
                string fileName = lorlaVik.IO.Files.OpenFile("MIVELIA\\BR", "UpdateDWG", "Get update file location", @"D:\", "Drawing (*.dwg)|*.dwg|All files (*.*)|*.*");
                // A cancelled dialog returning an empty name, or a missing file, skips the whole
                // update.
                if (fileName != "" && lorlaVik.IO.Files.Exists(fileName))
                {
                    try
                    {
                        // The backup name adds a timestamp and five random characters to the
                        // library path without ".dwg", so repeated backups do not overwrite each
                        // other.
                        System.IO.File.Copy(Defs.DWG, Defs.DWG.Rem(".dwg") + DateTime.Now.ToString("_yyMMdd_HHmmss") + Maths.RandomString(5) + ".dwg");
                    }
                    catch
                    {
                        // A failed backup only warns and opens the library folder; the overwrite
                        // below still runs.
                        EDs.Message("Không thể tạo Sao lưu dự phòng (backup) cho tệp tin thư viện. Vui lòng thực hiện sao lưu thủ công:\n  - " + Defs.DWG, "BR Tool 2023 | AutoLISP thật là đơn giản", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning);
                        lorlaVik.IO.Files.OpenWithDefaultApp(System.IO.Path.GetDirectoryName(Defs.DWG));
                    }
                    try
                    {
                        // The selected file is first copied to a temporary file, so the library
                        // file is only overwritten once the source has been read successfully.
                        string tmp = System.IO.Path.GetTempFileName();
                        System.IO.File.Copy(fileName, tmp, true);
                        System.IO.File.Copy(tmp, Defs.DWG, true);
                        System.IO.File.Delete(tmp);
                    }
                    catch
                    {
                        // On failure the user gets manual replacement steps and the library folder
                        // is opened.
                        EDs.Message("Không thể Ghi đè lên tệp tin thư viện. Vui lòng thực hiện thủ công:\n  - B1: Xóa tệp tin " + Defs.DWG + "\n  - B2: Chép tệp tin đã chọn vào thư mục và đổi tên thành Thu vien.dwg (tiếng Việt không dấu)", "BR Tool 2023 | AutoLISP thật là đơn giản", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation);
                        lorlaVik.IO.Files.OpenWithDefaultApp(System.IO.Path.GetDirectoryName(Defs.DWG));
                    }
                }
            };
            grFamilyName.lbShortCut.Cursor = System.Windows.Input.Cursors.Hand;
            // Each combo is reset to its stored registry value, keeping its current value when
            // nothing is stored.
            grFamilyName.lbShortCut.MouseLeftButtonUp += (s1, e1) => { foreach (var x in DCBS) { x.Value.Value = Regs.Get<string>("MIVELIA\\BR", x.Value.kname, x.Value.Value); } };
            var dfNames = ItemBase.DefaultNameSettings;
            // Each type's first default name becomes the initial value, and the label combines the
            // Vietnamese and English category names.
            foreach (var x in dfNames) DCBS.Add(x.Key, grFamilyName.AddProperty<DarkCombobox>("MIVELIA\\BR", x.Key.kpathFamilyNameStyle(), x.Value.FirstOrDefault(), x.Key.CategoryNameVN() + " (" + x.Key.CategoryName() + ")", "", false, true, x.Value.ToArray()));
            grDistance.AddProperty<DarkCombobox>("MIVELIA\\BR", "MaxBeamB", 1000.0, "Bề rộng dầm Tối đa", "", false, false, 500, 800, 1000, 1500, 2000);
            grDistance.AddProperty<DarkCombobox>("MIVELIA\\BR", "MinBeamLength", 500.0, "Chiều dài dầm Tối thiểu", "", false, false, 300, 500, 800, 1000, 1500, 2000);
            ItemViewTextStyle = grView.AddYesNoProperty("MIVELIA\\BR", "ItemViewTextStyle", true, "Chiều cao Cố định", "", false, false);
            // The handler is attached before ItemViewTextHeight is reassigned below, but the
            // lambda reads the field when it fires, so it toggles the new combo's row.
            ItemViewTextStyle.TB.TextChanged += (s1, e1) => ItemViewTextHeight.ShowThisRow(ItemViewTextStyle.Value.IsTrue());
            ItemViewTextHeight = grView.AddProperty<DarkCombobox>("MIVELIA\\BR", "ItemViewTextHeight", 100.0, "Chiều cao Text", "", false, false, 50, 100, 200, 300, 500, 800, 1000, 1500, 2000);
        }
        #endregion
    }
}
