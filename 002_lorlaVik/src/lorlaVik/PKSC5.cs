using System;

using Autodesk.AutoCAD.Runtime;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.ApplicationServices;
using System.Windows;
using System.Windows.Media;
using System.Drawing;
using System.Transactions;
using lorlaVik.AutoCad;
using Color = System.Drawing.Color;
using Pen = System.Drawing.Pen;
using Visibility = System.Windows.Visibility;
namespace lorlaVik {
    /// <summary>
    /// Wrapper that presents the custom lhMessageBox with the same call shape as the WPF
    /// MessageBox, so callers can swap one for the other.
    /// </summary>
    public static class MSG {
        public static MessageBoxResult Show(string message,string title1="",MessageBoxButton msb= MessageBoxButton.OK, MessageBoxImage img = MessageBoxImage.None) {
            string result = "Cancel";
            switch (msb) {
                case MessageBoxButton.OK:
                    result = Show(message, title1, "OK", "", "");
                    break;
                case MessageBoxButton.YesNoCancel:
                    result=Show(message, title1, "Yes", "No", "Cancel");
                    break;
                case MessageBoxButton.OKCancel:
                    result= Show(message, title1, "OK", "Cancel", "");
                    break;
                default:
                    result=Show(message, title1, "OK", "", "");
                    break;
            }
            // MessageBoxButton.YesNo falls into the default branch and shows only an OK button.
            MessageBoxResult result1 = MessageBoxResult.OK;
            // The pressed button's caption is parsed back into a MessageBoxResult, so the captions
            // passed above must stay identical to enum names. A caption that fails to parse, or
            // closing the window without a button, leaves the result at its default of OK.
            if (Enum.TryParse(result, out result1)) return result1;
            return result1;
        }
        /// <summary>
        /// Returns the caption of the pressed button, or whatever ButtonClicked holds if the window
        /// is closed another way. An empty caption leaves that button's slot out of the dialog.
        /// </summary>
        public static string Show(string message, string title1, string btn1, string btn2 = "",string btn3="") {
            lhMessageBox mg = new lhMessageBox();
            mg.Message.Text = message;
            if (title1 != "") mg.TitleBar.lbToc.Content = title1;
            if (btn1 != "") {
                mg.btnYes.Visibility = Visibility.Visible;
                mg.btnYes.Content = btn1;
                mg.btnYes.Click += (s1, e1) => { mg.ButtonClicked = btn1; mg.Close(); };
            }else {
                mg.btnYes.Visibility = Visibility.Hidden;
                // Hiding alone keeps the button's layout space, so its width is zeroed to let the
                // remaining buttons close the gap.
                mg.btnYes.Width = 0;
            }
            if (btn2 != "") {
                mg.btnNo.Visibility = Visibility.Visible;
                mg.btnNo.Content = btn2;
                mg.btnNo.Click += (s1, e1) => { mg.ButtonClicked = btn2; mg.Close(); };
            } else {
                mg.btnNo.Visibility = Visibility.Hidden;
                mg.btnNo.Width = 0;
            }
            if (btn3 != "") {
                mg.btnExit.Visibility = Visibility.Visible;
                mg.btnExit.Content = btn3;
                mg.btnExit.Click += (s1, e1) => { mg.ButtonClicked = btn3; mg.Close(); };
            }else {
                mg.btnExit.Visibility = Visibility.Hidden;
                mg.btnExit.Width = 0;
            }
            // ShowDialog blocks until one of the click handlers above closes the window.
            var b=mg.ShowDialog();
            return mg.ButtonClicked;
        }
    }
}
