/*
 * Conversion and save helpers between GDI+ bitmaps, WPF bitmap sources and rendered WPF elements.
 * Files are written through WPF bitmap encoders. Elements are rendered into a bitmap at 96 DPI
 * before encoding. GDI+ bitmaps reach WPF either through a GDI handle or by round-tripping through
 * PNG bytes in memory.
 */
using System;
using static Autodesk.AutoCAD.Windows.ColorDialog;
using System.Windows.Interop;
using System.Drawing.Imaging;
using MediaColor = System.Windows.Media.Color;
using DrawingColor = System.Drawing.Color;
using ColorConverter = System.Windows.Media.ColorConverter;
using Bitmap = System.Drawing.Bitmap;
using Color = System.Windows.Media.Color;
using Autodesk.AutoCAD.Windows;
using System.Windows;
using System.Windows.Media;
using System.Windows.Media.Imaging;
using Image = System.Windows.Controls.Image;
using System.IO;

namespace lorlaVik
{
    public static class Images
    {
        public static bool SaveToFile(this System.Windows.Media.Imaging.BitmapSource bmSource, string filePath)
        {
            if (File.Exists(filePath))
            {
                // An existing file is replaced only when lorlaVik.IO.Files.IsFileLocked reports it
                // unlocked; otherwise false is returned and nothing is written.
                if (!lorlaVik.IO.Files.IsFileLocked(filePath)) File.Delete(filePath);
                else
                {
                    return false;
                }
            }
            // FileMode.Create creates or truncates the file before the format is chosen.
            using (FileStream fs = new FileStream(filePath, FileMode.Create))
            {
                // With filePath.Any(".png") true, one PNG frame of bmSource is encoded into the
                // stream.
                if (filePath.Any(".png"))
                {
                    BitmapEncoder enc = new System.Windows.Media.Imaging.PngBitmapEncoder();
                    enc.Frames.Add(BitmapFrame.Create(bmSource));
                    enc.Save(fs);
                }
                else if (filePath.Any(".ico"))
                {
                }
            }
            // True is returned once the stream closes, whichever branch ran.
            return true;
        }

        public static System.Windows.Media.Imaging.BitmapSource ToImageSource(this string path)
        {
            // UriKind.Absolute makes a relative path throw; BitmapImage loads the image from that
            // URI.
            return new BitmapImage(new Uri(path, UriKind.Absolute));
        }
        
        static System.Windows.Media.Imaging.BitmapSource GetImage1(this Bitmap bitmap) //用 GetHbitmap 有内存泄漏
        {
            IntPtr hBitmap = bitmap.GetHbitmap(); // 获取BITMAP的GDI对象
            // Converts the whole bitmap (Int32Rect.Empty) with no palette and default size
            // options.
            System.Windows.Media.Imaging.BitmapSource wpfBitmap = Imaging.CreateBitmapSourceFromHBitmap(
                hBitmap,
                IntPtr.Zero,
                System.Windows.Int32Rect.Empty,
                BitmapSizeOptions.FromEmptyOptions());

            return wpfBitmap;
        }

        public static System.Windows.Media.Imaging.BitmapImage ToImageSource(this Bitmap bitmap) //This method doesn't leak any memory.
        {
            using (MemoryStream ms = new MemoryStream())
            {
                bitmap.Save(ms, ImageFormat.Png);
                // Save leaves the stream at its end, so Position is reset before BitmapImage reads
                // it.
                ms.Position = 0;

                var result = new BitmapImage();
                result.BeginInit();
                result.StreamSource = ms;
                // OnLoad makes EndInit decode every pixel at once, which lets the using block
                // dispose the memory stream before the image is used.
                result.CacheOption = BitmapCacheOption.OnLoad;
                result.EndInit();

                return result;
            }
        }

        public static void SaveToBmp(this FrameworkElement visual, string fileName)
        {
            var encoder = new BmpBitmapEncoder();
            SaveUsingEncoder(visual, fileName, encoder);
        }

        public static void SaveToPng(this FrameworkElement visual, string fileName)
        {
            var encoder = new PngBitmapEncoder();
            SaveUsingEncoder(visual, fileName, encoder);
        }

        public static void SaveUsingEncoder(this FrameworkElement visual, string fileName, BitmapEncoder encoder)
        {
            // A width or height below 1 pixel, as for an element not yet laid out, becomes 32.
            // Fractional sizes are truncated, so 120.7 becomes 120.
            RenderTargetBitmap bitmap = new RenderTargetBitmap((int)visual.ActualWidth<1?32:(int)visual.ActualWidth, (int)visual.ActualHeight<1?32:(int)visual.ActualHeight, 96, 96, System.Windows.Media.PixelFormats.Pbgra32);
            bitmap.Render(visual);
            BitmapFrame frame = BitmapFrame.Create(bitmap);

            // The frame is appended to the encoder passed in, so reusing one encoder adds another
            // frame.
            encoder.Frames.Add(frame);

            // File.Create overwrites any existing file of that name.
            using (var stream = System.IO.File.Create(fileName)) encoder.Save(stream);
        }
    }
}
