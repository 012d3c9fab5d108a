/*
 * Gives a ContentControl three string dependency properties, Title, LetterUp and LetterBottom,
 * that styles, templates or bindings can supply; each CLR wrapper only calls GetValue or SetValue.
 */
using System.Windows;
using System.Windows.Controls;

namespace jalviRen.Extensions
{
    public class TopBottomTitleBar : ContentControl
    {
        public TopBottomTitleBar() { }

        /// <summary>
        /// These three properties are registered with TopBottomTitleBar as owner type. Registering another
        /// property of the same name for TopBottomTitleBar would throw.
        /// </summary>
        public static readonly DependencyProperty TitleProperty = DependencyProperty.Register("Title", typeof(string), typeof(TopBottomTitleBar));

        public string Title
        {
            // The as cast gives null when nothing has been set, because the registration supplies
            // no default.
            get { return GetValue(TitleProperty) as string; }
            set { SetValue(TitleProperty, value); }
        }

        /// <summary>
        /// Same pattern as Title: no metadata, so there is no default value and no change callback.
        /// </summary>
        public static readonly DependencyProperty LetterUpProperty = DependencyProperty.Register("LetterUp", typeof(string), typeof(TopBottomTitleBar));

        public string LetterUp
        {
            get { return GetValue(LetterUpProperty) as string; }
            set { SetValue(LetterUpProperty, value); }
        }

        public static readonly DependencyProperty LetterBottomProperty = DependencyProperty.Register("LetterBottom", typeof(string), typeof(TopBottomTitleBar));

        public string LetterBottom
        {
            get { return GetValue(LetterBottomProperty) as string; }
            set { SetValue(LetterBottomProperty, value); }
        }

    }
}
