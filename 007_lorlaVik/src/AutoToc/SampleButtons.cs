using System.Windows;
using System.Windows.Controls;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Runtime;
using Autodesk.AutoCAD.Internal;
using static lorlaVik.AutoCad.AcCore;
using static lorlaVik.AutoCad.AcDataRecord;
using static lorlaVik.AutoCad.AcDialogs;
using static lorlaVik.AutoCad.AcDocCollection;
using static lorlaVik.AutoCad.AcDocEditor;
using static lorlaVik.AutoCad.AcDocEditorEx;
using static lorlaVik.AutoCad.AcEditorSelection;
using static lorlaVik.AutoCad.AcEntities;
using static lorlaVik.AutoCad.AcExceptionFilter;
using static lorlaVik.AutoCad.AcLayer;
using static lorlaVik.AutoCad.AcLayout;
using static lorlaVik.AutoCad.AcTransform;
using static lorlaVik.AutoCad.AcUI;
using static lorlaVik.AutoCad.AcValues;
using static lorlaVik.WinForm.Dialogs;

using static lorlaVik.AutoCad.AcRegAppTable;

using AcApp = Autodesk.AutoCAD.ApplicationServices.Application;
using lorlaVik.AutoCad;
using lorlaVik;
using lorlaVik.Controls;
using lorlaVik.WinForm;
using Autodesk.AutoCAD.Geometry;
using lorlaVik.Utilities;

namespace AutoToc
{
    /// <summary>
    /// Interaction logic for SampleButtons.xaml
    /// </summary>
    public partial class SampleButtons : UserControl
    {
	}
}
