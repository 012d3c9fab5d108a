' Works on slab reinforcement drawings in the active AutoCAD document. It checks whether a bar
' type fits a schedule kind and whether a bar's sizes match a schedule row. It reads and rewrites
' the coded XData string on bar polylines, renumbers bar-mark texts from the loaded bar list,
' lines mark texts and circles up on one coordinate, and takes the drawing scale from a bar-label
' text. Bar data is stored under SYS_XData_App_SAN as code!fi@a#qty$L1, with %L2^L3 added for
' types 5–8, and the type is kept as a 1070 value. Label placement uses SYS_Draw_Scale_SAN_SAN,
' which only Get_Draw_Scale_SAN sets here. Section axis and border lists are sorted by coordinate,
' and offsets and spans are then measured from their first entries.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports System.Runtime.InteropServices
Imports Excel = Microsoft.Office.Interop.Excel
Imports Application = Autodesk.AutoCAD.ApplicationServices.Core.Application

Partial Module mdlVeSan

#Region "CONSTANT FOR Kiem_Tra_ban_ve_dam"

#End Region

#Region "CONSTANT FOR Ve_San"

#End Region

#Region "Kiem_Tra_ban_ve_dam"

    ''' <summary>
    ''' Returns True only for fixed pairs: type 1 with kind 3, types 2, 3, 4, 9 and
    ''' SYS_ID_STEEL_TYPE_101_THEP_GIA_CHO_THEP_MU with kind 1, and types 5–8 with kind 8. For
    ''' example (5, 8) gives True and (5, 1) gives False.
    ''' </summary>
    Public Function Kiem_Tra_Kieu_Thep_Va_Thong_Ke(ByVal Kieu_Thep As Integer, ByVal Kieu_Thong_Ke As Integer) As Boolean
        If Kieu_Thep = 1 And Kieu_Thong_Ke = 3 Then
            Return True
        ElseIf Kieu_Thep = 2 And Kieu_Thong_Ke = 1 Then
            Return True
        ElseIf Kieu_Thep = 3 And Kieu_Thong_Ke = 1 Then
            Return True
        ElseIf Kieu_Thep = 4 And Kieu_Thong_Ke = 1 Then
            Return True
        ElseIf Kieu_Thep = 5 And Kieu_Thong_Ke = 8 Then
            Return True
        ElseIf Kieu_Thep = 6 And Kieu_Thong_Ke = 8 Then
            Return True
        ElseIf Kieu_Thep = 7 And Kieu_Thong_Ke = 8 Then
            Return True
        ElseIf Kieu_Thep = 8 And Kieu_Thong_Ke = 8 Then
            Return True
        ElseIf Kieu_Thep = 9 And Kieu_Thong_Ke = 1 Then
            Return True
        ElseIf Kieu_Thep = SYS_ID_STEEL_TYPE_101_THEP_GIA_CHO_THEP_MU And Kieu_Thong_Ke = 1 Then
            Return True
        Else
            Return False
        End If
    End Function


    ''' <summary>
    ''' Diameter must match first, then lengths by bar type. For types 1–4 and 9, the bar's G_L1 is
    ''' compared with the row's G_L2. For types 5–8, the middle length H_L2 must equal G_L2, and the
    ''' two end lengths may match in either order. Any other C_TYPE passes once the diameter
    ''' matches.
    ''' </summary>
    Public Function Kiem_Tra_Kich_Thuoc_Kieu_Thep_Va_Thong_Ke(ByVal Bar As DATA_BAR_INFO, ByVal TK As Thong_Ke_Info) As Boolean
        If Bar.D_Fi <> TK.D_Fi Then
            Return False
        End If

        Select Case Bar.C_TYPE
            Case 1, 2, 3, 4, 9 '9 The Gia Cho Thep Mu
                If Bar.G_L1 <> TK.G_L2 Then
                    Return False
                End If
            Case 5, 6, 7, 8
                If Bar.H_L2 <> TK.G_L2 Then
                    Return False
                End If

                ' Fails only when both pairings differ. Bar ends G_L1=100 and I_L3=200 match a row
                ' with F_L1=200 and H_L3=100 through the swapped pairing.
                If (Bar.G_L1 <> TK.F_L1 Or Bar.I_L3 <> TK.H_L3) And (Bar.G_L1 <> TK.H_L3 Or Bar.I_L3 <> TK.F_L1) Then
                    Return False
                End If
        End Select

        Return True
    End Function

#End Region

#Region "Ve_San"

    ''' <summary>
    ''' Two passes: mark texts are collected first, then renumbered in a separate transaction that
    ''' opens them for write.
    ''' </summary>
    Public Sub Danh_So_Thep_Ex(acSSet As SelectionSet)
        Dim Object_Array As New ArrayList
        Return_Text_So_Thep_List(acSSet, Object_Array)
        Danh_So_Thep_Ex_Ex(Object_Array)
    End Sub

    ''' <summary>
    ''' Keeps the SelectedObject itself, not the entity, so the second pass can reopen each one by
    ''' ObjectId. Nothing is modified, and the commit only ends the transaction.
    ''' </summary>
    Public Sub Return_Text_So_Thep_List(acSSet As SelectionSet, ByRef Object_Array As ArrayList)
        Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database

        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            '@Doan nay kiem tra co hoan chinh hay khong
            For Each acSSObj As SelectedObject In acSSet

                If Not IsDBNull(acSSObj) Then
                    Dim acEnt As Entity = acTrans.GetObject(acSSObj.ObjectId, OpenMode.ForRead)
                    ' The type name is compared as a string, so only exact DBText objects qualify
                    ' and derived classes such as AttributeReference are skipped.
                    If acEnt.Layer = SYS_L_VTS_TEXT_SOTHEP And (acEnt.GetType().Name = "DBText") Then
                        Object_Array.Add(acSSObj)
                    End If
                End If
            Next
            acTrans.Commit()
        End Using

    End Sub


    ''' <summary>
    ''' For each collected mark text, it takes the bar code from the text's XData and looks it up in
    ''' Data_Bar_List. The first entry whose B_CODE matches supplies A_Index as the new text. Texts
    ''' without XData or without a match keep their current string.
    ''' </summary>
    Public Sub Danh_So_Thep_Ex_Ex(acSSet As ArrayList)
        Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database

        Dim LL As Integer
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            '@Doan nay kiem tra co hoan chinh hay khong
            For LL = 0 To acSSet.Count - 1
                ' Items are the SelectedObject values added by Return_Text_So_Thep_List, and
                ' ObjectId is resolved late-bound.
                Dim acSSObj As Object = acSSet(LL)

                If Not IsDBNull(acSSObj) Then
                    '@ Open the selected object for write
                    Dim acEnt As Entity = acTrans.GetObject(acSSObj.ObjectId, OpenMode.ForWrite)

                    Dim acText As DBText = acEnt
                    Dim Object_Fast_2 As DBObject = acTrans.GetObject(acText.ObjectId, OpenMode.ForRead) 'Khong cho no hieu chinh the ko
                    Dim rbRead_2 As ResultBuffer = Object_Fast_2.GetXDataForApplication(SYS_XData_App_SAN)

                    If rbRead_2 IsNot Nothing Then 'THREAT THEO CAU TRUC CO SAN
                        Dim Text_Temp As String = ""

                        ' If the XData holds several 1000 strings, the last one wins; the 1001
                        ' application name is a different type code and is not picked up.
                        For Each TV As TypedValue In rbRead_2
                            If TV.TypeCode = 1000 Then
                                Text_Temp = TV.Value
                            End If
                        Next
                        ' Data_Bar_List is 1-based and runs up to Data_Bar_Num_SAN inclusive.
                        For i As Integer = 1 To Data_Bar_Num_SAN
                            If Text_Temp = Data_Bar_List(i).B_CODE Then
                                acText.TextString = Data_Bar_List(i).A_Index
                                Exit For
                            End If
                        Next i
                    End If

                End If
            Next
            acTrans.Commit()
        End Using

    End Sub

    ''' <summary>
    ''' Snaps selected texts and circles onto Ins_Point along one axis and sets Z to 0. When the
    ''' first text counts as X-like, X becomes Ins_Point.X and Y is kept: a text at (10,5) with a
    ''' pick at (3,7) moves to (3,5). Otherwise Y is replaced instead. Entities of other types are
    ''' left alone.
    ''' </summary>
    Public Sub Can_Le_So_Thep_Ex(acSSet As SelectionSet, ByVal Ins_Point As Point3d)
        Dim Trang_Thai_Phuong_Giong_X As Boolean = Kiem_Tra_Phuong_Giong_X(acSSet)
        Dim X_temp As Double = Ins_Point.X
        Dim Y_temp As Double = Ins_Point.Y

        Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database

        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            '@Doan nay kiem tra co hoan chinh hay khong
            For Each acSSObj As SelectedObject In acSSet

                If Not IsDBNull(acSSObj) Then
                    '@ Open the selected object for write
                    Dim acEnt As Entity = acTrans.GetObject(acSSObj.ObjectId, OpenMode.ForWrite)
                    Select Case acEnt.GetType().Name
                        Case "DBText"
                            Dim acText As DBText = acEnt
                            Dim Old_Pos As Point3d = acText.AlignmentPoint
                            Dim New_Pos As Point3d

                            If Trang_Thai_Phuong_Giong_X = True Then
                                New_Pos = New Point3d(X_temp, Old_Pos.Y, 0)
                            Else
                                New_Pos = New Point3d(Old_Pos.X, Y_temp, 0)
                            End If

                            ' The text is moved through AlignmentPoint, not Position.
                            acText.AlignmentPoint = New_Pos

                        Case "Circle"
                            Dim acCircle As Circle = acEnt
                            Dim Old_Center As Point3d = acCircle.Center
                            Dim New_Center As Point3d

                            If Trang_Thai_Phuong_Giong_X = True Then
                                New_Center = New Point3d(X_temp, Old_Center.Y, 0)
                            Else
                                New_Center = New Point3d(Old_Center.X, Y_temp, 0)
                            End If
                            acCircle.Center = New_Center
                    End Select

                End If
            Next
            acTrans.Commit()
        End Using

    End Sub


    ''' <summary>
    ''' Only the first DBText in the selection decides. A rotation of at most π/4 radians counts as
    ''' X-like: 0 gives True and π/2 gives False.
    ''' </summary>
    Public Function Kiem_Tra_Phuong_Giong_X(acSSet As SelectionSet) As Boolean
        Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database

        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            '@Doan nay kiem tra co hoan chinh hay khong
            For Each acSSObj As SelectedObject In acSSet

                If Not IsDBNull(acSSObj) Then
                    Dim acEnt As Entity = acTrans.GetObject(acSSObj.ObjectId, OpenMode.ForRead)

                    Select Case acEnt.GetType().Name
                        Case "DBText"
                            Dim acText As DBText = acEnt

                            If acText.Rotation <= (Math.PI / 4) Then
                                Kiem_Tra_Phuong_Giong_X = True
                                Exit Function
                            Else
                                Kiem_Tra_Phuong_Giong_X = False
                                Exit Function
                            End If
                    End Select

                End If
            Next

            acTrans.Commit()
        End Using

        ' Reached only when the selection holds no DBText, so the function name still carries its
        ' default False.
        Return Kiem_Tra_Phuong_Giong_X
    End Function

    ''' <summary>
    ''' Reads back what Hieu_Chinh_Thanh_Thep writes, using the last 1000 string and the last 1070
    ''' type in the polyline's XData. Each field is the text between two marker characters found
    ''' with IndexOf, converted implicitly to a number. For "K1!10@200#5$1500", "!" is at index 2
    ''' and "@" at 5, so Mid(s, 4, 2) gives "10" when Mid counts from 1.
    ''' </summary>
    Public Sub Return_Thong_Tin_Thanh_Thep(ByVal acSSObj As Object, ByRef tFi As Integer, ByRef tA As Integer, ByRef tQuantity As Integer, ByRef tType_ID As Integer, ByRef L1 As Double, ByRef L2 As Double, ByRef L3 As Double, ByRef PT1 As Point2d, ByRef PT2 As Point2d)
        Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database

        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            '@Doan nay kiem tra co hoan chinh hay khong

            If Not IsDBNull(acSSObj) Then
                Dim acEnt As Entity = acTrans.GetObject(acSSObj.ObjectId, OpenMode.ForRead)
                Dim acPline As Polyline = acEnt

                Dim Object_Fast_2 As DBObject = acTrans.GetObject(acPline.ObjectId, OpenMode.ForRead) 'Khong cho no hieu chinh the ko
                Dim rbRead_2 As ResultBuffer = Object_Fast_2.GetXDataForApplication(SYS_XData_App_SAN)

                If rbRead_2 IsNot Nothing Then 'THREAT THEO CAU TRUC CO SAN
                    Dim Text_Temp As String = ""
                    Dim Type_ID As Integer

                    For Each TV As TypedValue In rbRead_2
                        If TV.TypeCode = 1000 Then
                            Text_Temp = TV.Value
                        End If

                        If TV.TypeCode = 1070 Then
                            Type_ID = TV.Value
                        End If

                    Next

                    tType_ID = Type_ID
                    Dim Vitri_Fi As Integer = Text_Temp.IndexOf("!")
                    Dim vitri_A As Integer = Text_Temp.IndexOf("@")
                    Dim vitri_Num As Integer = Text_Temp.IndexOf("#")
                    Dim vitri_L1 As Integer = Text_Temp.IndexOf("$")
                    Dim vitri_L2 As Integer = Text_Temp.IndexOf("%")
                    Dim vitri_L3 As Integer = Text_Temp.IndexOf("^")

                    ' Diameter, spacing and quantity are parsed only when the markers appear in
                    ' order; otherwise those ByRef outputs keep the caller's values.
                    If Vitri_Fi >= 0 And vitri_A > Vitri_Fi And vitri_Num > vitri_A And vitri_L1 > vitri_Num Then
                        tFi = Mat_Bang_Dam.StringExtensions.Mid(Text_Temp, Vitri_Fi + 2, vitri_A - Vitri_Fi - 1)
                        tA = Mat_Bang_Dam.StringExtensions.Mid(Text_Temp, vitri_A + 2, vitri_Num - vitri_A - 1)
                        tQuantity = Mat_Bang_Dam.StringExtensions.Mid(Text_Temp, vitri_Num + 2, vitri_L1 - vitri_Num - 1)
                    End If

                    ' Lengths are parsed without the order check. Types 1–4 and 9 take everything
                    ' after "$" as L1.
                    Select Case Type_ID
                        Case 1, 2, 3, 4, 9
                            L1 = Mat_Bang_Dam.StringExtensions.Mid(Text_Temp, vitri_L1 + 2)
                        Case 5, 6, 7, 8
                            L1 = Mat_Bang_Dam.StringExtensions.Mid(Text_Temp, vitri_L1 + 2, vitri_L2 - vitri_L1 - 1)
                            L2 = Mat_Bang_Dam.StringExtensions.Mid(Text_Temp, vitri_L2 + 2, vitri_L3 - vitri_L2 - 1)
                            L3 = Mat_Bang_Dam.StringExtensions.Mid(Text_Temp, vitri_L3 + 2)
                    End Select

                    'Xac dinh tam
                    Select Case Type_ID
                        ' Picks the segment returned in PT1 and PT2: vertices 5–6 for type 1, 0–1
                        ' for types 2–4 and 9, and 1–2 for types 5–8. The polyline needs at least
                        ' that many vertices.
                        Case 1
                            PT1 = acPline.GetPoint2dAt(5)
                            PT2 = acPline.GetPoint2dAt(6)
                        Case 2, 3, 4, 9
                            PT1 = acPline.GetPoint2dAt(0)
                            PT2 = acPline.GetPoint2dAt(1)
                        Case 5, 6, 7, 8
                            PT1 = acPline.GetPoint2dAt(1)
                            PT2 = acPline.GetPoint2dAt(2)
                    End Select
                End If
            End If
            acTrans.Commit()
        End Using
    End Sub


    ''' <summary>
    ''' Gives the bar a new code and rebuilds its data string. It replaces the polyline's XData for
    ''' SYS_XData_App_SAN, then adds three annotations that share the code: a label one scale unit
    ''' to the left of the PT1–PT2 segment, and a "?" mark text and circle 2.5 units to the right. A
    ''' type outside 1–9 leaves the string empty.
    ''' </summary>
    Public Sub Hieu_Chinh_Thanh_Thep(ByRef acSSObj As Object, ByVal tFi As Integer, ByVal tA As Integer, ByVal tQuantity As Integer, ByVal tType As Integer, ByVal L1 As Double, ByVal L2 As Double, ByVal L3 As Double, ByVal PT1 As Point3d, ByVal PT2 As Point3d)

        Dim Code As String = CREATE_NEW_OBJECT_CODE()
        Dim Type_ID As Integer = tType
        Dim Text_Temp As String = ""
        Select Case tType
            Case 1, 2, 3, 4, 9 '9 la the gia cho the mu

                Text_Temp = Code & "!" & tFi & "@" & tA &
                                    "#" & tQuantity & "$" & L1
            Case 5, 6, 7, 8
                Text_Temp = Code & "!" & tFi & "@" & tA &
                                    "#" & tQuantity & "$" & L1 &
                                    "%" & L2 & "^" & L3
        End Select

        ' The segment angle passes through Xoay_Goc_Ve_Chuan_Quy_Uoc and then drives both the
        ' offset direction and the text rotation.
        Dim Goc As Double = Goc_Doan_Thang_by_Point(PT1, PT2)
        Goc = Xoay_Goc_Ve_Chuan_Quy_Uoc(Goc)


        Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database

        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            '@Doan nay kiem tra co hoan chinh hay khong

            If Not IsDBNull(acSSObj) Then
                '@ Open the selected object for write
                Dim acEnt As Entity = acTrans.GetObject(acSSObj.ObjectId, OpenMode.ForWrite)
                Dim acPline As Polyline = acEnt
                ' The application name has to be registered before XData tagged with it can be
                ' set.
                AddRegAppTableRecord(SYS_XData_App_SAN)
                Dim rbNew_Bar = New ResultBuffer(
                New TypedValue(1001, SYS_XData_App_SAN),
                New TypedValue(1000, Text_Temp),
                New TypedValue(1070, Type_ID))
                ' This replaces only the ZENVONIX group on the polyline. XData of other
                ' applications stays.
                acPline.XData = rbNew_Bar

            End If
            acTrans.Commit()
        End Using

        ' Midpoint of the segment. With PT1 (0,0), PT2 (1000,0), scale 1 and an angle that stays
        ' 0, the label goes to (500,1) and the mark and circle to (500,-2.5).
        Dim X_mid As Double = (PT1.X / 2) + (PT2.X / 2)
        Dim Y_mid As Double = (PT1.Y / 2) + (PT2.Y / 2)

        Add_Text_THEP_with_XData(X_mid + SYS_Draw_Scale_SAN_SAN * Math.Cos(Goc + Math.PI / 2),
                Y_mid + SYS_Draw_Scale_SAN_SAN * Math.Sin(Goc + Math.PI / 2), ("%%C" & tFi & SYS_A_Symbol & tA),
                2.5 * SYS_Draw_Scale_SAN_SAN, Goc, Code)

        ' The "?" is a placeholder; Danh_So_Thep_Ex_Ex sets the number later by matching this code
        ' against the bar list.
        Add_Text_SOTHEP_with_XData(X_mid + 2.5 * SYS_Draw_Scale_SAN_SAN * Math.Cos(Goc - Math.PI / 2),
                Y_mid + 2.5 * SYS_Draw_Scale_SAN_SAN * Math.Sin(Goc - Math.PI / 2), "?", 2.5 * SYS_Draw_Scale_SAN_SAN, Goc, Code)

        Add_Circle_SOTHEP_with_XDATA(X_mid + 2.5 * SYS_Draw_Scale_SAN_SAN * Math.Cos(Goc - Math.PI / 2),
                Y_mid + 2.5 * SYS_Draw_Scale_SAN_SAN * Math.Sin(Goc - Math.PI / 2), 2.5 * SYS_Draw_Scale_SAN_SAN, Code)
    End Sub

    ''' <summary>
    ''' Scale is the height of the first single-line text on SYS_L_VTS_TEXT_THEP divided by 2.5,
    ''' because labels are drawn at 2.5 × scale. A height of 250 gives a scale of 100. The scale is
    ''' reset to 0 first, so it stays 0 when no such text exists or the selection fails.
    ''' </summary>
    Public Sub Get_Draw_Scale_SAN()
        Dim ed As Editor = Application.DocumentManager.MdiActiveDocument.Editor
        Dim fts(1) As TypedValue
        fts.SetValue(New TypedValue(DxfCode.Start, "TEXT"), 0)
        fts.SetValue(New TypedValue(DxfCode.LayerName, SYS_L_VTS_TEXT_THEP), 1)
        SYS_Draw_Scale_SAN_SAN = 0
        Dim filter As New SelectionFilter(fts)
        Dim pr As PromptSelectionResult = ed.SelectAll(filter)
        If pr.Status <> PromptStatus.OK Then
            Return
        End If

        Dim acSSet As SelectionSet = pr.Value

        If acSSet.Count > 0 Then
            Dim acSSObj As Object = acSSet(0)
            Dim acDoc_Draw_Scale As Document = Application.DocumentManager.MdiActiveDocument
            Dim acCurDb As Database = acDoc_Draw_Scale.Database

            Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
                '@Doan nay kiem tra co hoan chinh hay khong

                If Not IsDBNull(acSSObj) Then
                    Dim acEnt As Entity = acTrans.GetObject(acSSObj.ObjectId, OpenMode.ForRead)
                    Dim acText As DBText = acEnt
                    SYS_Draw_Scale_SAN_SAN = acText.Height / 2.5
                End If
                acTrans.Commit()
            End Using
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Exchange sort, ascending by A_Toa_Do, over the 1-based list with swaps done by
    ''' Trao_Doi_Gia_Tri_SAN. Coordinates 300, 100, 200 end as 100, 200, 300.
    ''' </summary>
    Public Sub Section_Sap_Xep_Lai_Truc_Theo_Toan_Do()
        For i As Integer = 1 To Data_Section_Axis_Num - 1
            For j As Integer = i + 1 To Data_Section_Axis_Num
                If Data_Section_Axis_List(i).A_Toa_Do > Data_Section_Axis_List(j).A_Toa_Do Then
                    'Cho truongnay len thanh First
                    Trao_Doi_Gia_Tri_SAN(Data_Section_Axis_List(i), Data_Section_Axis_List(j))
                End If
            Next
        Next

    End Sub

    ''' <summary>
    ''' Same exchange sort applied to the border list.
    ''' </summary>
    Public Sub Section_Sap_Xep_Lai_Border_Theo_Toan_Do()
        For i As Integer = 1 To Data_Section_Border_Num - 1
            For j As Integer = i + 1 To Data_Section_Border_Num
                If Data_Section_Border_List(i).A_Toa_Do > Data_Section_Border_List(j).A_Toa_Do Then
                    'Cho truongnay len thanh First
                    Trao_Doi_Gia_Tri_SAN(Data_Section_Border_List(i), Data_Section_Border_List(j))
                End If
            Next
        Next

    End Sub


    ''' <summary>
    ''' The origin is the first axis coordinate, or the first border coordinate when there are no
    ''' axes, or 0 when both lists are empty. It is the smallest value only after the sort routines
    ''' above have run.
    ''' </summary>
    Public Function Return_Section_Toa_Do_Goc() As Decimal
        If Data_Section_Axis_Num = 0 And Data_Section_Border_Num = 0 Then
            Return 0
        Else
            Dim Toa_Do_Goc As Decimal = 0
            If Data_Section_Axis_Num = 0 Then
                Toa_Do_Goc = Data_Section_Border_List(1).A_Toa_Do
            Else
                Toa_Do_Goc = Data_Section_Axis_List(1).A_Toa_Do
            End If

            Return Toa_Do_Goc
        End If
    End Function

    ''' <summary>
    ''' With an origin of 1200, an input of 4500 returns 3300.
    ''' </summary>
    Public Function Return_Section_Toa_Do_So_Voi_Goc(ByVal tToa_Do As Decimal) As Decimal
        Dim Toa_Do_So_Voi_Goc As Decimal = Return_Section_Toa_Do_Goc()
        Return tToa_Do - Toa_Do_So_Voi_Goc
    End Function

    ''' <summary>
    ''' Distance from the previous axis. The first axis returns 0, and axes at 0 and 6000 give 6000
    ''' for axis 2.
    ''' </summary>
    Public Function Return_Section_Axis_Nhip(ByVal Axis_ID As Integer) As Decimal
        If Axis_ID = 1 Then
            Return 0
        End If

        Return Data_Section_Axis_List(Axis_ID).A_Toa_Do - Data_Section_Axis_List(Axis_ID - 1).A_Toa_Do

    End Function

    ''' <summary>
    ''' Same rule for borders: the first returns 0, and each other border returns the gap to the one
    ''' before it.
    ''' </summary>
    Public Function Return_Section_Border_Nhip(ByVal Border_ID As Integer) As Decimal
        If Border_ID = 1 Then
            Return 0
        End If

        Return Data_Section_Border_List(Border_ID).A_Toa_Do - Data_Section_Border_List(Border_ID - 1).A_Toa_Do

    End Function

    ''' <summary>
    ''' Clear span is this span's left support minus the previous span's right support. With 6200
    ''' and 11800 the result is 5600. For Span_ID 1, span 0 is requested.
    ''' </summary>
    Public Function Return_Section_Nhip_Thong_Thuy(ByVal Span_ID As Integer) As Decimal

        Dim Support_Right_Last As Decimal = Return_Section_Support_Right(Span_ID - 1)
        Dim Support_Left_Cur As Decimal = Return_Section_Support_Left(Span_ID)
        Return Support_Left_Cur - Support_Right_Last

    End Function

End Module
