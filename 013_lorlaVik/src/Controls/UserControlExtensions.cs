using System.Runtime.CompilerServices;
using System.Windows;

namespace lorlaVik.Controls
{
    public static class UserControlExtensions
    {
        /// <summary>
        /// Walks up the visual tree recursively and returns the nearest ancestor of type T, or null
        /// at the root.
        /// </summary>
        public static T GetParent<T>(this DependencyObject child) where T : DependencyObject
        {
            //get parent item
            DependencyObject parentObject = System.Windows.Media.VisualTreeHelper.GetParent(child);

            //we've reached the end of the tree
            if (parentObject == null) return null;

            //check if the parent matches the type we're looking for
            if (parentObject is T parent)
            {
                return parent;
            }
            else
            {
                return GetParent<T>(parentObject);
            }
        }
        public static T GetParentControl<T>(this DependencyObject child) where T : DependencyObject
        {
            //get parent item
            DependencyObject parentObject = System.Windows.Media.VisualTreeHelper.GetParent(child);

            //we've reached the end of the tree
            if (parentObject == null) return null;

            //check if the parent matches the type we're looking for
            if (parentObject is T parent)
            {
                return parent;
            }
            else
            {
                return GetParentControl<T>(parentObject);
            }
        }
        public static string GetParentName<T>(this DependencyObject child) where T : UIElement
        {
            T parent = child.GetParent<T>();
            // The non-short-circuit & still tests the type check, which on its own is false for
            // null.
            if (parent != null & parent is lhPropertyBase)
            {
                var p = parent as lhPropertyBase;
                return p.Name;
            }
            return "";
        }


    }
}
