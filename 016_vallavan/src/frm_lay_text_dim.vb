' Registers an AutoCAD command that opens a form holding ten layer combo boxes, each paired with a
' button and a label. On load the combos are filled and then saved form settings are restored.
' After that, each combo's selection change passes its own text, its paired button, the combo
' itself and its label's text to ChangeButtonColor1.
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Partial Public Class frm_lay_text_dim
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The command method is an instance member, yet it opens a separate new form rather than using
    ''' the instance that runs the command.
    ''' </summary>
    <CommandMethod("TLL_VALLAVAN")>
    Public Sub Test()
        ' Show returns at once because the form is modeless, so the document lock ends with this
        ' Using block, before the user works in the form.
        Using Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.LockDocument()
            Dim aForm As New frm_lay_text_dim
            aForm.Show()
        End Using
    End Sub
    Private Sub frm_lay_text_dim_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        ' The combos are filled first, so RestoreFormSetting is applied to lists that already hold
        ' their items.
        Add_ten_layer_cob()
        RestoreFormSetting(Me)
    End Sub

    Private Sub cob_lay1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cob_lay1.SelectedIndexChanged
        ChangeButtonColor1(cob_lay1.Text, Button1, cob_lay1, Label5.Text)
    End Sub

    Private Sub cob_lay2_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cob_lay2.SelectedIndexChanged
        ChangeButtonColor1(cob_lay2.Text, Button2, cob_lay2, Label20.Text)
    End Sub

    Private Sub cob_lay3_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cob_lay3.SelectedIndexChanged
        ChangeButtonColor1(cob_lay3.Text, Button3, cob_lay3, Label22.Text)
    End Sub

    Private Sub cob_lay4_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cob_lay4.SelectedIndexChanged
        ChangeButtonColor1(cob_lay4.Text, Button4, cob_lay4, Label24.Text)
    End Sub

    Private Sub cob_lay5_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cob_lay5.SelectedIndexChanged
        ChangeButtonColor1(cob_lay5.Text, Button5, cob_lay5, Label26.Text)
    End Sub
    Private Sub cob_lay6_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cob_lay6.SelectedIndexChanged
        ChangeButtonColor1(cob_lay6.Text, Button6, cob_lay6, Label28.Text)
    End Sub

    ''' <summary>
    ''' Label numbers do not follow combo numbers here: combos 7 to 10 use Label27, Label25, Label23
    ''' and Label21, so check the pairing before copying a handler.
    ''' </summary>
    Private Sub cob_lay7_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cob_lay7.SelectedIndexChanged
        ChangeButtonColor1(cob_lay7.Text, Button7, cob_lay7, Label27.Text)
    End Sub
    Private Sub cob_lay8_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cob_lay8.SelectedIndexChanged
        ChangeButtonColor1(cob_lay8.Text, Button8, cob_lay8, Label25.Text)
    End Sub
    Private Sub cob_lay9_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cob_lay9.SelectedIndexChanged
        ChangeButtonColor1(cob_lay9.Text, Button9, cob_lay9, Label23.Text)
    End Sub

    Private Sub cob_lay10_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cob_lay10.SelectedIndexChanged
        ChangeButtonColor1(cob_lay10.Text, Button10, cob_lay10, Label21.Text)
    End Sub

End Class
