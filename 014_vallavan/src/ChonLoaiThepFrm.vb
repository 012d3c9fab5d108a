''' <summary>
''' Fills fPanel with one button per entry of Tao_Thep.MyPlugin.SteelInfos when the form loads, each
''' showing that entry's image stretched over 200 by 60 pixels and placed 20 pixels below the
''' previous one. A click saves that entry's Key as the "TTH"/"Selected" Visual Basic setting under
''' kpath and closes the dialog with OK.
''' </summary>
Public Class ChonLoaiThepFrm
    Private kpath As String = "ByDemands\IXSATOR\TaoThep"
    Private Sub ChonLoaiThepFrm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim ct = 0

        For Each Frm In Tao_Thep.MyPlugin.SteelInfos
            Dim tmp As New Button()
            tmp.Location = New Point(0, ct)
            tmp.Size = New Size(200, 60)
            tmp.Visible = True
            tmp.BackgroundImage = Frm.Image()
            tmp.BackgroundImageLayout = ImageLayout.Stretch

            fPanel.Controls.Add(tmp)
            ct += 20
            AddHandler tmp.Click, Function(s As Object, ev As EventArgs)
                                      SaveSetting(kpath, "TTH", "Selected", Frm.Key)
                                      Me.DialogResult = Windows.Forms.DialogResult.OK
                                      Return True
                                  End Function
        Next
    End Sub

End Class
