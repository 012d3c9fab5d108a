' Reads footing dimensions stored as extended data on a selected line, computes concrete volumes
' and a second set of quantities for a strip footing, and passes each formula string and total to
' a table-drawing routine at a picked point. The command reads all data inside one transaction
' before any arithmetic, so if several lines carry the data, the last one read supplies every
' value. The remaining handlers belong to the form: closing it, opening web links from picture
' boxes, and enlarging a picture box on hover while the shared field initialSize holds the size to
' restore on leave.
Imports Autodesk.AutoCAD.Ribbon
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Partial Public Class Xuat_Tien_luong_main
    Inherits System.Windows.Forms.Form

#Region "Móng băng kết cấu"
    ''' <summary>
    ''' The command runs from the AutoCAD command line, independent of whether the form is open.
    ''' </summary>
    <CommandMethod("XUATTLMBKC")>
    Public Sub xuat_tien_luong_MBKC()

        ' Any runtime error, such as a short field list, a non-numeric field or a zero coefficient,
        ' stops the command and writes the error to the command line without producing the table.
        On Error GoTo Loi_xuat_tien_luong
        ' All sixteen values start at zero, so a selection with no matching line leaves Rong_Mong
        ' at 0 and the first division below raises the error handler.
        Dim Rong_Mong, Day_CD1, Cao_CD1, rong_CD1, Rong_Mong2, Day_CD2, Cao_CD2, rong_CD2, Rong_Mong3, Day_CD3, Cao_CD3, rong_CD3, Rong_MB_SND, rong_sanbt1, H_SB_RANH1, H_SB_RANH2 As Decimal
        Dim ed As Editor = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor

        ' If the user cancels, the result holds no selection set, and the check below ends the
        ' command silently.
        Dim selRes As PromptSelectionResult = ed.GetSelection()
        Dim sSet As SelectionSet = selRes.Value

        If sSet Is Nothing OrElse sSet.Count = 0 Then
            Exit Sub
        End If

        Dim db As Database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
        ' Objects are opened for read only, and the Using block ends the transaction without a
        ' Commit.
        Using trans As Transaction = db.TransactionManager.StartTransaction()
            For Each so As SelectedObject In sSet
                Dim obj As Entity = trans.GetObject(so.ObjectId, OpenMode.ForRead)
                ' The exact runtime type name is compared, so only plain Line entities are read
                ' and every other selected entity is skipped.
                If obj.GetType().Name = "Line" Then
                    Dim ln As Line = obj
                    Dim dbObj As DBObject = trans.GetObject(ln.ObjectId, OpenMode.ForRead)
                    ' Lines without extended data for this application return Nothing and are
                    ' skipped.
                    Dim filRes As ResultBuffer = dbObj.GetXDataForApplication(XData_MAT_BANG_KET_CAU)
                    If filRes IsNot Nothing Then
                        Dim str As String = ""
                        For Each tv As TypedValue In filRes
                            ' Type code 1000 is an extended-data ASCII string; if several exist,
                            ' the last one wins.
                            If tv.TypeCode = 1000 Then
                                str = tv.Value
                            End If
                        Next
                        ' The string must hold at least sixteen "^"-separated fields; with fewer,
                        ' or with an empty string, indexing past the end jumps to the error
                        ' handler.
                        Dim RebarData() As String = str.Split("^")
                        ' Fields 0, 4, 8 and 12 are taken as they stand, while the others are
                        ' divided by 1000, so a stored "400" becomes 0.4.
                        Rong_Mong = CDbl(RebarData(0))
                        Day_CD1 = RebarData(1) / 1000
                        Cao_CD1 = RebarData(2) / 1000
                        rong_CD1 = RebarData(3) / 1000
                        Rong_Mong2 = CDbl(RebarData(4))
                        Day_CD2 = RebarData(5) / 1000
                        Cao_CD2 = RebarData(6) / 1000
                        rong_CD2 = RebarData(7) / 1000
                        Rong_Mong3 = CDbl(RebarData(8))
                        Day_CD3 = RebarData(9) / 1000
                        Cao_CD3 = RebarData(10) / 1000
                        rong_CD3 = RebarData(11) / 1000
                        Rong_MB_SND = CDbl(RebarData(12))
                        rong_sanbt1 = RebarData(13) / 1000
                        H_SB_RANH1 = RebarData(14) / 1000
                        H_SB_RANH2 = RebarData(15) / 1000
                    End If
                End If
            Next
        End Using

'---------------------------Thể tích bê tông-------------------------------------------------------
        Dim TTBTLR As Decimal = Math.Round(Rong_MB_SND / Rong_Mong * rong_sanbt1 * 2 * (H_SB_RANH1 + H_SB_RANH2) - Rong_Mong * rong_CD1 * 2 * (H_SB_RANH1 + H_SB_RANH2), 3)
        ' The formula text repeats the expression above term by term with the actual values, and
        ' ends with the rounded result, so the table shows how each number was reached.
        Dim ctTTBTLR As String = Rong_MB_SND / Rong_Mong & "*" & rong_sanbt1 & "*" & 2 & "*(" & H_SB_RANH1 & "+" & H_SB_RANH2 & ")-" & Rong_Mong & "*" & rong_CD1 & "*" & 2 & "*(" & H_SB_RANH1 & "+" & H_SB_RANH2 & ") = " & TTBTLR

'---------------------------Thể tích bê tông cổ móng----------------------------------------------
        Dim TTBTCM As Decimal = Math.Round((Rong_Mong3 * Day_CD3 * (Cao_CD3 + 2 * rong_CD3) + Rong_Mong2 * Day_CD2 * (Cao_CD2 + 2 * rong_CD2)) - (Rong_MB_SND * (rong_CD2 * 2 * (H_SB_RANH1 + H_SB_RANH2))), 3)
        ' The subtracted term scales by Rong_MB_SND directly, unlike the earlier volume, which
        ' scales by the ratio Rong_MB_SND / Rong_Mong.
        Dim CTTTBTCM As String = Rong_Mong3 & "*" & Day_CD3 & "*(" & Cao_CD3 & "+" & 2 & "*" & rong_CD3 & ")+" & Rong_Mong2 & "*" & Day_CD2 & "*(" & Cao_CD2 & "+" & 2 & "*" & rong_CD2 & ")-" & Rong_MB_SND & "*(" & rong_CD2 & "*" & 2 & "*(" & H_SB_RANH1 & "+" & H_SB_RANH2 & ")) = " & TTBTCM

'----------------------------Thể tích bê tông giằng móng-----------------------------------------------------
        Dim TTBTGM As Decimal = Math.Round(Rong_Mong * (Day_CD1 * Cao_CD1 + 2 * rong_CD1 * (Day_CD1 + Cao_CD1) - Rong_MB_SND / Rong_Mong * H_SB_RANH1 * H_SB_RANH2 - Rong_Mong3 * Day_CD3 * Cao_CD3 - Rong_Mong2 * Day_CD2 * Cao_CD2), 3)
        ' If Rong_Mong is 0, the Decimal division throws and the command stops with a message.
        Dim CTTTBTGM As String = Rong_Mong & "*(" & Day_CD1 & "*" & Cao_CD1 & "+" & 2 & "*" & rong_CD1 & "*(" & Day_CD1 & "+" & Cao_CD1 & ")-" & Rong_MB_SND / Rong_Mong & "*" & H_SB_RANH1 & "*" & H_SB_RANH2 & "-" & Rong_Mong3 & "*" & Day_CD3 & "*" & Cao_CD3 & "-" & Rong_Mong2 & "*" & Day_CD2 & "*" & Cao_CD2 & ") = " & TTBTGM

'--------------------------------------------------------------------------------
        Dim Tong_the_tich_bt As Decimal = TTBTLR + TTBTCM + TTBTGM

'----------------------------------------------------------------------------------
        Dim TTVNTNLR As Decimal = Math.Round(Rong_MB_SND / Rong_Mong * (rong_sanbt1 * H_SB_RANH1 * H_SB_RANH2 - Rong_Mong * rong_CD1 * H_SB_RANH1 * H_SB_RANH2), 3)
        ' Each term is multiplied by the ratio Rong_MB_SND / Rong_Mong, printed as a single
        ' computed number rather than as the division.
        Dim ctTTVNTNLR As String = Rong_MB_SND / Rong_Mong & "*(" & rong_sanbt1 & "*" & H_SB_RANH1 & "*" & H_SB_RANH2 & "-" & Rong_Mong & "*" & rong_CD1 & "*" & H_SB_RANH1 & "*" & H_SB_RANH2 & ") = " & TTVNTNLR
'--------------------------------------------------------------------------------------------------------
        Dim TTVNTNCM As Decimal = Math.Round(Rong_Mong * ((Rong_Mong3 * Day_CD3 * Cao_CD3 * rong_CD3) + (Rong_Mong2 * Day_CD2 * Cao_CD2 * rong_CD2)) - (Rong_MB_SND * rong_CD2 * H_SB_RANH1 * H_SB_RANH2), 3)
        Dim CTTTVNTNCM As String = Rong_Mong & "*((" & Rong_Mong3 & "*" & Day_CD3 & "*" & Cao_CD3 & "*" & rong_CD3 & ")+(" & Rong_Mong2 & "*" & Day_CD2 & "*" & Cao_CD2 & "*" & rong_CD2 & "))-(" & Rong_MB_SND & "*" & rong_CD2 & "*" & H_SB_RANH1 & "*" & H_SB_RANH2 & ") = " & TTVNTNCM
        '-------------------------------------------
        Dim TTVNTNGM As Decimal = Math.Round(Rong_Mong * Day_CD1 * Cao_CD1 * rong_CD1, 3)
        Dim ctTTVNTNGM As String = Rong_Mong & "*" & Day_CD1 & "*" & Cao_CD1 & "*" & rong_CD1 & " = " & TTVNTNGM
        '--------------------------------------------------

        Dim Tong_VNTN As Decimal = TTVNTNLR + TTVNTNCM + TTVNTNGM

        ' The X and Y of pt are read right after this call to place the table.
        Call ChonDiemChen(Point3d.Origin, pt, {"Chọn vị trí đặt bảng dự toán móng băng"})
        ' The three formula strings and their total are passed in the same order for each group.
        Call EX_DT_TL_MBKC(pt.X, pt.Y, "KL_MAT_BANG_KET_CAU", ctTTBTLR, CTTTBTCM, CTTTBTGM, Tong_the_tich_bt, ctTTVNTNLR, CTTTVNTNCM, ctTTVNTNGM, Tong_VNTN)
        ' Without this exit, a successful run would fall through into the error label and print a
        ' failure message.
        Exit Sub

Loi_xuat_tien_luong:
        ' Err.Description carries the runtime error text, such as a conversion or index error from
        ' the field parsing.
        Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(vbLf & "Không xuất được bảng dự toán: " & Err.Description)
    End Sub

#End Region


#Region "FORM Sub " 'Link năm 2023

    ''' <summary>
    ''' Closing the form does not affect the command above, which does not use the form.
    ''' </summary>
    Private Sub btnExit_Click(sender As Object, e As EventArgs) Handles btnExit.Click
        Me.Close()
    End Sub
