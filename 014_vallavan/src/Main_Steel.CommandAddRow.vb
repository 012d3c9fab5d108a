' Adds an AutoCAD command that opens this form as a modal dialog, and lets the form append one
' steel member row to ListView1 from its input controls. AddList writes each row at the index held
' in the shared field n and then advances it, so n must stay equal to the ListView's item count.
' Each row carries a numeric section-type code and a dimension string taken from whichever inputs
' match the chosen section.
Imports Autodesk.AutoCAD.Runtime
Imports System.Drawing
Imports System.Windows.Forms
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Colors

Partial Public Class Main_Steel
    Inherits System.Windows.Forms.Form

#Region " VẼ THANH THÉP"
    ''' <summary>
    ''' Each run of the command builds a fresh form, shows it modally inside AutoCAD, and the Using
    ''' block disposes it once the dialog closes.
    ''' </summary>
    <CommandMethod("TKTH_VALLAVAN")>
    Public Sub VeThang()
        Using Module2 As New Main_Steel
            Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(Module2)
        End Using
    End Sub

#End Region
#Region " Khai báo ListView "

    Public Sub AddList()
        Me.ListView1.Items.Add(Me.txtSoHieu.Text)
        ' Items(n) only reaches the row just added if n equals the item count before the Add; if
        ' items are removed without resetting n, sub-items land on a wrong row or throw.
        Me.ListView1.Items(n).SubItems.Add(Me.CobQuyCach.Text)
        Me.ListView1.Items(n).SubItems.Add(Me.txtChieuDaiThanh.Text)
        Me.ListView1.Items(n).SubItems.Add(Me.txtSoLuongThanh.Text)
        Me.ListView1.Items(n).SubItems.Add(Me.txtSoLuongCauKien.Text)
        Me.ListView1.Items(n).SubItems.Add(Me.txtTongChieuDai.Text)
        Me.ListView1.Items(n).SubItems.Add(Me.txtTrongLuongCK.Text)

        ' The single-letter checks run first. For example, "L50X5" gets code 1, and its spec text
        ' is copied as the dimension.
        If Microsoft.VisualBasic.Left(Me.CobQuyCach.Text, 1) = "L" Then
            Me.ListView1.Items(n).SubItems.Add(1)
            Me.ListView1.Items(n).SubItems.Add(Me.CobQuyCach.Text)
        ElseIf Microsoft.VisualBasic.Left(Me.CobQuyCach.Text, 1) = "U" Then
            Me.ListView1.Items(n).SubItems.Add(2)
            Me.ListView1.Items(n).SubItems.Add(Me.CobQuyCach.Text)
        ElseIf Microsoft.VisualBasic.Left(Me.CobQuyCach.Text, 1) = "I" Then
            Me.ListView1.Items(n).SubItems.Add(3)
            Me.ListView1.Items(n).SubItems.Add(Me.CobQuyCach.Text)
        ElseIf Microsoft.VisualBasic.Left(Me.CobQuyCach.Text, 1) = "H" Then
            Me.ListView1.Items(n).SubItems.Add(4)
            Me.ListView1.Items(n).SubItems.Add(Me.CobQuyCach.Text)
        ElseIf CobQuyCach.Text = "Tổ hợp chữ L" Then
            Me.ListView1.Items(n).SubItems.Add(5)
            Me.ListView1.Items(n).SubItems.Add(Me.txtth_B.Text & "X" & Me.txtth_H.Text & "X" & Me.txtth_TF.Text & "X" & Me.txtth_TW.Text)
        ElseIf CobQuyCach.Text = "Tổ hợp chữ H" Then
            Me.ListView1.Items(n).SubItems.Add(6)
            Me.ListView1.Items(n).SubItems.Add(Me.txtth_B.Text & "X" & Me.txtth_H.Text & "X" & Me.txtth_TF.Text & "X" & Me.txtth_TW.Text)
        ElseIf CobQuyCach.Text = "Tổ hợp chữ T" Then
            Me.ListView1.Items(n).SubItems.Add(7)
            Me.ListView1.Items(n).SubItems.Add(Me.txtth_B.Text & "X" & Me.txtth_H.Text & "X" & Me.txtth_TF.Text & "X" & Me.txtth_TW.Text)
        ElseIf CobQuyCach.Text = "Tổ hợp chữ C/U" Then
            Me.ListView1.Items(n).SubItems.Add(8)
            Me.ListView1.Items(n).SubItems.Add(Me.txtth_B.Text & "X" & Me.txtth_H.Text & "X" & Me.txtth_TF.Text & "X" & Me.txtth_TW.Text)
        ElseIf CobQuyCach.Text = "Tổ hợp hộp" Then
            Me.ListView1.Items(n).SubItems.Add(9)
            Me.ListView1.Items(n).SubItems.Add(Me.txtth_B.Text & "X" & Me.txtth_H.Text & "X" & Me.txtth_TF.Text & "X" & Me.txtth_TW.Text)
        ElseIf CobQuyCach.Text = "Thép ống" Then
            Me.ListView1.Items(n).SubItems.Add(10)
            Me.ListView1.Items(n).SubItems.Add(Me.txtDKOng.Text & "X" & Me.txtDayOng.Text)
        ElseIf CobQuyCach.Text = "Thép bản" Then
            Me.ListView1.Items(n).SubItems.Add(11)
            Me.ListView1.Items(n).SubItems.Add(Me.txt_RongBan.Text & "X" & Me.txt_daiBan.Text & "X" & Me.txt_DayBan.Text)
        ElseIf CobQuyCach.Text = "Thép tròn" Then
            Me.ListView1.Items(n).SubItems.Add(12)
            Me.ListView1.Items(n).SubItems.Add("D" & Me.txtDkTron.Text)
        Else
            ' Unmatched specs get code 1 but no dimension sub-item, so such rows have one column
            ' fewer.
            Me.ListView1.Items(n).SubItems.Add(1)
        End If
        ' Advances n only after all sub-items are written.
        n += 1
    End Sub
#End Region

End Class
