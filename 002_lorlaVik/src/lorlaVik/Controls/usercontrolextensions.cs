/*
 * Extension methods for walking up the WPF visual tree to the nearest ancestor of a given
 * property-control type.
 */
using System.Windows;
using System.Windows.Media;

namespace lorlaVik.Controls;

public static class UserControlExtensions
{
    /// <summary>
    /// Recurses one visual parent at a time. It returns the first ancestor of type T, or null on
    /// reaching the root.
    /// </summary>
    public static T? GetParent<T>(this DependencyObject? child) where T : lhPropertyBase
    {

        //Get Parent element
        DependencyObject parentObject = VisualTreeHelper.GetParent(child);
        //Bounds
        if (parentObject == null) return null;
        //Check type of Parent Object
        T parent = parentObject as T;
        if (parent != null)
        {
            {
                return parent;
            }
        }
        else
        {
            return GetParent<T>(parentObject);
        }
    }
    /// <summary>
    /// Returns an empty string when no such ancestor exists.
    /// </summary>
    public static string GetParentName<T>(this DependencyObject? child) where T : lhPropertyBase
    {
        T par = GetParent<T>(child);
        if (par != null) return par.Name;
        return "";
    }

}
