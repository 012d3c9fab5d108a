/*
 * SelectableObject pairs any value with a mutable IsSelected flag, for example to back a check
 * list. The one-argument constructor leaves the item unselected, and the two-argument one sets the
 * flag straight away. ObjectData can be replaced later through its setter.
 */
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using System.Drawing;
using System.Windows;
using System.Windows.Controls;
using Autodesk.AutoCAD.Runtime;
using Application = Autodesk.AutoCAD.ApplicationServices.Application;
using Point = Autodesk.AutoCAD.Geometry.Point3d;

namespace lorlaVik.AutoCad.BaseObject
{
    public class SelectableObject<T>
    {
        public bool IsSelected { get; set; }
        public T ObjectData { get; set; }
        // Constructor
        public SelectableObject(T objectData)
        {
            ObjectData = objectData;
            IsSelected = false;
        }

        // Constructor that takes a boolean parameter to set the IsSelected property as well
        public SelectableObject(T objectData, bool isSelected)
        {
            IsSelected = isSelected;
            ObjectData = objectData;
        }

    }
}
