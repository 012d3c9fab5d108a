/*
 * Gives a ContentControl two string dependency properties, Title and LetterBottom, that templates
 * and bindings can read and set; the CLR wrappers only forward to GetValue and SetValue.
 */
using System.Windows;
using System.Windows.Controls;

namespace jalviRen.Extensions
{
    public class BottomTitleBar : ContentControl
    {
        public BottomTitleBar() { }

        /// <summary>
        /// Registered without metadata, so the default is null and no change callback runs.
        /// </summary>
        public static readonly DependencyProperty TitleProperty = DependencyProperty.Register(nameof(Title), typeof(string), typeof(BottomTitleBar));

        public string Title
        {
            get { return GetValue(TitleProperty) as string; }
            set { SetValue(TitleProperty, value); }
        }

        public static readonly DependencyProperty LetterBottomProperty = DependencyProperty.Register(nameof(LetterBottom), typeof(string), typeof(BottomTitleBar));

        public string LetterBottom
        {
            get { return GetValue(LetterBottomProperty) as string; }
            set { SetValue(LetterBottomProperty, value); }
        }

    }
}
