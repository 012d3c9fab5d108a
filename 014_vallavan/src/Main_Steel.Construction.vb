' Form for steel work tied to the AutoCAD document active when the form is created; the designer
' builds and releases its controls.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Colors
Partial Public Class Main_Steel
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer

    Dim acDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
    ''' <summary>
    ''' Set once at construction, so it stays on that document's database if the user switches
    ''' drawings.
    ''' </summary>
    Dim acCurDb As Database = acDoc.Database
    Dim pt As Point3d = Point3d.Origin

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Runs in Finally so the base form is disposed even if releasing components throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
