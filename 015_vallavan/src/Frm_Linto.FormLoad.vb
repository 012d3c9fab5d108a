' An AutoCAD command opens a new form instance, whose Load handler calls RestoreFormSetting on it
' and then Khoi_Tao_sxcad.
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.LayerManager
Imports Autodesk.AutoCAD.Runtime
Partial Public Class Frm_Linto
    Inherits System.Windows.Forms.Form


#Region "from load"
    Private Sub Frm_Linto_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        RestoreFormSetting(Me)
        Khoi_Tao_sxcad()
    End Sub

    <CommandMethod("LTO_VALLAVAN_CU")>
    Public Sub Ve_Lanhto()
        Dim form As New Frm_Linto()
        ' Show is modeless, so the command returns while the form stays open.
        form.Show()
    End Sub
#End Region


End Class
