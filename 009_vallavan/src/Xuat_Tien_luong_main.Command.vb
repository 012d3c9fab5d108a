Imports Autodesk.AutoCAD.ApplicationServices

Partial Public Class Xuat_Tien_luong_main
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Registers the AutoCAD command XTL_VALLAVAN; as an instance method, AutoCAD creates its own
    ''' instance of this class per document, separate from the dialog built below.
    ''' </summary>
    <Autodesk.AutoCAD.Runtime.CommandMethod("XTL_VALLAVAN")> Public Sub Xuat_tien_luong()
        Using the_Form As New Xuat_Tien_luong_main
            ' Shows the dialog modally over AutoCAD, blocking the command until it closes.
            Application.ShowModalDialog(the_Form)
        End Using
    End Sub

End Class
