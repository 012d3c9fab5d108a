/*
 * Sets WPF image sources from ItemType values. Most overloads map the type through ImageExchange
 * to a resource name and load that bitmap from the project resources. The lhStatus overload
 * instead assigns ImgUri from ItemTypeModel.
 */
using System.Drawing;
using System.Windows;
using System.Windows.Controls;

using lorlaVik;
using lorlaVik.Controls;
using jalviRen.Extensions;

namespace PrireTia
{
    static class UpdateImages
    {
        public static void SyncImage(this DarkStatus grPros, ItemType dvt)
        => SyncImage(grPros.IMG, dvt.ImageExchange());

        public static void SyncImage(this lhStatus grPros, ItemType dvt)
        => grPros.ImgUri = new ItemTypeModel(dvt).DisplayedImage;

        public static void SyncImage(this GroupProperties grPros, ItemType dvt)
            => SyncImage(grPros.IMG, dvt.ImageExchange());

        public static void SyncImage(this GroupProperties grPros, string dvt)
            => SyncImage(grPros.IMG, dvt);
        
        /// <summary>
        /// ResourceManager returns null for an unknown name, and a null or non-Bitmap resource
        /// leaves Source set to null.
        /// </summary>
        public static void SyncImage(this System.Windows.Controls.Image IMG, string dvt)
        {
            var rm = Properties.Resources.ResourceManager;
            var rc = rm.GetObject(dvt);
            IMG.Source = (rc as Bitmap)?.ToImageSource();
        }
    }
}