#Region " Social Picture box"
    Private Sub pic_vallaVan_Click(sender As Object, e As EventArgs) Handles pic_vallaVan.Click
        ' The link fields are opened with the system's default handler for their value.
        Process.Start(link_WB)
    End Sub

    Private Sub Pic_facebook_Click(sender As Object, e As EventArgs) Handles Pic_facebook.Click
        Process.Start(link_FB)
    End Sub

    Private Sub pic_zalo_Click(sender As Object, e As EventArgs) Handles pic_zalo.Click
        Process.Start(link_ZL)
    End Sub

    Private Sub pic_youtube_Click(sender As Object, e As EventArgs) Handles pic_youtube.Click
        Process.Start(link_YTB)
    End Sub

    ''' <summary>
    ''' Size(Width * 0.1, Height * 0.1) converts Doubles to Integers with banker's rounding, so a
    ''' width of 50 grows by 5 while a width of 45 grows by 4.
    ''' </summary>
    Private Sub pic_vallaVan_MouseEnter(sender As Object, e As EventArgs) Handles pic_vallaVan.MouseEnter
        ' Lưu kích thước ban đầu của PictureBox
        initialSize = pic_vallaVan.Size
        ' Tính toán kích thước mới (ví dụ, tăng 10%)
        Dim newSize As Size = New Size(pic_vallaVan.Width * 0.1, pic_vallaVan.Height * 0.1)
        ' Đặt kích thước mới cho PictureBox
        pic_vallaVan.Size += newSize
    End Sub

    ''' <summary>
    ''' Restoring depends on initialSize having been set by this picture box's own MouseEnter; all
    ''' four picture boxes share that one field.
    ''' </summary>
    Private Sub pic_vallaVan_MouseLeave(sender As Object, e As EventArgs) Handles pic_vallaVan.MouseLeave
        ' Khôi phục kích thước ban đầu của PictureBox
        pic_vallaVan.Size = initialSize
    End Sub
    ''' <summary>
    ''' The hover growth follows the same 10% rule as the other picture boxes.
    ''' </summary>
    Private Sub pic_zalo_MouseEnter(sender As Object, e As EventArgs) Handles pic_zalo.MouseEnter
        ' Lưu kích thước ban đầu của PictureBox
        initialSize = pic_zalo.Size
        ' Tính toán kích thước mới (ví dụ, tăng 10%)
        Dim newSize As Size = New Size(pic_zalo.Width * 0.1, pic_zalo.Height * 0.1)
        ' Đặt kích thước mới cho PictureBox
        pic_zalo.Size += newSize
    End Sub

    Private Sub pic_zalo_MouseLeave(sender As Object, e As EventArgs) Handles pic_zalo.MouseLeave
        ' Khôi phục kích thước ban đầu của PictureBox
        pic_zalo.Size = initialSize
    End Sub
    ''' <summary>
    ''' The hover growth follows the same 10% rule as the other picture boxes.
    ''' </summary>
    Private Sub pic_youtube_MouseEnter(sender As Object, e As EventArgs) Handles pic_youtube.MouseEnter
        ' Lưu kích thước ban đầu của PictureBox
        initialSize = pic_youtube.Size
        ' Tính toán kích thước mới (ví dụ, tăng 10%)
        Dim newSize As Size = New Size(pic_youtube.Width * 0.1, pic_youtube.Height * 0.1)
        ' Đặt kích thước mới cho PictureBox
        pic_youtube.Size += newSize
    End Sub

    Private Sub pic_youtube_MouseLeave(sender As Object, e As EventArgs) Handles pic_youtube.MouseLeave
        ' Khôi phục kích thước ban đầu của PictureBox
        pic_youtube.Size = initialSize
    End Sub
    ''' <summary>
    ''' The hover growth follows the same 10% rule as the other picture boxes.
    ''' </summary>
    Private Sub Pic_facebook_MouseEnter(sender As Object, e As EventArgs) Handles Pic_facebook.MouseEnter
        ' Lưu kích thước ban đầu của PictureBox
        initialSize = Pic_facebook.Size
        ' Tính toán kích thước mới (ví dụ, tăng 10%)
        Dim newSize As Size = New Size(Pic_facebook.Width * 0.1, Pic_facebook.Height * 0.1)
        ' Đặt kích thước mới cho PictureBox
        Pic_facebook.Size += newSize
    End Sub

    Private Sub Pic_facebook_MouseLeave(sender As Object, e As EventArgs) Handles Pic_facebook.MouseLeave
        ' Khôi phục kích thước ban đầu của PictureBox
        Pic_facebook.Size = initialSize
    End Sub


#End Region
    Private Sub LinkLabel111_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabel111.LinkClicked
        ' Marking the link visited changes its colour to the label's visited-link colour before
        ' the video address opens.
        LinkLabel111.LinkVisited = True
        System.Diagnostics.Process.Start("https://youtu.be/EXAMPLE00001")
    End Sub

#End Region

End Class
