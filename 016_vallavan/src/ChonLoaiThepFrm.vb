''' <summary>
''' Builds one image button per entry in Tao_Thep.MyPlugin.SteelInfos; clicking a button saves that
''' entry's Key to the settings under kpath and closes the form with OK.
''' </summary>
Public Class ChonLoaiThepFrm
    Dim kpath As String = "ByDemands\IXSATOR\TaoThep"
    Private Sub ChonLoaiThepFrm_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Dim i As Integer = 0
        For Each inf As Tao_Thep.SteelInfor In Tao_Thep.MyPlugin.SteelInfos
            Dim bt As New Button
            bt.Location = New Point(0, i)
            bt.Size = New Size(200, 60)
            bt.Visible = True
            bt.BackgroundImage = inf.Image
            bt.BackgroundImageLayout = ImageLayout.Stretch
            fPanel.Controls.Add(bt)
            i = i + 20
            AddHandler bt.Click,
                Function(s1, e1)
                    ' Each handler captures its own inf, so each button saves its own entry's Key.
                    SaveSetting(kpath, "TTH", "Selected", inf.Key)
                    Me.DialogResult = DialogResult.OK
                    Return True
                End Function
        Next


    End Sub
End Class
