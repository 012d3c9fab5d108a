' Defines an AutoCAD command that shows a new main_thang form modally.
#Region " Imports "
Imports vallavan.my_function
Imports System.Data.SqlClient
Imports MySql.Data.MySqlClient
Imports Autodesk.AutoCAD.Runtime
#End Region

Partial Public Class main_thang
    Inherits System.Windows.Forms.Form

    <CommandMethod("VCT_VALLAVAN")>
    Public Sub VeThang()
        Dim frm As New main_thang
        Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(frm)
        ' Runs after the modal dialog closes, releasing the form's resources.
        frm.Dispose()

    End Sub
End Class
