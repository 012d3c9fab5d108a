' Reads foundation dimensions stored as extended data on selected lines, builds quantity formulas
' from them, and passes them to a table writer at a point the user picks. The shared routine runs
' its steps in a fixed order: selection, reading inside a transaction, calculation, point pick,
' then output. The form handlers reload the pile grid or start another quantity routine.
Imports sxCADForm
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput

Partial Public Class frmMainPFD
    Inherits System.Windows.Forms.Form

    Public Shared Sub xuat_tien_luong_mong_coc()
        ' Any runtime error jumps to the empty label, so the routine ends with no output. This
        ' includes a cancelled selection, where the Value is Nothing, and a field string that is
        ' too short or not numeric.
        On Error GoTo Loi_du_lieu
        Dim Bra As Decimal
        Dim Lma As Decimal
        Dim Hmb As Decimal
        Dim Bra1 As Decimal
        Dim Lma1 As Decimal

        Dim Hc As Decimal
        Dim Be As Decimal
        Dim Le As Decimal
        Dim He As Decimal

        Dim ed As Autodesk.AutoCAD.EditorInput.Editor = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor

        Dim oPSR As PromptSelectionResult = ed.GetSelection()
        Dim oSS As SelectionSet = oPSR.Value
        ' An empty selection exits before any transaction is opened.
        If oSS.Count = 0 Then Exit Sub

        Dim rv_dulieu_xdata As ResultBuffer
        Dim db = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
        Using tr As Transaction = db.TransactionManager.StartTransaction

            ' Each matching line overwrites the dimension variables, so the last one processed
            ' supplies the values. If no line matches, they all stay zero.
            For Each idStruct As SelectedObject In oSS
                Dim ent As Entity = tr.GetObject(idStruct.ObjectId, OpenMode.ForRead)
                ' Only entities whose runtime type name is exactly Line are examined. Every other
                ' entity is skipped.
                If ent.GetType().Name = "Line" Then
                    Dim Id As ObjectId
                    Dim ln As Line = ent
                    Id = ln.ObjectId
                    Dim DbjObject2 As DBObject = tr.GetObject(Id, OpenMode.ForRead)
                    rv_dulieu_xdata = DbjObject2.GetXDataForApplication(mdl_mongdon.XData_MONGCOC)
                    If rv_dulieu_xdata <> Nothing Then
                        Dim str_DL As String = ""

                        Dim dt As String()

                        ' If the data holds several string entries (type code 1000), only the last
                        ' one is kept.
                        For Each tv As TypedValue In rv_dulieu_xdata
                            If tv.TypeCode = 1000 Then
                                str_DL = tv.Value
                            End If
                        Next
                        dt = str_DL.Split("^"c)

                        ' Fields 0 to 7 are divided by 1000, while field 8 (He) is used as stored.
                        Bra = CDbl(dt(0)) / 1000
                        Lma = CDbl(dt(1)) / 1000
                        Hmb = CDbl(dt(2)) / 1000

                        Bra1 = CDbl(dt(3)) / 1000
                        Lma1 = CDbl(dt(4)) / 1000
                        Hc = CDbl(dt(5)) / 1000

                        Be = CDbl(dt(6)) / 1000
                        Le = CDbl(dt(7)) / 1000
                        He = CDbl(dt(8))

                    End If


                End If

            Next
        End Using
        '
        Dim S1 As String
        Dim V1 As Decimal

        Dim S2 As String
        Dim S21 As String
        Dim V2 As Decimal

        Dim S3 As String
        Dim V3 As Decimal

        Dim S4 As String
        Dim S41 As String
        Dim V4 As Decimal

        ' With Bra=1.2 and Lma=1.5, V1 = 1.4*1.7*0.1 = 0.238.
        S1 = (Bra + 0.2) & "*" & (Lma + 0.2) & "*" & 0.1 & " = " & Math.Round(((Bra + 0.2) * (Lma + 0.2) * 0.1), 3)
        V1 = Math.Round(((Bra + 0.2) * (Lma + 0.2) * 0.1), 3)
        S2 = 2 & "*(" & Bra & "+" & Lma & ")*" & Hmb & " = " & Math.Round(((2 * (Bra + Lma)) * Hmb), 3)
        S21 = 2 & "*(" & Hc & "+" & Be & ")*" & Le & " = " & Math.Round(((2 * (Hc + Be)) * Le), 3)
        ' V2 adds the two rounded-formula terms and rounds once, so it can differ slightly from
        ' the sum of the displayed values.
        V2 = Math.Round((((2 * (Bra + Lma)) * Hmb) + ((2 * (Hc + Be)) * Le)), 3)

        S3 = (Math.Round(He, 3) & " = " & Math.Round(He, 3))
        V3 = (Math.Round(He, 3))

        S4 = "((" & Bra & "*" & Lma & ")-(" & Bra1 & "*" & Lma1 & "))*" & Hmb & " = " & Math.Round(((Bra * Lma - (Bra1 * Lma1)) * Hmb), 3)
        S41 = (Hc & "*" & Be & "*" & Le & " = " & Math.Round((Hc * Be * Le), 3))
        ' V4 is the outer plan area minus the inner area, times Hmb, plus the Hc*Be*Le block.
        V4 = Math.Round((((Bra * Lma - (Bra1 * Lma1)) * Hmb) + (Hc * Be * Le)), 3)
        ' The picked point is stored in mdl_mongdon.pt, and the next call reads its X and Y.
        mdl_mongdon.ChonDiemChen(Point3d.Origin, mdl_mongdon.pt, "Chọn vị trí đặt bảng dự toán móng cọc")
        xuat_tien_luong_ra_cad.EX_DT_MCOC(mdl_mongdon.pt.X, mdl_mongdon.pt.Y, 2, S1, V1, S2, S21, V2, S3, V3, S4, S41, V4)
        Exit Sub
Loi_du_lieu:

    End Sub


    Private Sub Button18_Click(sender As System.Object, e As System.EventArgs) Handles Button18.Click

        ' Clearing the rows first means Get_Data fills an empty grid.
        Me.dataPILE_Pile.Rows.Clear()
        Get_Data()
    End Sub

    Private Sub LinkLabel111_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel111.LinkClicked
        LinkLabel111.LinkVisited = True
        System.Diagnostics.Process.Start("https://www.youtube.com/playlist?list=EXAMPLE_PLAYLIST_ID")
    End Sub

    Private Sub Button20_Click(sender As System.Object, e As System.EventArgs) Handles Button20.Click
        Lay_Khoi_luong_mong_coc()
    End Sub
End Class
