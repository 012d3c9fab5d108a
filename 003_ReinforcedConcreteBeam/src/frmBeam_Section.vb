''' <summary>
''' Editor of a beam given by its section (one typical section, its bars and stirrups).
''' Beam_Section_Save reads the fields and stores the beam.
''' </summary>
Public Class frmBeam_Section

    Private Sub butOK_Click(sender As Object, e As EventArgs) Handles butOK.Click
        Dim Done As Boolean
        Beam_Section_Save(Done)
        If Done = True Then Me.Close()
    End Sub

    Private Sub butCancel_Click(sender As Object, e As EventArgs) Handles butCancel.Click
        Me.Close()
    End Sub
End Class
