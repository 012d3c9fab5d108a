using System.Collections.Generic;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media;

namespace CutSteelResultReporter
{
    /// <summary>
    /// Extensions that will be used by various custom user controls
    /// </summary>
    public static partial class UserControlExtensions
    {
        /// <summary>
        /// Get logical child element - the entire element child of another [portion of a] XAML element that is accessible via XAML logical tree.
        /// Only direct descendant of the given control is accessible - the children of returned child 
        /// will not be accessible.
        /// </summary>
        /// <typeparam name="T">Type of the child control you are looking for</typeparam>
        /// <param name="parent">parent control, in the logical tree, for the child you are trying to get</param>
        /// <param name="childname">name of the child you are trying to get</param>
        public static T GetLogicalChild<T>(this DependencyObject parent, string childname) where T : DependencyObject
        {
            // Fills the whole list of direct logical children of type T, then returns the first
            // whose FrameworkElement.Name matches; null when none matches or the match is not a FrameworkElement.
            var children = new List<T>();
            GetLogicalChildCollection(parent, children);
            return children.FirstOrDefault(x => (x as FrameworkElement)?.Name == childname);
        }

        /// <summary>
        /// Like GetLogicalChild but return all children.
        /// We are not using visual tree of WPF for simplicity - and to avoid unforeseen consequences.
        /// This way we are guaranteed to get logical [XAML] children only, not the children deeper in visual tree
        /// </summary>
        public static List<T> GetLogicalChildCollection<T>(this DependencyObject parent) where T : DependencyObject
        {
            var logicalCollection = new List<T>();
            GetLogicalChildCollection(parent, logicalCollection);
            return logicalCollection;
        }

        /// <summary>
        /// Also gets the grandchildren, grandgrandchildren, etc
        /// </summary>
        public static IEnumerable<T> FindVisualChildren<T>(this DependencyObject depObj) where T : DependencyObject
        {
            // A null root yields nothing rather than throwing, so callers may pass an unloaded
            // element.
            if (depObj != null)
            {
                for (int i = 0; i < VisualTreeHelper.GetChildrenCount(depObj); i++)
                {
                    DependencyObject child = VisualTreeHelper.GetChild(depObj, i);
                    // Matching children are yielded before their own descendants, giving a
                    // depth-first, parent-before-child order.
                    if (child != null && child is T)
                    {
                        yield return (T)child;
                    }

                    // Recursion continues into every child, including ones not of type T, so a
                    // match nested under a non-matching container is still found.
                    foreach (T childOfChild in FindVisualChildren<T>(child))
                    {
                        yield return childOfChild;
                    }
                }
            }
        }
    }   // end class UserControlExtensions
}
