using System.Diagnostics;
using System.Windows;

namespace lhMSG
{
    internal static class MSG
    {
        public static MessageBoxResult Show(string message, string caption = "", MessageBoxButton button = MessageBoxButton.OK)
            => MessageBox.Show(message, caption, button);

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
