// Stand-in for the message-box library lhMSG that vallavan's callers use (MSG.Show with up to three answer texts,
// MSG.Start), which stands nowhere here, over WPF's MessageBox; lordeTro.MSG is the reporter's plain message over
// Windows Forms' MessageBox.
using System.Diagnostics;
using System.Windows;

namespace lhMSG
{
    public static class MSG
    {
        public static MessageBoxResult Show(string message, string caption = "", MessageBoxButton button = MessageBoxButton.OK)
            => MessageBox.Show(message, caption, button);

        /// <summary>Asks with up to three answers (vallavan's callers); returns the text of the answer picked, "" when closed.</summary>
        public static string Show(string message, string caption, string yes, string no, string cancel)
        {
            var r = MessageBox.Show(message, caption, cancel == "" ? MessageBoxButton.YesNo : MessageBoxButton.YesNoCancel);
            return r == MessageBoxResult.Yes ? yes : r == MessageBoxResult.No ? no : r == MessageBoxResult.Cancel ? cancel : "";
        }

        /// <summary>Opens the address in the user's browser.</summary>
        public static void Start(string url) => Process.Start(url);
    }
}

namespace lordeTro
{
    internal static class MSG
    {
        public static void Show(string message, string caption = "") => System.Windows.Forms.MessageBox.Show(message, caption);
    }
}
