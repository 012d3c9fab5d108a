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
#if false // an older copy of 013's Paints (Paints.cs), which the build takes
    public class Paints {
        public static System.Windows.Media.Color FromIndex(int p,int layerindex) {
            System.Drawing.Color cc = FromIndex((short)p, (short)layerindex);
            System.Windows.Media.Color f1 = System.Windows.Media.Color.FromArgb(cc.A, cc.R, cc.G, cc.B);
            return f1;
        }
        public static System.Drawing.Color FromIndex(short colIndex,short layerindex=7) {
            System.Drawing.Color cc = System.Drawing.Color.White;
            try {
                // Indexes 0 and 256 and above, and negatives, fall back to the layer index.
                // Example: FromIndex(0, 1) resolves colour index 1.
                if (colIndex <= 0 || colIndex >= 256) colIndex = layerindex;
                // If the layer index is also outside 1..255, the colour stays white.
                if (colIndex <= 0 || colIndex >= 256) return cc;

                byte bb = Convert.ToByte(colIndex);
                int cii = Autodesk.AutoCAD.Colors.EntityColor.LookUpRgb(bb);
                long blue = cii & 0xFF;
                long green = ((cii & 0xFF00) >> 8);
                // LookUpRgb packs the colour as 0xRRGGBB, so red is taken from the top byte.
                // Example: 0xFF8000 gives red 255, green 128, blue 0.
                long red = (cii >> 16);
                cc = Color.FromArgb((int)red, (int)green, (int)blue);
            } catch (System.Exception ex) {
                // On failure the error is logged and white is returned, so drawing code always
                // receives a usable colour.
                EDs.Princ("Paints.FromIndex: " + ex.Message + " "+ colIndex.ToString()+"/"+ layerindex.ToString(),"");
            }
            return cc;
        }
        public static void Line(Graphics G,Color col,double x1,double y1,double x2,double y2,double width) {
            G.DrawLine(new Pen(col,(float)width),(float)x1,(float)y1,(float)x2,(float)y2);
        }
        public static void Rectang(Graphics G, Color col, double x1, double y1, double x2, double y2, double width) {
            G.DrawRectangle(new Pen(col, (float)width), (float)x1, (float)y1, (float)(x2-x1), (float)(y2-y1));
        }
        public static void RectangFill(Graphics G, Color col, double x1, double y1, double x2, double y2) {
            Rectangle r = new Rectangle((int)x1, (int)y1, (int)(x2 - x1), (int)(y2 - y1));
            G.FillRectangle(new SolidBrush(col), r);
        }
        public static void Circle(Graphics G, Color col, double x1, double y1,double r,double width= 2) {
            // The centre and radius are turned into a bounding box. Example: a centre of (10,10)
            // with r 5 gives a 10×10 box at (5,5).
            G.DrawEllipse(new Pen(col, (float)width), (float)(x1-r), (float)(y1-r),(float)( 2*r),(float)( 2*r));
        }
        public static void CircleFill(Graphics G, Color col, double x1, double y1, double x2, double y2) {
            // The ellipse fills the box from (x1,y1) to (x2,y2). The fractions are truncated
            // toward zero by the int casts.
            Rectangle r = new Rectangle((int)x1, (int)y1, (int)(x2 - x1), (int)(y2 - y1));
            G.FillEllipse(new SolidBrush(col), r);
        }
        public static void String(Graphics G, Font font, Color col, string s,double x,double y, StringAlignment ali) {
            StringFormat fm = new StringFormat();
            fm.LineAlignment = ali;
            fm.Alignment = ali;
            SolidBrush brush = new SolidBrush(col);
            G.DrawString(s, font,brush,(float)x, (float)y, fm);
        }
        public static void String(Graphics G, double fontsize, Color col, string s, double x, double y, StringAlignment ali) {
            Font font = new Font("Arial",(float)fontsize);
            StringFormat fm = new StringFormat();
            fm.LineAlignment = ali;
            fm.Alignment = ali;
            SolidBrush brush = new SolidBrush(col);
            G.DrawString(s, font, brush, (float)x, (float)y, fm);
        }
    }
#endif
}
