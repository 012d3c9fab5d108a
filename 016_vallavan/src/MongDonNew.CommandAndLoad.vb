' Registers an AutoCAD command that opens this form as a modal dialog; loading the form restores
' saved settings, resets the shared lists and applies the stored language.
Imports Autodesk.AutoCAD.ApplicationServices

Partial Public Class MongDonNew
  Inherits Windows.Forms.Form

  <Autodesk.AutoCAD.Runtime.CommandMethod("VMD_SXCAD")>
  Public Sub Ve_Mong_Don()

    Dim f As New MongDonNew
    Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(f)
    ' ShowModalDialog returns only after the form closes, so the form is disposed after use.
    f.Dispose()
    Dim ed As Autodesk.AutoCAD.EditorInput.Editor
    ed = Core.Application.DocumentManager.MdiActiveDocument.Editor
    ed.WriteMessage(vbLf & "sxCAD chúc bạn làm việc hiệu quả *_*")

  End Sub

  Private Sub MongDonNew_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    RestoreFormSetting(Me)
    Khoi_Tao_sxcad()
    HamLuong()
    Ve_Hinh_Thep_co_cot()

    ' Both shared lists are replaced on each load, dropping earlier entries.
    SYS_LIST_VMD_new = New List(Of VMDNew)
    SYS_LIST_MONG_DON_NEW = New List(Of Mong_Don_New)

    Me.KeyPreview = True

    TextboxtLoaitru = txtName_md

    ChiChoNhapSo(Me)
    ' --- Load language setting ---
    CapNhatNgonNgu()
    Dim lang As String = GetSetting("sxCAD", "MongDonNew", "Language", "VI")
    ' Any stored value other than "EN", including the "VI" default, leaves English off.
    isEnglish = (lang = "EN")

    If isEnglish Then
      CapNhatNgonNgu()
      btn_EN_VN.Text = "VI"
    End If

  End Sub

End Class
