using System.Collections.Generic;
using System.Windows;
using System.Windows.Media;

namespace CutSteelResultReporter
{
    public static partial class UserControlExtensions
    {
        /// <summary>Adds the direct logical children of type T.</summary>
        private static void GetLogicalChildCollection<T>(DependencyObject parent, List<T> logicalCollection) where T : DependencyObject
        {
            foreach (object child in LogicalTreeHelper.GetChildren(parent))
                if (child is T t) logicalCollection.Add(t);
        }

        /// <summary>The nearest ancestor of type T in the visual tree, or null.</summary>
        public static T GetParentControl<T>(this DependencyObject child) where T : DependencyObject
        {
            var parent = VisualTreeHelper.GetParent(child);
            while (parent != null && !(parent is T))
                parent = VisualTreeHelper.GetParent(parent);
            return parent as T;
        }

        /// <summary>The first descendant of type T with the given name, or null.</summary>
        public static T FindChild<T>(this DependencyObject parent, string childName) where T : FrameworkElement
        {
            foreach (var child in parent.FindVisualChildren<T>())
                if (child.Name == childName) return child;
            return null;
        }
    }
}
