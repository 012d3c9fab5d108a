' Shows one dialog that edits either a wall opening or a lid opening, chosen by the kind string.
' The constructor binds one data object and fills the four boxes from it. OK parses the boxes back
' into that same object, sets Saved and closes. Cancel closes without touching the data.
Imports System.Windows

Public Class OpeningEditWindow
    ''' <summary>
    ''' Read again by btnOK_Click so both agree on which object the boxes map to; only the exact
    ''' string "Wall" selects the wall case, any other value means lid.
    ''' </summary>
    Private ReadOnly _kind As String

    Public Property WallData As BE_NUOC_3D.WallOpeningData
    Public Property LidData As BE_NUOC_3D.SlabOpeningData

    ''' <summary>
    ''' Stays False unless OK gets through every assignment; Cancel or closing the window leaves it
    ''' False.
    ''' </summary>
    Public ReadOnly Property Saved As Boolean = False

    Public Sub New(kind As String,
                   Optional wallData As BE_NUOC_3D.WallOpeningData = Nothing,
                   Optional lidData As BE_NUOC_3D.SlabOpeningData = Nothing)
        InitializeComponent()
        _kind = kind

        If kind = "Wall" Then
            ' điền giá trị vào
            Me.WallData = If(wallData, New BE_NUOC_3D.WallOpeningData())

            Me.lblTitle.Text = "Ô thủng tường bể"
            Me.lblField1.Text = "Vị trí dọc tường - mép trái ô thủng (mm):"
            Me.lblField2.Text = "Cao độ Z - mép dưới ô thủng, từ đáy (mm):"
            ' Format "0" shows whole millimetres, so a stored 12.6 appears as 13 and is written
            ' back as 13 if OK is pressed.
            Me.txtField1.Text = Me.WallData.PosAlongWall.ToString("0")
            Me.txtField2.Text = Me.WallData.ZHeight.ToString("0")
            Me.txtField3.Text = Me.WallData.Width.ToString("0")
            Me.txtField4.Text = Me.WallData.Height.ToString("0")
            Me.lblHint.Text = "Vị trí dọc tường tính từ đầu trục nhỏ nhất đến MÉP TRÁI ô thủng " &
            "(không phải tâm). Z tính từ mặt đáy bể đến MÉP DƯỚI ô thủng."
        Else
            ' điền giá trị vào
            Me.LidData = If(lidData, New BE_NUOC_3D.SlabOpeningData())
            Me.lblTitle.Text = "Ô thủng nắp bể"
            Me.lblField1.Text = "Toạ độ X (mm):"
            Me.lblField2.Text = "Toạ độ Y (mm):"
            Me.txtField1.Text = Me.LidData.X.ToString("0")
            Me.txtField2.Text = Me.LidData.Y.ToString("0")
            Me.txtField3.Text = Me.LidData.Width.ToString("0")
            Me.txtField4.Text = Me.LidData.Height.ToString("0")
            Me.lblHint.Text = "X, Y là góc trái-dưới ô thủng, theo hệ toạ độ lưới trục."
        End If
    End Sub

    Private Sub btnOK_Click(sender As Object, e As RoutedEventArgs)
        Try
            If _kind = "Wall" Then
                ' Val reads only a leading number and gives 0 when there is none, so "abc" saves 0
                ' and "250mm" saves 250 without raising an error.
                Me.WallData.PosAlongWall = Val(Me.txtField1.Text)
                Me.WallData.ZHeight = Val(Me.txtField2.Text)
                Me.WallData.Width = Val(Me.txtField3.Text)
                Me.WallData.Height = Val(Me.txtField4.Text)
            Else
                Me.LidData.X = Val(Me.txtField1.Text)
                Me.LidData.Y = Val(Me.txtField2.Text)
                Me.LidData.Width = Val(Me.txtField3.Text)
                Me.LidData.Height = Val(Me.txtField4.Text)
            End If

            _Saved = True
            ' Setting DialogResult to True closes the modal window and makes ShowDialog return
            ' True to the caller.
            Me.DialogResult = True
        Catch ex As Exception
            MessageBox.Show("Lỗi khi lưu ô thủng: " & ex.Message, "Lỗi", MessageBoxButton.OK, MessageBoxImage.Error)
        End Try
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As RoutedEventArgs)
        Me.Close()
    End Sub
End Class
