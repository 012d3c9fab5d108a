' Turns selected AutoCAD polylines into grouped element records and then into a rebar schedule.
' Return_ELement_List_LT keeps polylines on one layer and passes them to
' Return_ELement_List_LT_Ex_LT. That method reads each polyline's extended-data string, adds one
' Data_Element_All_List entry per polyline and one Data_Element_List entry per distinct size, then
' reorders the grouped list. Return_Thong_Ke_List_LT must run afterwards, because it walks
' Data_Element_List to fill TK_List_LT; these lists are shared module state indexed from 1.
' Smaller helpers supply the add-in folder, distances, swaps, width indices and angle folding.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput

Module molFuncLT
    Public Function Return_App_Path_LT() As String

        Dim strFolder As String = System.Reflection.Assembly.GetExecutingAssembly().Location
        strFolder = System.IO.Path.GetDirectoryName(strFolder)
        ' GetDirectoryName gives no trailing separator, so one is added and callers can append a
        ' relative path such as Data\Tem_lt.dwg directly.
        If Right(strFolder, 1) <> "\" Then strFolder = strFolder & "\"
        Return strFolder

    End Function
    Public Function Return_Khoang_Cach_LT(X1 As Decimal, Y1 As Decimal, X2 As Decimal, Y2 As Decimal) As Decimal
        Dim kcach As Decimal

        ' Euclidean distance; the power operator works in Double and the result is converted back
        ' to Decimal, e.g. (0,0) to (3,4) gives 5.
        kcach = ((X1 - X2) ^ 2 + (Y1 - Y2) ^ 2) ^ 0.5

        Return kcach
    End Function
    Public Sub Trao_Doi_Gia_Tri_LT(ByRef A_1 As Object, ByRef A_2 As Object)
        Dim Gt As Object
        Gt = A_1
        A_1 = A_2
        A_2 = Gt
    End Sub
    ''' <summary>
    ''' Returns the 1-based position of tW in the caret-separated Config_Width_Index, comparing text
    ''' exactly; an unknown width is appended and given the next position. With "110^220^330^440",
    ''' 220 gives 2, while 550 gives 5 and the list becomes "110^220^330^440^550".
    ''' </summary>
    Public Function Return_Width_Index_LT(tW As Integer)


        Dim tmpSt As String

        tmpSt = SYS_Work_Log_LT.Config_Width_Index.Trim

        Dim tmpAr() As String
        tmpAr = tmpSt.Split("^")

        Dim ArR As New ArrayList
        Dim tmpIndex As Integer
        Dim i As Integer
        For i = 1 To tmpAr.Length
            ArR.Add(tmpAr(i - 1))
        Next


        tmpIndex = ArR.IndexOf(tW.ToString) + 1
        If tmpIndex <= 0 Then
            tmpIndex = tmpAr.Length + 1

            SYS_Work_Log_LT.Config_Width_Index = SYS_Work_Log_LT.Config_Width_Index.Trim & "^" & tW
        End If

        'Kiểm tra xem đã có ở đây chưa
        Return tmpIndex

    End Function

    Public Sub Return_ELement_List_LT(acSSet As SelectionSet)
        Dim acDoc As Document
        acDoc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument

        Dim acCurDb As Database
        acCurDb = acDoc.Database

        Dim ArR As New ArrayList
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction
            Dim acSSObj As SelectedObject
            For Each acSSObj In acSSet
                If Not IsDBNull(acSSObj) Then
                    Dim acEnt As Entity
                    acEnt = acTrans.GetObject(acSSObj.ObjectId, OpenMode.ForRead)
                    ' GetType.Name matches only the lightweight Polyline class; the layer is the
                    ' same one SYS_L_LANHTO names.
                    If acEnt.Layer = "LA.KHAC" And acEnt.GetType.Name = "Polyline" Then
                        ArR.Add(acSSObj)
                    End If
                End If
            Next

            acTrans.Commit()
        End Using
        Return_ELement_List_LT_Ex_LT(ArR)


    End Sub
    ''' <summary>
    ''' Rebuilds both element lists: the counters are reset first, so earlier entries are
    ''' overwritten from slot 1 rather than cleared.
    ''' </summary>
    Public Sub Return_ELement_List_LT_Ex_LT(acSSet As ArrayList)


        Dim acDoc As Document
        acDoc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument

        Dim acCurDb As Database
        acCurDb = acDoc.Database


        Data_Element_Num = 0

        Data_Element_All_Num = 0

        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction
            For ii = 0 To acSSet.Count - 1
                Dim acSSObj = acSSet(ii)
                If Not IsDBNull(acSSObj) Then
                    Dim acEnt As Entity
                    acEnt = acTrans.GetObject(acSSObj.ObjectId, OpenMode.ForRead)
                    If acEnt.GetType.Name = "Polyline" Then
                        Dim acPoly As Polyline = DirectCast(acEnt, Polyline)
                        Dim objBuff As DBObject = acTrans.GetObject(acPoly.ObjectId, OpenMode.ForRead)

                        ' Polylines with no extended data under this application name return
                        ' Nothing and are skipped entirely.
                        Dim rb As ResultBuffer = objBuff.GetXDataForApplication("LEQUOCBAO")


                        If Not rb Is Nothing Then
                            Dim strRead As String = ""

                            For Each tv As TypedValue In rb
                                ' Group code 1000 is an extended-data string; if several are
                                ' present the last one is kept.
                                If tv.TypeCode = 1000 Then
                                    strRead = tv.Value
                                End If
                            Next

                            Dim tmpAr

                            tmpAr = strRead.Split("^")

                            ' The string must hold at least six caret-separated numeric fields in
                            ' this order, or the index or conversion throws here.
                            Dim Type_ID As Integer = tmpAr(0)
                            Dim Kichthuoc_L As Integer = tmpAr(1)
                            Dim Kichthuoc_Lth As Integer = tmpAr(2)
                            Dim Kichthuoc_B As Integer = tmpAr(3)
                            Dim Kichthuoc_L1 As Integer = tmpAr(4)
                            Dim Kichthuoc_T As Integer = tmpAr(5)

                            Data_Element_All_Num += 1
                            ' Every polyline gets its own entry here, with its first two vertices
                            ' as P1 and P2, whatever the grouping below.
                            With Data_Element_All_List(Data_Element_All_Num)
                                .Type_ID = Type_ID
                                .Kichthuoc_L = Kichthuoc_L
                                .Kichthuoc_Lth = Kichthuoc_Lth
                                .Kichthuoc_B = Kichthuoc_B

                                .Kichthuoc_L1 = Kichthuoc_L1
                                .Kichthuoc_T = Kichthuoc_T

                                .Quantity = 1

                                .P1 = acPoly.GetPoint2dAt(0)
                                .P2 = acPoly.GetPoint2dAt(1)

                            End With


                            ' Entries merge when Type_ID, Kichthuoc_L and Kichthuoc_B match, and
                            ' for Type_ID 2 also Kichthuoc_L1 and Kichthuoc_T; two type-1 pieces
                            ' of L 3000, B 220 differing only in T become one entry with Quantity
                            ' 2, while two such type-2 pieces stay separate. Kichthuoc_Lth comes
                            ' from the first piece of a group.
                            Dim tst As Boolean = False
                            '------------Chưa tồn tại thì bỏ qua
                            For kk = 1 To Data_Element_Num
                                If Type_ID = Data_Element_List(kk).Type_ID And Kichthuoc_L = Data_Element_List(kk).Kichthuoc_L And Kichthuoc_B = Data_Element_List(kk).Kichthuoc_B Then
                                    If Type_ID = 2 Then
                                        If Kichthuoc_L1 = Data_Element_List(kk).Kichthuoc_L1 And Kichthuoc_T = Data_Element_List(kk).Kichthuoc_T Then
                                            Data_Element_List(kk).Quantity += 1
                                            tst = True
                                            Exit For
                                        End If
                                    Else
                                        Data_Element_List(kk).Quantity += 1
                                        tst = True
                                        Exit For
                                    End If
                                End If
                            Next
                            If tst = False Then
                                Data_Element_Num += 1
                                With Data_Element_List(Data_Element_Num)
                                    .Type_ID = Type_ID
                                    .Kichthuoc_L = Kichthuoc_L
                                    .Kichthuoc_Lth = Kichthuoc_Lth
                                    .Kichthuoc_B = Kichthuoc_B

                                    .Kichthuoc_L1 = Kichthuoc_L1
                                    .Kichthuoc_T = Kichthuoc_T

                                    .Quantity = 1

                                End With
                            End If

                        End If

                    End If
                End If
            Next


            acTrans.Commit()
        End Using

        ' Exchange sort by Kichthuoc_L, ascending: each out-of-order pair i<j is swapped, so after
        ' pass i slot i holds the smallest remaining length.
        For i = 1 To Data_Element_Num - 1
            For j = i + 1 To Data_Element_Num
                If Val(Data_Element_List(i).Kichthuoc_L) > Val(Data_Element_List(j).Kichthuoc_L) Then
                    Trao_Doi_Gia_Tri_LT(Data_Element_List(i), Data_Element_List(j))
                End If
            Next
        Next
        'Xoay vòng vào để tìm cái ở ô vàng tìm ô lạnh tô tương ứng

        For i = 1 To Data_Element_Num - 1
            ' For an entry with Type_ID 2 in slot i, each later entry with Type_ID 1 is exchanged
            ' into slot i, without regard to Kichthuoc_L.
            If Data_Element_List(i).Type_ID = 2 Then
                For j = i + 1 To Data_Element_Num
                    If Data_Element_List(j).Type_ID = 1 Then
                        Trao_Doi_Gia_Tri_LT(Data_Element_List(i), Data_Element_List(j))
                    End If
                Next
            End If
        Next

    End Sub

    ''' <summary>
    ''' Writes one header row (symbol 1, label and group quantity) per grouped element, followed by
    ''' its bar rows (symbol 2, numbered 1 to 5 in B_Name_LT). Bar lengths subtract the cover SYS_Ao
    ''' at each end.
    ''' </summary>
    Public Sub Return_Thong_Ke_List_LT()

        Dim H0 As Integer = SYS_Ao
        TK_Num_LT = 0
        For i = 1 To Data_Element_Num
            Dim tmpEl = Data_Element_List(i)
            TK_Num_LT += 1
            With TK_List_LT(TK_Num_LT)
                .A_Symbol_LT = 1
                .B_Name_LT = tmpEl.WGet_Label_LT
                .E_SL_LT = tmpEl.Quantity
            End With

            Dim N As Integer = tmpEl.WGet_Bar_Num_LT
            Dim d1 As Integer = tmpEl.WGet_Fi_LT
            Dim H As Integer = tmpEl.WGet_H_LT

            Dim B As Integer = tmpEl.Kichthuoc_B
            Dim L As Integer = tmpEl.Kichthuoc_Lth
            Dim L1 As Integer = tmpEl.Kichthuoc_L1
            Dim T As Integer = tmpEl.Kichthuoc_T

            ' Trường hợp Đoạn thẳng --------------------------------
            TK_Num_LT += 1
            With TK_List_LT(TK_Num_LT)
                .A_Symbol_LT = 2
                .B_Name_LT = 1
                .D_Fi_LT = d1
                .E_SL_LT = N
                ' Diameters below 10 get shape 3 and a value from Get_M_LT; larger ones get shape
                ' 1 with M_M_LT left unset. With L 3000 and SYS_Ao 15 the straight length is 2970.
                If d1 < 10 Then
                    .C_Type_LT = 3
                    .M_M_LT = Get_M_LT(d1)
                Else
                    .C_Type_LT = 1
                End If
                .G_L2_LT = L - 2 * H0
            End With
            '----------------------------------
            If H > 70 Then
                ' Tạo thêm 1 đoạn uốn
                TK_Num_LT += 1
                ' Only members deeper than 70 get this shape-8 bent bar, with both legs H less two
                ' covers and a middle equal to the straight length.
                With TK_List_LT(TK_Num_LT)
                    .A_Symbol_LT = 2
                    .B_Name_LT = 2
                    .D_Fi_LT = d1
                    .E_SL_LT = N
                    .C_Type_LT = 8
                    .F_L1_LT = H - 2 * H0
                    .G_L2_LT = L - 2 * H0
                    .H_L3_LT = .F_L1_LT
                End With
            End If

            'xây thép hàng tàng 
            TK_Num_LT += 1
            With TK_List_LT(TK_Num_LT)
                .A_Symbol_LT = 2
                .B_Name_LT = 3
                .D_Fi_LT = 6
                ' Transverse bars are spaced 150 apart plus one: L 3000 gives Int(20) + 1 = 21.
                .E_SL_LT = Int(L / 150) + 1
                ' Members up to 70 deep, or those with a single bar, get a straight piece across B
                ' or H; otherwise shape 13 uses both B and H less covers.
                If H <= 70 Then
                    .C_Type_LT = 3
                    .G_L2_LT = B - 2 * H0
                    .M_M_LT = Get_M_LT(.D_Fi_LT)
                Else
                    If N = 1 Then
                        .C_Type_LT = 3
                        .G_L2_LT = H - 2 * H0
                        .M_M_LT = Get_M_LT(.D_Fi_LT)
                    Else
                        .C_Type_LT = 13
                        .F_L1_LT = B - 2 * H0
                        .G_L2_LT = H - 2 * H0
                        .M_M_LT = Get_M_LT(.D_Fi_LT)
                    End If


                End If

            End With
            '----------------------------------
            If tmpEl.Type_ID = 2 Then ' nếu là ô vàng thì thêm phần chân chìm vào
                ' Tạo thêm 1 đoạn uốn
                TK_Num_LT += 1
                ' Type 2 elements add a diameter-8 bent bar at the same 150 spacing, with middle B
                ' + L1 less two covers and last leg T less one cover.
                With TK_List_LT(TK_Num_LT)
                    .A_Symbol_LT = 2
                    .B_Name_LT = 4
                    .D_Fi_LT = 8
                    .E_SL_LT = Int(L / 150) + 1
                    .C_Type_LT = 8
                    .F_L1_LT = H - 2 * H0
                    .G_L2_LT = B + L1 - 2 * H0
                    .H_L3_LT = T - H0
                End With

                ' thêm 1 loại cốt thép dọc nữa
                TK_Num_LT += 1
                With TK_List_LT(TK_Num_LT)
                    .A_Symbol_LT = 2
                    .B_Name_LT = 5
                    .D_Fi_LT = 6
                    ' Extra bars are spaced 200 across L1 with no +1: L1 600 gives 3, and L1 under
                    ' 200 gives 0.
                    .E_SL_LT = Int(L1 / 200)
                    .C_Type_LT = 3
                    .G_L2_LT = L - 2 * H0
                    .M_M_LT = Get_M_LT(.D_Fi_LT)

                End With

            End If


        Next
    End Sub
    ''' <summary>
    ''' Folds an angle into (-pi/2, pi/2] by subtracting or adding pi once, so 3*pi/4 becomes -pi/4. The
    ''' comparison is rounded to 4 decimals, so values within rounding of pi/2 count as the
    ''' boundary.
    ''' </summary>
    Public Function Xoay_Goc_Ve_Chuan_Quy_Uoc_LT(Anfa As Double) As Double

        Dim Angle As Double

        If Math.Round(Anfa, 4) > Math.Round(Math.PI / 2, 4) Then
            Return Anfa - Math.PI
        ElseIf Math.Round(Anfa, 4) <= Math.Round(-Math.PI / 2, 4) Then
            Return Anfa + Math.PI
        Else
            Angle = Anfa
        End If

        Return Angle
    End Function

End Module
