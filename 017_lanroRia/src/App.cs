/*
 * Adds a custom ribbon tab to Revit at startup, with one panel holding three push buttons that
 * launch command classes from this same assembly. The buttons are created first, and then one
 * embedded PNG is decoded and shared as the large icon of all three. A failure while building the
 * ribbon is shown in a dialog, while a failure loading the icon is ignored and leaves the buttons
 * without images. Shutdown does no work.
 */
using System;
using System.Linq;
using System.IO;
using System.Windows.Media.Imaging;
using Autodesk.Revit.UI;
using Autodesk.Revit.Attributes;
using Autodesk.Revit.DB;

namespace lanroRia
{
    public class App : IExternalApplication
    {
        public Result OnStartup(UIControlledApplication application)
        {
            try
            {
                string tabName = "vallaVan";
                // If this call or any later ribbon call throws, the outer catch shows the message
                // and the buttons after that point are not added.
                application.CreateRibbonTab(tabName);
                RibbonPanel panel = application.CreateRibbonPanel(tabName, "vallaVan BIM");
                // Each button gets this DLL path plus a full class name, so Revit loads the
                // command type from this same assembly when the button is clicked.
                string executingAssemblyPath = System.Reflection.Assembly.GetExecutingAssembly().Location;
                
                PushButtonData btnData = new PushButtonData(
                    "cmdImportDirect2DbxCAD", 
                    "Nhập mặt bằng\nCAD 3D", 
                    executingAssemblyPath, 
                    "lanroRia.ImportCommand");
                btnData.ToolTip = "Tự động nhập cấu kiện dựa trên dữ liệu quét trực tiếp từ 2D Mặt Bằng Kết Cấu từ vallaVan xuất ra.";
                
                PushButtonData btnExportData = new PushButtonData(
                    "cmdExportQuantities",
                    "Lấy lhối lượng\nMô hình",
                    executingAssemblyPath,
                    "lanroRia.ExportQuantitiesCommand");
                btnExportData.ToolTip = "Quét xuất khối lượng Bê tông và Ván khuôn (Bóc phủ trừ lỗ) của Cột, Dầm, Tường ra DataGrid.";
                
                PushButtonData btnViewer4DData = new PushButtonData(
                    "cmdExportViewer",
                    "4D BIM\nViewer",
                    executingAssemblyPath,
                    "lanroRia.ExportViewerCommand");
                btnViewer4DData.ToolTip = "Xuất mô hình 3D dạng HTML tương tác với timeline mô phỏng trình tự thi công (4D BIM).";
                
                panel.AddSeparator();
                // AddItem returns a general RibbonItem, so it is cast to PushButton to reach
                // LargeImage below.
                PushButton importBtn = panel.AddItem(btnData) as PushButton;
                panel.AddSeparator();
                PushButton exportBtn = panel.AddItem(btnExportData) as PushButton;
                panel.AddSeparator();
                PushButton viewerBtn = panel.AddItem(btnViewer4DData) as PushButton;

                // Load icon.png from embedded resource
                try
                {
                    // A null stream means no resource has this exact name, and the buttons keep no
                    // icon.
                    System.IO.Stream imgStream = System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream("lanroRia.icon.png");

                    if (imgStream != null)
                    {
                        PngBitmapDecoder decoder = new PngBitmapDecoder(imgStream, BitmapCreateOptions.PreservePixelFormat, BitmapCacheOption.Default);
                        // Only the first decoded frame is used, and the same image instance is
                        // assigned to all three buttons.
                        System.Windows.Media.ImageSource imgSource = decoder.Frames[0];
                        importBtn.LargeImage = imgSource;
                        exportBtn.LargeImage = imgSource;
                        viewerBtn.LargeImage = imgSource;
                    }
                }
                catch { }
            }
            catch (Exception ex)
            {
                TaskDialog.Show("Lỗi load Menu vallaVan", ex.Message);
            }
            // Succeeded is returned even after the error dialog.
            return Result.Succeeded;
        }

        public Result OnShutdown(UIControlledApplication application)
        {
            return Result.Succeeded;
        }
    }
}
