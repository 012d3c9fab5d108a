' Registers the AutoCAD command XTL1_VALLAVAN, which opens a new instance of this form as a modal
' dialog.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.ApplicationServices
Imports System.Data.OleDb
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Partial Public Class Xuat_Tien_luong_main
    Inherits System.Windows.Forms.Form

    'NGON NGU LAP TRINH VISUAL BASIC
    <CommandMethod("XTL1_VALLAVAN")>
    Public Sub Xuat_tien_luong()
        Using form As New Xuat_Tien_luong_main()
            ' Blocks until the dialog closes; the Using block then disposes the form.
            Application.ShowModalDialog(form)
        End Using
    End Sub
End Class
