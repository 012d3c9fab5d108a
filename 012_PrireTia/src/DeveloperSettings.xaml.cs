/*
 * Builds a developer settings panel when it loads: a pipe library button, a button that backs up
 * the library drawing, and yes/no debug switches. The backup handler and every switch store their
 * values under the shared kpath settings path.
 */
using System;
using System.IO;
using System.Windows;
using lorlaVik.Controls;
using lorlaVik.IO;

namespace PrireTia
{
    /// <summary>
    /// Interaction logic for DeveloperSettings.xaml
    /// </summary>
    public partial class DeveloperSettings
    {
        public DeveloperSettings()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Settings path shared by the backup file dialog and every debug switch.
        /// </summary>
        private static string kpath = @"MIVELIA\BR\Developer";
        private void UserControl_Loaded(object sender, RoutedEventArgs e)
        {
            // Thư viện
            Palettes.AddButtonLibrary(grE0, "Thư viện Ống", Defs.DWG);

            // Tạo bản sao
            var mnuBackup = Palettes.AddButton(grE0, "Sao lưu thư viện", Defs.DWG, "MakeBackup", "Tạo bản sao");
            mnuBackup.Click += (s1, e1) =>
            {
                var loc = Files.OpenFile(kpath, "MakeBackupDWG", "Get backup file location", @"D:\", "Drawing (*.dwg)|*.dwg|All files (*.*)|*.*");
                // Copies the library to a new name in its own folder: the stem, then
                // _yyMMdd_HHmmss, then five random characters, so repeated backups get distinct
                // names.
                File.Copy(Defs.DWG, $"{Defs.DWG.Rem(".dwg")}{DateTime.Now:_yyMMdd_HHmmss}{lorlaVik.Maths.RandomString(5)}.dwg");

                // Lưu file mới.
                if (File.Exists(loc))
                {
                    // The library goes to the chosen location only if a file already exists there.
                    // It is deleted first because File.Copy without overwrite throws when the
                    // target exists.
                    File.Delete(loc);
                    File.Copy(Defs.DWG, loc);
                }
            };

            // Có điều kiện chạy debug.
            Palettes.AddYesNoProperty(grDebug, kpath, "B1Debug", false, "B1 debug");
            // Each switch starts as false and is stored under kpath by its own key name.
            Palettes.AddYesNoProperty(grDebug, kpath, "B2Debug", false, "B2 debug");
            Palettes.AddYesNoProperty(grDebug, kpath, "B3Debug", false, "B3 debug");
            Palettes.AddYesNoProperty(grDebug, kpath, "BlockCompare", false, "Block Compare debug");
            Palettes.AddYesNoProperty(grDebug, kpath, "P1Debug", false, "P1 debug");
            Palettes.AddYesNoProperty(grDebug, kpath, "P2Debug", false, "P2 debug");
            Palettes.AddYesNoProperty(grDebug, kpath, "P3Debug", false, "P3 debug");
            Palettes.AddYesNoProperty(grDebug, kpath, "P3ToDatabase", false, "Paths to Database");
            Palettes.AddYesNoProperty(grDebug, kpath, "TestGetBeamSegments", false, "GetBeamSegments");
        }

    }
}
