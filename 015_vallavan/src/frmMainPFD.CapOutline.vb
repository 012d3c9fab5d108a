' Draws the plan outline of a pile cap in the active AutoCAD drawing's model space and tags it
' with the cap's data. Draw_Plan_Border1 reads the sizes from the first row of Data_Pilecap_Table
' and builds the outline as line segments, cutting one or two corners when so_canh and phuong_ve
' ask for it. It then merges the segments into one curve and attaches two XData sets to it. The
' label comes from txtGEI_Label, column sizes from Data_Column_Table, the rebar weight from
' TK_List2, and the lines of a temporary save of molFile2. The curve is appended to model space
' and committed only when the merge yields a curve with area above 100.
Partial Public Class frmMainPFD
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Its Text is stored as the first data field of the MONGCOC_VALLAVAN XData set.
    ''' </summary>
    Friend WithEvents txtGEI_Label As System.Windows.Forms.TextBox

    ''' <summary>
    ''' Xo and Yo are the outline's centre. If so_canh is not 1, 2 or 3, or phuong_ve falls outside
    ''' the cases listed for it, no segments are made, so nothing is drawn and the transaction
    ''' closes without Commit.
    ''' </summary>
    Public Sub Draw_Plan_Border1(Xo As Decimal, Yo As Decimal, is_X_Section As Boolean)
        ' molFile2 is written to a temporary file first, because its lines are copied one by one
        ' into the MONGCOC_VALLAVAN.TH XData further down.
        Dim path_molFile2 As String = molFile2.File_Save_Temp()
        Dim dataLine_sxcad2022 = IO.File.ReadAllLines(path_molFile2)

        If IO.File.Exists(path_molFile2) Then dataLine_sxcad2022 = IO.File.ReadAllLines(path_molFile2)
        ' Every read from Data_Pilecap_Table uses row 0, so the table must hold at least one row,
        ' and these fields must convert to numbers.
        Dim socanh = CInt(Data_Pilecap_Table.Rows.Item(0).Item("so_canh"))
        Dim phuong_ve = CInt(Data_Pilecap_Table.Rows.Item(0).Item("phuong_ve"))
        Dim lx = CDec(Data_Pilecap_Table.Rows(0).Item("lx"))
        Dim ly = CDec(Data_Pilecap_Table.Rows(0).Item("ly"))
        Dim list_cx As New List(Of String)
        Dim list_cy As New List(Of String)
        ' list_cx and list_cy keep the cx and cy of every column row, in table order. They are
        ' later joined with ";" into the XData.
        For Each Row As DataRow In Data_Column_Table.Rows
            list_cx.Add(Row.Item("cx").ToString)
            list_cy.Add(Row.Item("cy").ToString)
        Next
        Dim lx1 As Decimal = Data_Pilecap_Table.Rows.Item(0).Item("lx1")
        Dim ly1 As Decimal = Data_Pilecap_Table.Rows.Item(0).Item("ly1")
        Dim h As Integer = Data_Pilecap_Table.Rows.Item(0).Item("h")

        ' The outer box is centred on the given point. With Xo = 0 and lx = 2000, x_01 = -1000 and
        ' x_02 = 1000.
        Dim x_01 As Decimal = Xo - lx / 2
        Dim x_02 As Decimal = Xo + lx / 2
        Dim y_01 As Decimal = Yo - ly / 2
        Dim y_02 As Decimal = Yo + ly / 2

        ' All four split points equal Yo, and the x split points below all equal Xo. Each side is
        ' therefore drawn as two segments that meet at its midpoint, and the segments join end to
        ' end with no gap.
        Dim y1 As Decimal = Yo
        Dim y2 As Decimal = Yo
        Dim y3 As Decimal = Yo
        Dim y4 As Decimal = Yo


        Dim x1 As Decimal = Xo
        Dim x2 As Decimal = Xo
        Dim x3 As Decimal = Xo
        Dim x4 As Decimal = Xo
        Dim mdi = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Autodesk.AutoCAD.DatabaseServices.Database = mdi.Database
        Using ts = db.TransactionManager.StartTransaction
            Dim blkt_mat_bang As Autodesk.AutoCAD.DatabaseServices.BlockTable
            ' The block table is opened for read only, to find model space. Model space is opened
            ' for write so the finished curve can be appended to it.
            blkt_mat_bang = ts.GetObject(db.BlockTableId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
            Dim blkr_mat_bang As Autodesk.AutoCAD.DatabaseServices.BlockTableRecord
            blkr_mat_bang = ts.GetObject(blkt_mat_bang(Autodesk.AutoCAD.DatabaseServices.BlockTableRecord.ModelSpace), Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)

            Dim list_curve_mb_dam As New List(Of Autodesk.AutoCAD.DatabaseServices.Curve)
            ' so_canh 1 is a plain rectangle of eight segments, drawn clockwise from the
            ' lower-left corner. Case 2 cuts one corner and Case 3 cuts two. Each cut replaces a
            ' corner with a diagonal lx1 wide and ly1 tall.
            Select Case socanh
                Case 1
                    list_curve_mb_dam.Add(Add_LineEnt(x_01, y_01, x_01, y1, LA_BT))
                    list_curve_mb_dam.Add(Add_LineEnt(x_01, y2, x_01, y_02, LA_BT))
                    list_curve_mb_dam.Add(Add_LineEnt(x_01, y_02, x1, y_02, LA_BT))
                    list_curve_mb_dam.Add(Add_LineEnt(x2, y_02, x_02, y_02, LA_BT))
                    list_curve_mb_dam.Add(Add_LineEnt(x_02, y_02, x_02, y4, LA_BT))
                    list_curve_mb_dam.Add(Add_LineEnt(x_02, y3, x_02, y_01, LA_BT))
                    list_curve_mb_dam.Add(Add_LineEnt(x_02, y_01, x4, y_01, LA_BT))
                    list_curve_mb_dam.Add(Add_LineEnt(x3, y_01, x_01, y_01, LA_BT))

                ' phuong_ve picks the cut corner: 1 top-left, 2 top-right, 4 bottom-right, 3
                ' bottom-left. For example, with centre (0,0), lx = 2000, ly = 1500 and lx1 = ly1
                ' = 300, case 1 draws the diagonal from (-1000, 450) to (-700, 750).
                Case 2
                    Select Case phuong_ve
                        Case 1
                            list_curve_mb_dam.Add(Add_LineEnt(x_01, y_01, x_01, y1, LA_BT))
                            list_curve_mb_dam.Add(Add_LineEnt(x_01, y2, x_01, y_02 - ly1, LA_BT))
                            list_curve_mb_dam.Add(Add_LineEnt(x_01, y_02 - ly1, x_01 + lx1, y_02, LA_BT))
                            list_curve_mb_dam.Add(Add_LineEnt(x_01 + lx1, y_02, x1, y_02, LA_BT))
                            list_curve_mb_dam.Add(Add_LineEnt(x2, y_02, x_02, y_02, LA_BT))
                            list_curve_mb_dam.Add(Add_LineEnt(x_02, y_02, x_02, y4, LA_BT))
                            list_curve_mb_dam.Add(Add_LineEnt(x_02, y3, x_02, y_01, LA_BT))
                            list_curve_mb_dam.Add(Add_LineEnt(x_02, y_01, x4, y_01, LA_BT))
                            list_curve_mb_dam.Add(Add_LineEnt(x3, y_01, x_01, y_01, LA_BT))
                        Case 2
                            list_curve_mb_dam.Add(Add_LineEnt(x_01, y_01, x_01, y1, LA_BT))
                            list_curve_mb_dam.Add(Add_LineEnt(x_01, y2, x_01, y_02, LA_BT))
                            list_curve_mb_dam.Add(Add_LineEnt(x_01, y_02, x1, y_02, LA_BT))
                            list_curve_mb_dam.Add(Add_LineEnt(x2, y_02, x_02 - lx1, y_02, LA_BT))
                            list_curve_mb_dam.Add(Add_LineEnt(x_02 - lx1, y_02, x_02, y_02 - ly1, LA_BT))
                            list_curve_mb_dam.Add(Add_LineEnt(x_02, y_02 - ly1, x_02, y4, LA_BT))
                            list_curve_mb_dam.Add(Add_LineEnt(x_02, y3, x_02, y_01, LA_BT))
                            list_curve_mb_dam.Add(Add_LineEnt(x_02, y_01, x4, y_01, LA_BT))
                            list_curve_mb_dam.Add(Add_LineEnt(x3, y_01, x_01, y_01, LA_BT))
                        Case 4
                            list_curve_mb_dam.Add(Add_LineEnt(x_01, y_01, x_01, y1, LA_BT))
                            list_curve_mb_dam.Add(Add_LineEnt(x_01, y2, x_01, y_02, LA_BT))
                            list_curve_mb_dam.Add(Add_LineEnt(x_01, y_02, x1, y_02, LA_BT))
                            list_curve_mb_dam.Add(Add_LineEnt(x2, y_02, x_02, y_02, LA_BT))
                            list_curve_mb_dam.Add(Add_LineEnt(x_02, y_02, x_02, y4, LA_BT))
                            list_curve_mb_dam.Add(Add_LineEnt(x_02, y3, x_02, y_01 + ly1, LA_BT))
                            list_curve_mb_dam.Add(Add_LineEnt(x_02, y_01 + ly1, x_02 - lx1, y_01, LA_BT))
                            list_curve_mb_dam.Add(Add_LineEnt(x_02 - lx1, y_01, x4, y_01, LA_BT))
                            list_curve_mb_dam.Add(Add_LineEnt(x3, y_01, x_01, y_01, LA_BT))
                        Case 3
                            list_curve_mb_dam.Add(Add_LineEnt(x_01, y_01 + ly1, x_01, y1, LA_BT))
                            list_curve_mb_dam.Add(Add_LineEnt(x_01, y2, x_01, y_02, LA_BT))
                            list_curve_mb_dam.Add(Add_LineEnt(x_01, y_02, x1, y_02, LA_BT))
                            list_curve_mb_dam.Add(Add_LineEnt(x2, y_02, x_02, y_02, LA_BT))
                            list_curve_mb_dam.Add(Add_LineEnt(x_02, y_02, x_02, y4, LA_BT))
                            list_curve_mb_dam.Add(Add_LineEnt(x_02, y3, x_02, y_01, LA_BT))
                            list_curve_mb_dam.Add(Add_LineEnt(x_02, y_01, x4, y_01, LA_BT))
                            list_curve_mb_dam.Add(Add_LineEnt(x3, y_01, x_01 + lx1, y_01, LA_BT))
                            list_curve_mb_dam.Add(Add_LineEnt(x_01 + lx1, y_01, x_01, y_01 + ly1, LA_BT))
                    End Select
                ' phuong_ve picks the pair of cut corners: 1 both top, 2 both bottom, 3 both left,
                ' 4 both right.
                Case 3
                    Select Case phuong_ve
                        Case 1
                            list_curve_mb_dam.Add(Add_LineEnt(x_01, y_01, x_01, y1, LA_BT))
                            list_curve_mb_dam.Add(Add_LineEnt(x_01, y2, x_01, y_02 - ly1, LA_BT))
                            list_curve_mb_dam.Add(Add_LineEnt(x_01, y_02 - ly1, x_01 + lx1, y_02, LA_BT))
                            list_curve_mb_dam.Add(Add_LineEnt(x_01 + lx1, y_02, x1, y_02, LA_BT))
                            list_curve_mb_dam.Add(Add_LineEnt(x2, y_02, x_02 - lx1, y_02, LA_BT))
                            list_curve_mb_dam.Add(Add_LineEnt(x_02 - lx1, y_02, x_02, y_02 - ly1, LA_BT))
                            list_curve_mb_dam.Add(Add_LineEnt(x_02, y_02 - ly1, x_02, y4, LA_BT))
                            list_curve_mb_dam.Add(Add_LineEnt(x_02, y3, x_02, y_01, LA_BT))
                            list_curve_mb_dam.Add(Add_LineEnt(x_02, y_01, x4, y_01, LA_BT))
                            list_curve_mb_dam.Add(Add_LineEnt(x3, y_01, x_01, y_01, LA_BT))
                        Case 2
                            list_curve_mb_dam.Add(Add_LineEnt(x_01, y_01 + ly1, x_01, y1, LA_BT))
                            list_curve_mb_dam.Add(Add_LineEnt(x_01, y2, x_01, y_02, LA_BT))
                            list_curve_mb_dam.Add(Add_LineEnt(x_01, y_02, x1, y_02, LA_BT))
                            list_curve_mb_dam.Add(Add_LineEnt(x2, y_02, x_02, y_02, LA_BT))
                            list_curve_mb_dam.Add(Add_LineEnt(x_02, y_02, x_02, y4, LA_BT))
                            list_curve_mb_dam.Add(Add_LineEnt(x_02, y3, x_02, y_01 + ly1, LA_BT))
                            list_curve_mb_dam.Add(Add_LineEnt(x_02, y_01 + ly1, x_02 - lx1, y_01, LA_BT))
                            list_curve_mb_dam.Add(Add_LineEnt(x_02 - lx1, y_01, x4, y_01, LA_BT))
                            list_curve_mb_dam.Add(Add_LineEnt(x3, y_01, x_01 + lx1, y_01, LA_BT))
                            list_curve_mb_dam.Add(Add_LineEnt(x_01 + lx1, y_01, x_01, y_01 + ly1, LA_BT))

                        Case 3
                            list_curve_mb_dam.Add(Add_LineEnt(x_01, y_01 + ly1, x_01, y1, LA_BT))
                            list_curve_mb_dam.Add(Add_LineEnt(x_01, y2, x_01, y_02 - ly1, LA_BT))
                            list_curve_mb_dam.Add(Add_LineEnt(x_01, y_02 - ly1, x_01 + lx1, y_02, LA_BT))
                            list_curve_mb_dam.Add(Add_LineEnt(x_01 + lx1, y_02, x1, y_02, LA_BT))
                            list_curve_mb_dam.Add(Add_LineEnt(x2, y_02, x_02, y_02, LA_BT))
                            list_curve_mb_dam.Add(Add_LineEnt(x_02, y_02, x_02, y4, LA_BT))
                            list_curve_mb_dam.Add(Add_LineEnt(x_02, y3, x_02, y_01, LA_BT))
                            list_curve_mb_dam.Add(Add_LineEnt(x_02, y_01, x4, y_01, LA_BT))
                            list_curve_mb_dam.Add(Add_LineEnt(x3, y_01, x_01 + lx1, y_01, LA_BT))
                            list_curve_mb_dam.Add(Add_LineEnt(x_01 + lx1, y_01, x_01, y_01 + ly1, LA_BT))


                        Case 4
                            list_curve_mb_dam.Add(Add_LineEnt(x_01, y_01, x_01, y1, LA_BT))
                            list_curve_mb_dam.Add(Add_LineEnt(x_01, y2, x_01, y_02, LA_BT))
                            list_curve_mb_dam.Add(Add_LineEnt(x_01, y_02, x1, y_02, LA_BT))
                            list_curve_mb_dam.Add(Add_LineEnt(x2, y_02, x_02 - lx1, y_02, LA_BT))
                            list_curve_mb_dam.Add(Add_LineEnt(x_02 - lx1, y_02, x_02, y_02 - ly1, LA_BT))
                            list_curve_mb_dam.Add(Add_LineEnt(x_02, y_02 - ly1, x_02, y4, LA_BT))
                            list_curve_mb_dam.Add(Add_LineEnt(x_02, y3, x_02, y_01 + ly1, LA_BT))
                            list_curve_mb_dam.Add(Add_LineEnt(x_02, y_01 + ly1, x_02 - lx1, y_01, LA_BT))
                            list_curve_mb_dam.Add(Add_LineEnt(x_02 - lx1, y_01, x4, y_01, LA_BT))
                            list_curve_mb_dam.Add(Add_LineEnt(x3, y_01, x_01, y_01, LA_BT))
                    End Select

            End Select

            ' Each matched branch adds 8 to 10 segments. The list stays empty only when no case
            ' matched, and then drawing is skipped.
            If list_curve_mb_dam.Count > 2 Then
                ' The segments go to Mat_Bang_Dam.Curves.TryCombine with the arguments False and
                ' 0.01. Only results that are Curve objects are kept.
                Dim list_curve_union = Mat_Bang_Dam.Curves.TryCombine(Mat_Bang_Dam.DBObjectCollections.ToCollection(list_curve_mb_dam), False, 0.01).OfType(Of Autodesk.AutoCAD.DatabaseServices.Curve)()
                ' The result with the largest Area is taken. If none came back, this is Nothing
                ' and the block below is skipped.
                Dim curve_large = list_curve_union.OrderBy(Function(x) x.Area).LastOrDefault
                ' A combined area of 100 or less is not drawn. A full cap is far larger: 2000 ×
                ' 1500 minus one 300 × 300 corner cut gives 3,000,000 − 45,000 = 2,955,000.
                If curve_large IsNot Nothing AndAlso curve_large.Area > 100 Then
                    ' The same h field is read again here as a Double for the first XData set. The
                    ' second set uses the Integer h read earlier.
                    Dim h_medes = CDbl(Data_Pilecap_Table.Rows.Item(0).Item("h"))
                    Dim h_cocot = CInt(Data_Pilecap_Table.Rows.Item(0).Item("h_cocot"))
                    Dim lx1_v16 = CDbl(Data_Pilecap_Table.Rows.Item(0).Item("lx1"))
                    Dim ly1_v16 = CDbl(Data_Pilecap_Table.Rows.Item(0).Item("ly1"))


                    Dim cx_v16 As Double
                    Dim cy_v16 As Double
                    ' The loop overwrites these values on each pass, so only the last column row's
                    ' cx and cy are stored. They stay 0 if Data_Column_Table is empty.
                    For Each row As DataRow In Data_Column_Table.Rows
                        cx_v16 = CDbl(row.Item("cx"))
                        cy_v16 = CDbl(row.Item("cy"))
                    Next
                    Dim ten_cau_kien = txtGEI_Label.Text
                    Dim total_weight_rebar As Decimal = 0
                    ' This runs before the sum below, which reads TK_Num2 and TK_List2.
                    HelpPFD.Draw_Tap_Hop_Thong_Ke_Cot_Thep()
                    ' Indices run from 1 through TK_Num2. Only entries whose A_Symbol equals
                    ' SYS_ID_TK_SYMBOL_01_CK2 add their Tinh_Tong_Khoi_Luong_Thep_Dai_Mong value
                    ' to the total.
                    For i = 1 To TK_Num2 Step 1
                        If TK_List2(i).A_Symbol = SYS_ID_TK_SYMBOL_01_CK2 Then total_weight_rebar += Tinh_Tong_Khoi_Luong_Thep_Dai_Mong(i)
                    Next
                    ' This set is tagged MONGCOC_VALLAVAN. The set built below uses MONGCOC_VALLAVAN.TH.
                    curve_large.XData = Xdatas.InitXdata("MONGCOC_VALLAVAN",
                            ten_cau_kien, lx, ly,
                                                  h_medes,
                                                  lx1_v16, ly1_v16, cx_v16, cy_v16,
                                                  h_cocot,
                                                  total_weight_rebar, 'khối lượng thép
                                                  socanh,
                                                  String.Join(";", list_cx), (String.Join(";", list_cy)))

                    ' The second set repeats the shape data in another order and type. It has h,
                    ' so_canh and phuong_ve as integers, lx and ly as Decimal, the joined column
                    ' lists, the rebar total, and the corner-cut sizes.
                    Dim xdata = Xdatas.InitXdata("MONGCOC_VALLAVAN.TH", CInt(h),
                                                 CInt(socanh), CInt(phuong_ve), CDec(lx), CDec(ly),
                                                 String.Join(";", list_cx), (String.Join(";", list_cy)),
                                                 total_weight_rebar,
                                                 lx1_v16, ly1_v16)
                    ' Each line of the temporary molFile2 save is added after the fields built
                    ' above as a string value with group code 1000, in file order.
                    For Each value In dataLine_sxcad2022
                        xdata.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(1000, value))
                    Next
                    ' AutoCAD replaces XData per application name, so this assignment leaves the
                    ' MONGCOC_VALLAVAN set in place.
                    curve_large.XData = xdata
                    ' The combined curve is new and not yet in the database, so it must be
                    ' appended and registered with the transaction before Commit. Commit runs only
                    ' on this path. On every other path the Using block ends the transaction
                    ' without writing.
                    blkr_mat_bang.AppendEntity(curve_large)
                    ts.AddNewlyCreatedDBObject(curve_large, True)
                    ts.Commit()
                End If
            End If

        End Using
    End Sub
End Class
