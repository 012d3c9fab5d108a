/*
 * Handles window commands from a shared dark context menu defined as a resource dictionary. Every
 * handler resolves the target window through GetWindow, which goes from the clicked MenuItem to
 * its ContextMenu's PlacementTarget and then to the parent Window. A window that cannot be
 * resolved makes the command do nothing.
 */
using System.Diagnostics;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;

using lorlaVik.Controls;

namespace lorlaVik.WPFs.Styles
{
	public partial class DarkSystemContextMenu : ResourceDictionary
	{
		public DarkSystemContextMenu()
		{
		}

		private void mniClose_Click(object sender, RoutedEventArgs e)
		{
			var window = GetWindow(sender);
			window?.Close();
		}

		private Window GetWindow(object sender)
		{
			Window window = null;

			if (sender is MenuItem mnu)
			{
				// Assumes the MenuItem's direct parent is a ContextMenu; an item nested in a
				// submenu would make this cast throw.
				if (((ContextMenu)mnu.Parent).PlacementTarget is UIElement ui)
				{
					window = ui.GetParent<Window>();
				}
				else
				{
					Debug.Print("mnu.Parent=" + mnu.Parent);
					Debug.Print("(ContextMenu)mnu.Parent).PlacementTarget=" + ((ContextMenu)mnu.Parent).PlacementTarget);
				}
			}
			else Debug.Print("sender=" + sender);

			return window;
		}

		/// <summary>
		/// DragMove requires the left mouse button to be held, which is why the move runs from
		/// MouseDown rather than Click.
		/// </summary>
		private void mniMove_MouseDown(object sender, MouseButtonEventArgs e)
		{
			var window = GetWindow(sender);
			window?.DragMove();
		}
		private void mniMaximize_Click(object sender, RoutedEventArgs e)
		{
			var window = GetWindow(sender);
			if (window != null) window.WindowState = WindowState.Maximized;
		}
		private void mniMinimize_Click(object sender, RoutedEventArgs e)
		{
			var window = GetWindow(sender);
			if (window != null) window.WindowState = WindowState.Minimized;
		}
		private void mniMove_Click(object sender, RoutedEventArgs e)
		{
			var window = GetWindow(sender);
		}
		private void mniRestore_Click(object sender, RoutedEventArgs e)
		{
			var window = GetWindow(sender);
			if (window != null) window.WindowState = WindowState.Normal;
		}
	}
}
