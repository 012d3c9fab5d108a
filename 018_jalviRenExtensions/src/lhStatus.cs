using System.Windows;
using System.Windows.Controls;

namespace jalviRen.Extensions
{
    /// <summary>
    /// Status/title bar with an image and a short-cut text, bound from a template.
    /// </summary>
    public class lhStatus : ContentControl
    {
        public static readonly DependencyProperty ImgUriProperty = DependencyProperty.Register(nameof(ImgUri), typeof(string), typeof(lhStatus));

        public string ImgUri
        {
            get { return GetValue(ImgUriProperty) as string; }
            set { SetValue(ImgUriProperty, value); }
        }

        public static readonly DependencyProperty ShortCutProperty = DependencyProperty.Register(nameof(ShortCut), typeof(string), typeof(lhStatus));

        public string ShortCut
        {
            get { return GetValue(ShortCutProperty) as string; }
            set { SetValue(ShortCutProperty, value); }
        }
    }
}
