/*
 * Shows a modal message window with up to three labelled buttons and returns the choice the user
 * made. The enum-based Show picks button labels from a MessageBoxButton value and calls the
 * string-based Show, which fills in the window and returns the clicked label. It then turns that
 * label back into a MessageBoxResult by name, so labels must match enum member names such as "Yes"
 * or "Cancel".
 */
namespace EVVEFEN;

using System;
using System.Windows;
using System.Windows.Controls;

public static class MSG
{
    public static MessageBoxResult Show(string message, String title1 = "",
        MessageBoxButton msb = MessageBoxButton.OK, MessageBoxImage img = MessageBoxImage.None)
    {
        String result = "Cancel";
     
        // YesNo and any other value fall to the default case, which shows only an OK button.
        switch (msb)
        {
            case MessageBoxButton.OK:
                result = Show(message, title1, "OK", "");
                break;

            case MessageBoxButton.YesNoCancel:
                result = Show(message, title1, "Yes", "No", "Cancel");
                break;

            case MessageBoxButton.OKCancel:
                result = Show(message, title1, "OK", "Cancel", "");
                break;

            default:
                result = Show(message, title1, "OK", "", "");            
                break;
        }

        MessageBoxResult vr = MessageBoxResult.OK;

        // Parsing goes by member name, so the label "No" yields MessageBoxResult.No.
        if (Enum.TryParse<MessageBoxResult>(result, out vr))
            return vr;
        else
            return vr;
    }
#pragma warning disable IDE0060
    public static string Show(string message, string title1, string btn1, string btn2 = "", string btn3 = "")
#pragma warning restore IDE0060
    {
        lorlaVik.lhMessageBox mg = new();

        mg.Message.Text = message;

        // An empty title leaves the window's own title content unchanged.
        if (title1 != "")
            mg.TitleBar.lbToc.Content = title1;

        if (btn1 != "")
        {
            mg.btnYes.Visibility = Visibility.Visible;
            mg.btnYes.Content = btn1;
            // Each handler stores its label before closing, so ButtonClicked is already set when
            // ShowDialog returns.
            mg.btnYes.Click += (s1, e1) => { mg.ButtonClicked = btn1; mg.Close(); };
        }
        else
        {
            mg.btnYes.Visibility = System.Windows.Visibility.Hidden;
            // A hidden button still takes layout space, so zero width keeps it from leaving a gap.
            mg.btnYes.Width = 0;
        }

        if (btn2 != "")
        {
            mg.btnNo.Visibility = Visibility.Visible;
            mg.btnNo.Content = btn2;
            mg.btnNo.Click += (s1, e1) => { mg.ButtonClicked = btn2; mg.Close(); };
        }
        else
        {
            mg.btnNo.Visibility = System.Windows.Visibility.Hidden;
            mg.btnNo.Width = 0;
        }

        if (btn3 != "")
        {
            mg.btnExit.Visibility = Visibility.Visible;
            mg.btnExit.Content = btn3;
            mg.btnExit.Click += (s1, e1) => { mg.ButtonClicked = btn3; mg.Close(); };
        }
        else
        {
            mg.btnExit.Visibility = System.Windows.Visibility.Hidden;
            mg.btnExit.Width = 0;
        }

        // ShowDialog blocks until one of the click handlers closes the window.
        var msg = mg.ShowDialog();
        return mg.ButtonClicked;
    }
}
