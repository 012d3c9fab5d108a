' Builds a cut-down copy of a beam drawing. BB_Copy_Objects clones the selected entities into
' model space, shifted by a displacement, and records the clones in an ArrayList. The BB_Break_*
' routines then erase or trim everything beyond one or two support X positions, draw a break line
' there and add new labels and dimensions at the cut ends. Axis and support positions are read
' from the copied geometry: LA.TRUC lines give axis X values, LA.BT lines tagged with ALTARIX.COM
' XData give support edges, and LA.TC lines carry bar codes. BB_Get_Axis_Line_List must run before
' BB_Break_Mirror, because it fills the module-level axis array that BB_Break_Mirror reads. Each
' helper opens and commits its own transaction on the active document, and the deleting helpers
' also drop erased entries from the shared ArrayList so later helpers meet only live entities.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Microsoft.VisualBasic
Imports Autodesk.AutoCAD.Runtime

Imports System.Collections

Module molBreakBeam

    ''' <summary>
    ''' Entries are stored from index 1 up to BB_Axis_Line_Num, and slot 0 is never written by
    ''' BB_Get_Axis_Line_List, so every loop over this array runs from 1. The bound of 50 gives 51
    ''' slots.
    ''' </summary>
    Public BB_Axis_Line_List(50) As BB_Axis_Line_Info
    ''' <summary>
    ''' Holds the count of valid entries in BB_Axis_Line_List. It is reset to 0 at the start of each
    ''' BB_Get_Axis_Line_List call, and BB_Break_Mirror reads it to choose the middle support or the
    ''' midpoint between the two middle axes.
    ''' </summary>
    Public BB_Axis_Line_Num As Integer
    Public BB_acSSet As SelectionSet
    Public BB_BasePoint As Point3d

    ''' <summary>
    ''' Holds one axis line: its X position, its vertical extent, and the text found at a fixed
    ''' offset below its lower end.
    ''' </summary>
    Public Structure BB_Axis_Line_Info
        ''' <summary>
        ''' Taken from the line's start point only, so for a tilted line the end point X plays no
        ''' part.
        ''' </summary>
        Public A_X As Decimal
        ''' <summary>
        ''' B_Ymin and C_Ymax are ordered with Math.Min and Math.Max, so the direction in which the
        ''' line was drawn does not matter.
        ''' </summary>
        Public B_Ymin As Decimal
        Public C_Ymax As Decimal
        ''' <summary>
        ''' Stays empty when no cyan text lies inside the search window below the axis.
        ''' </summary>
        Public D_Label As String
    End Structure

    ''' <summary>
    ''' Works in three passes inside one transaction. It collects the LA.TRUC lines, orders them by
    ''' X, and then, for each axis, scans the whole selection again for a colour-4 DBText near a
    ''' point below that axis. The cost is therefore axis count times selection size.
    ''' </summary>
    Sub BB_Get_Axis_Line_List(ByVal acSSet As SelectionSet)
        Dim acDocMg As DocumentManager = Application.DocumentManager
        Dim acDoc As Document = acDocMg.MdiActiveDocument
        Dim acDb As Database = acDoc.Database

        ' Resetting here makes a repeated call overwrite the array instead of adding to it.
        BB_Axis_Line_Num = 0
        Using acTrans As Transaction = acDb.TransactionManager.StartTransaction()
            For Each SSObj As SelectedObject In acSSet
                If Not IsDBNull(SSObj) Then
                    Dim acEnt As Entity = acTrans.GetObject(SSObj.ObjectId, OpenMode.ForRead)
                    ' Only the layer is tested before the assignment to Line, so every LA.TRUC
                    ' entity in the selection is expected to be a Line object.
                    If acEnt.Layer = "LA.TRUC" Then
                        Dim acLine As Line = acEnt
                        ' The counter is incremented before the store, so the first line lands at
                        ' index 1, matching the 1-based loops below.
                        BB_Axis_Line_Num += 1
                        BB_Axis_Line_List(BB_Axis_Line_Num).A_X = acLine.StartPoint.X
                        BB_Axis_Line_List(BB_Axis_Line_Num).B_Ymin = Math.Min(acLine.StartPoint.Y, acLine.EndPoint.Y)
                        BB_Axis_Line_List(BB_Axis_Line_Num).C_Ymax = Math.Max(acLine.StartPoint.Y, acLine.EndPoint.Y)
                        BB_Axis_Line_List(BB_Axis_Line_Num).D_Label = ""
                    End If
                End If
            Next
            '---------------Sắp xếp lại danh sách nhóm cột theo trục X tăng dần
            For i As Integer = 1 To BB_Axis_Line_Num - 1
                ' Compares each pair (i, j) with i < j exactly once: n lines give n(n-1)/2
                ' comparisons, for example 6 for 4 lines.
                For j As Integer = i + 1 To BB_Axis_Line_Num
                    If BB_Axis_Line_List(i).A_X > BB_Axis_Line_List(j).A_X Then
                        ' For the ordering described in the comment above, Trao_Doi_Gia_Tri has to
                        ' exchange its two arguments in place; whole structures are passed, so X,
                        ' the Y extent and the label move together.
                        Call Trao_Doi_Gia_Tri(BB_Axis_Line_List(i), BB_Axis_Line_List(j))
                    End If
                Next
            Next

            ' Runs after the ordering, so label i belongs to the i-th axis from the left.
            For i As Integer = 1 To BB_Axis_Line_Num
                For Each SSObj As SelectedObject In acSSet
                    If Not IsDBNull(SSObj) Then
                        Dim acEnt As Entity = acTrans.GetObject(SSObj.ObjectId, OpenMode.ForRead)
                        ' The type is matched by its runtime class name. VB's And does not
                        ' short-circuit, so ColorIndex is read for every entity.
                        If acEnt.GetType.Name = "DBText" And acEnt.ColorIndex = 4 Then
                            Dim acText As DBText = acEnt
                            ' The expected label row sits below the axis bottom. For example, with
                            ' B_Ymin = 100, SYS_D_DimFoot1 = 5, SYS_D_TextH_MID = 3.5 and
                            ' SYS_D_TextH_SM = 2.5, tY = 100 − 10 − 3.5 − 1.6 = 84.9.
                            Dim tY As Decimal = BB_Axis_Line_List(i).B_Ymin - 2 * SYS_D_DimFoot1 - SYS_D_TextH_MID - 0.64 * SYS_D_TextH_SM
                            ' Accepts an alignment point strictly inside a square of side
                            ' SYS_D_TextH_SM centred on (A_X, tY). With the numbers above and A_X
                            ' = 0, X must lie in (−1.25, 1.25) and Y in (83.65, 86.15). A point
                            ' exactly on the edge is rejected.
                            If acText.AlignmentPoint.X < BB_Axis_Line_List(i).A_X + 0.5 * SYS_D_TextH_SM And acText.AlignmentPoint.X > BB_Axis_Line_List(i).A_X - 0.5 * SYS_D_TextH_SM _
                                And acText.AlignmentPoint.Y > tY - 0.5 * SYS_D_TextH_SM And acText.AlignmentPoint.Y < tY + 0.5 * SYS_D_TextH_SM Then
                                ' No loop exit follows a match, so if several texts qualify, the
                                ' last one in selection order sets the label.
                                BB_Axis_Line_List(i).D_Label = acText.TextString
                            End If
                        End If
                    End If
                Next
            Next

            ' Nothing was opened for write, so the commit only closes the transaction.
            acTrans.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Returns the X of the Sup_ID-th LA.TRUC line of a SelectionSet, counted from 1 in the order
    ''' the sort produces. Sup_ID 0 returns List(0), which is never filled and so is 0. A Sup_ID
    ''' above the line count raises an IndexOutOfRangeException.
    ''' </summary>
    Function BB_Get_Axis_Line_X_by_SupID_2(ByVal acSSet As SelectionSet, ByVal Sup_ID As Integer) As Decimal
        Dim acDocMg As DocumentManager = Application.DocumentManager
        Dim acDoc As Document = acDocMg.MdiActiveDocument
        Dim acDb As Database = acDoc.Database
        ' Starts with one unused slot so that line k can be stored at index k. Each ReDim Preserve
        ' below grows the array by one and keeps the earlier values.
        Dim List(0) As Decimal
        ' The counter is a Decimal, so each use as an index goes through Convert.ToInt32.
        Dim List_ID As Decimal
        List_ID = 0
        Using acTrans As Transaction = acDb.TransactionManager.StartTransaction()
            For Each SSObj As SelectedObject In acSSet
                If Not IsDBNull(SSObj) Then
                    Dim acEnt As Entity = acTrans.GetObject(SSObj.ObjectId, OpenMode.ForRead)
                    If acEnt.Layer = "LA.TRUC" Then
                        Dim acLine As Line = acEnt
                        List_ID = List_ID + 1
                        ReDim Preserve List(Convert.ToInt32(List_ID))
                        ' Only the start point X is kept; the Y extent is not stored here.
                        List(Convert.ToInt32(List_ID)) = acLine.StartPoint.X
                    End If
                End If
            Next
            acTrans.Commit()
        End Using

        '---------------Sắp xếp lại danh sách nhóm cột theo trục X tăng dần
        For i As Decimal = 1 To List_ID - 1
            ' The exchange sort from BB_Get_Axis_Line_List, applied to bare X values.
            For j As Decimal = i + 1 To List_ID
                If List(Convert.ToInt32(i)) > List(Convert.ToInt32(j)) Then
                    Call Trao_Doi_Gia_Tri(List(Convert.ToInt32(i)), List(Convert.ToInt32(j)))
                End If
            Next
        Next
        ' Example: LA.TRUC lines at X 600, 0 and 300 are ordered as 0, 300, 600, so Sup_ID 2
        ' returns 300.
        BB_Get_Axis_Line_X_by_SupID_2 = List(Sup_ID)
    End Function

    ''' <summary>
    ''' Same lookup as BB_Get_Axis_Line_X_by_SupID_2, but over the ArrayList of copied entities that
    ''' the break routines work on.
    ''' </summary>
    Function BB_Get_Axis_Line_X_by_SupID(ByVal acSSet As ArrayList, ByVal Sup_ID As Integer) As Decimal
        Dim acDocMg As DocumentManager = Application.DocumentManager
        Dim acDoc As Document = acDocMg.MdiActiveDocument
        Dim acDb As Database = acDoc.Database
        Dim List(0) As Decimal
        Dim List_ID As Decimal
        List_ID = 0
        Using acTrans As Transaction = acDb.TransactionManager.StartTransaction()
            ' The loop variable has no declared type, so SSObj.ObjectId is resolved by late
            ' binding at run time. This works for the Entity clones that BB_Copy_Objects puts in
            ' the list.
            For Each SSObj In acSSet
                If Not IsDBNull(SSObj) Then
                    Dim acEnt As Entity = acTrans.GetObject(SSObj.ObjectId, OpenMode.ForRead)
                    If acEnt.Layer = "LA.TRUC" Then
                        Dim acLine As Line = acEnt
                        List_ID = List_ID + 1
                        ReDim Preserve List(Convert.ToInt32(List_ID))
                        List(Convert.ToInt32(List_ID)) = acLine.StartPoint.X
                    End If
                End If
            Next
            acTrans.Commit()
        End Using

        '---------------Sắp xếp lại danh sách nhóm cột theo trục X tăng dần
        For i As Decimal = 1 To List_ID - 1
            For j As Decimal = i + 1 To List_ID
                If List(Convert.ToInt32(i)) > List(Convert.ToInt32(j)) Then
                    Call Trao_Doi_Gia_Tri(List(Convert.ToInt32(i)), List(Convert.ToInt32(j)))
                End If
            Next
        Next
        ' Gives the same index range and failure cases as BB_Get_Axis_Line_X_by_SupID_2.
        BB_Get_Axis_Line_X_by_SupID = List(Sup_ID)
    End Function

    ''' <summary>
    ''' Finds the right-hand edge of the beam segment that ends at support SUP_ID. It selects LA.BT
    ''' lines whose ALTARIX.COM XData has the 1070 value 32 and a 1000 string equal to SUP_ID − 1,
    ''' then returns the largest end point X among them. Example: for SUP_ID 3, lines tagged "2"
    ''' ending at 1200 and 1500 give 1500. With no match it returns 0.
    ''' </summary>
    Function BB_Get_Left_Support_X_by_SUP_ID(ByVal acSSet As ArrayList, ByVal SUP_ID As Decimal) As Decimal
        Dim acDocMg As DocumentManager = Application.DocumentManager
        Dim acDoc As Document = acDocMg.MdiActiveDocument
        Dim acDb As Database = acDoc.Database
        Dim List(0) As Decimal
        Dim List_ID As Decimal
        List_ID = 0
        Using acTrans As Transaction = acDb.TransactionManager.StartTransaction()
            For Each SSObj In acSSet
                If Not IsDBNull(SSObj) Then
                    Dim acEnt As Entity = acTrans.GetObject(SSObj.ObjectId, OpenMode.ForRead)
                    ' Both the class name and the layer must match; other entities are skipped
                    ' without being cast.
                    If acEnt.GetType.Name = "Line" And acEnt.Layer = "LA.BT" Then
                        Dim acLine As Line = acEnt

                        Dim acDBObj As DBObject = acTrans.GetObject(acLine.ObjectId, OpenMode.ForRead)
                        ' A line with no XData under this application name returns Nothing and is
                        ' skipped.
                        Dim resBuf As ResultBuffer = acDBObj.GetXDataForApplication("ALTARIX.COM")

                        ' The integer −1 is converted to the string "-1", so a line with no 1000
                        ' entry is compared as −1 and never matches a support of 0 or above.
                        Dim Field_Name As String = -1
                        ' Stays 0 when there is no 1070 entry, which can never equal 32.
                        Dim Field_Value As Integer
                        If resBuf IsNot Nothing Then
                            For Each resVal As TypedValue In resBuf
                                ' If a type code occurs more than once in the buffer, the last
                                ' value wins.
                                If resVal.TypeCode = 1000 Then Field_Name = resVal.Value
                                If resVal.TypeCode = 1070 Then Field_Value = resVal.Value
                            Next
                            '-----------------------------------------------------------------
                            If Field_Value = 32 And Field_Name = SUP_ID - 1 Then
                                ' Comparing the String Field_Name with the Decimal SUP_ID − 1
                                ' converts the string to a number, so a tag of "2" matches SUP_ID
                                ' 3. A tag that is not numeric makes the comparison throw.
                                List_ID = List_ID + 1
                                ReDim Preserve List(Convert.ToInt32(List_ID))
                                ' The left-support lookup keeps end points. The right-support
                                ' lookup below keeps start points.
                                List(Convert.ToInt32(List_ID)) = acLine.EndPoint.X
                            End If
                        End If
                    End If
                End If
            Next
            acTrans.Commit()
        End Using

        '---------------Sắp xếp lại danh sách theo trục X giảm dần
        For i As Decimal = 1 To List_ID - 1
            For j As Decimal = i + 1 To List_ID
                ' The test is the reverse of the axis sorts (less-than), so the intended order is
                ' largest first and List(1) is the maximum.
                If List(Convert.ToInt32(i)) < List(Convert.ToInt32(j)) Then
                    Call Trao_Doi_Gia_Tri(List(Convert.ToInt32(i)), List(Convert.ToInt32(j)))
                End If
            Next
        Next

        ' When nothing matched, the function result is never assigned and the Decimal default of 0
        ' is returned.
        If List_ID > 0 Then
            BB_Get_Left_Support_X_by_SUP_ID = List(1)
        End If
    End Function

    ''' <summary>
    ''' The mirror of BB_Get_Left_Support_X_by_SUP_ID. It matches the tag equal to SUP_ID itself and
    ''' collects start point X values, then returns the largest. In BB_Break_Mid, support 2's left
    ''' edge therefore comes from lines tagged "1" and its right edge from lines tagged "2".
    ''' </summary>
    Function BB_Get_Right_Support_X_by_SUP_ID(ByVal acSSet As ArrayList, ByVal SUP_ID As Decimal) As Decimal
        Dim acDocMg As DocumentManager = Application.DocumentManager
        Dim acDoc As Document = acDocMg.MdiActiveDocument
        Dim acDb As Database = acDoc.Database
        Dim List(0) As Decimal
        Dim List_ID As Decimal
        List_ID = 0
        Using acTrans As Transaction = acDb.TransactionManager.StartTransaction()
            For Each SSObj In acSSet
                If Not IsDBNull(SSObj) Then
                    Dim acEnt As Entity = acTrans.GetObject(SSObj.ObjectId, OpenMode.ForRead)
                    If acEnt.GetType.Name = "Line" And acEnt.Layer = "LA.BT" Then
                        Dim acLine As Line = acEnt

                        Dim acDBObj As DBObject = acTrans.GetObject(acLine.ObjectId, OpenMode.ForRead)
                        Dim resBuf As ResultBuffer = acDBObj.GetXDataForApplication("ALTARIX.COM")

                        ' As on the left side, "-1" is the value compared when the XData carries
                        ' no 1000 entry.
                        Dim Field_Name As String = -1
                        Dim Field_Value As Integer
                        If resBuf IsNot Nothing Then
                            For Each resVal As TypedValue In resBuf
                                If resVal.TypeCode = 1000 Then Field_Name = resVal.Value
                                If resVal.TypeCode = 1070 Then Field_Value = resVal.Value
                            Next
                            '-----------------------------------------------------------------
                            If Field_Value = 32 And Field_Name = SUP_ID Then
                                List_ID = List_ID + 1
                                ReDim Preserve List(Convert.ToInt32(List_ID))
                                ' Start point X is used here, whereas the left lookup uses end
                                ' point X.
                                List(Convert.ToInt32(List_ID)) = acLine.StartPoint.X
                            End If
                        End If
                    End If
                End If
            Next
            acTrans.Commit()
        End Using

        '---------------Sắp xếp lại danh sách theo trục X giảm dần
        For i As Decimal = 1 To List_ID - 1
            For j As Decimal = i + 1 To List_ID
                If List(Convert.ToInt32(i)) < List(Convert.ToInt32(j)) Then
                    Call Trao_Doi_Gia_Tri(List(Convert.ToInt32(i)), List(Convert.ToInt32(j)))
                End If
            Next
        Next

        If List_ID > 0 Then
            ' Gives 0 when no tagged line was found, which the break routines then use as the cut
            ' position.
            BB_Get_Right_Support_X_by_SUP_ID = List(1)
        End If
    End Function

    ''' <summary>
    ''' Reads bar codes from the ALTARIX.COM XData of exactly horizontal LA.TC lines ending within
    ''' ±SYS_Bar_Ao1 of X_R. Codes 11–13 fill the top slots and 21–23 the bottom ones. Slots 12, 13,
    ''' 22 and 23 also raise their Has_ flags. Slots no line fills keep "2220" and their flags stay
    ''' False.
    ''' </summary>
    Sub BB_Get_XData_Right(ByVal acSSet As ArrayList, ByVal X_R As Decimal, ByRef tXData11 As String, ByRef tXData12 As String, ByRef Has_M1 As Boolean, ByRef tXData13 As String, ByRef Has_K1 As Boolean, ByRef tXData21 As String, ByRef tXData22 As String, ByRef Has_M2 As Boolean, ByRef tXData23 As String, ByRef Has_K2 As Boolean)
        Dim acDocMg As DocumentManager = Application.DocumentManager
        Dim acDoc As Document = acDocMg.MdiActiveDocument
        Dim acDb As Database = acDoc.Database

        ' Assigning 0 to a Boolean yields False. All four flags are cleared before the scan so a
        ' previous call's values cannot leak through the ByRef arguments.
        Has_K1 = 0
        Has_K2 = 0
        Has_M1 = 0
        Has_M2 = 0

        ' Every slot gets a four-character default so the callers' Left, Mid and CInt slicing
        ' always has digits to parse.
        tXData11 = "2220"
        tXData12 = "2220"
        tXData13 = "2220"
        tXData21 = "2220"
        tXData22 = "2220"
        tXData23 = "2220"
        Using acTrans As Transaction = acDb.TransactionManager.StartTransaction()
            ' The loop is indexed over the ArrayList; nothing is removed from it here.
            For i As Integer = 0 To acSSet.Count - 1
                Dim SSObj As Object = acSSet(i)
                If Not IsDBNull(SSObj) Then
                    Dim acEnt As Entity = acTrans.GetObject(SSObj.ObjectId, OpenMode.ForRead)
                    If acEnt.GetType.Name = "Line" And acEnt.Layer = "LA.TC" Then
                        Dim acLine As Line = acEnt
                        ' Keeps only exactly horizontal lines whose end point X lies strictly
                        ' within ±SYS_Bar_Ao1 of X_R. The callers pass the support X plus
                        ' SYS_Break_At_Lenght, which is where BB_Trim_Line_Right_by_X moved the
                        ' cut ends.
                        If acLine.StartPoint.Y = acLine.EndPoint.Y And acLine.EndPoint.X > X_R - SYS_Bar_Ao1 And acLine.EndPoint.X < X_R + SYS_Bar_Ao1 Then
                            Dim acDBObj As DBObject = acTrans.GetObject(acLine.ObjectId, OpenMode.ForRead)
                            Dim resBuf As ResultBuffer = acDBObj.GetXDataForApplication("ALTARIX.COM")

                            ' Reset for each line, so a line whose buffer has no 1000 entry writes
                            ' the default code into its slot.
                            Dim Field_Name As String = "2220"
                            Dim Field_Value As Integer
                            If resBuf IsNot Nothing Then
                                For Each resVal As TypedValue In resBuf
                                    If resVal.TypeCode = 1000 Then Field_Name = resVal.Value
                                    If resVal.TypeCode = 1070 Then Field_Value = resVal.Value
                                Next
                                ' Values outside 11–13 and 21–23 change nothing. If two lines
                                ' carry the same value, the later line in the list decides the
                                ' slot.
                                Select Case Field_Value
                                    Case 11
                                        tXData11 = Field_Name
                                    Case 12
                                        tXData12 = Field_Name
                                        Has_M1 = True
                                    Case 13
                                        tXData13 = Field_Name
                                        Has_K1 = True
                                    Case 21
                                        tXData21 = Field_Name
                                    Case 22
                                        tXData22 = Field_Name
                                        Has_M2 = True
                                    Case 23
                                        tXData23 = Field_Name
                                        Has_K2 = True
                                End Select
                            End If
                        End If
                    End If
                End If
            Next
            acTrans.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' The left-side counterpart of BB_Get_XData_Right. It keeps horizontal LA.TC lines whose start
    ''' point X lies strictly within ±SYS_Bar_Ao1 of X_L, with the same defaults and slot
    ''' assignment.
    ''' </summary>
    Sub BB_Get_XData_Left(ByVal acSSet As ArrayList, ByVal X_L As Decimal, ByRef tXData11 As String, ByRef tXData12 As String, ByRef Has_M1 As Boolean, ByRef tXData13 As String, ByRef Has_K1 As Boolean, ByRef tXData21 As String, ByRef tXData22 As String, ByRef Has_M2 As Boolean, ByRef tXData23 As String, ByRef Has_K2 As Boolean)
        Dim acDocMg As DocumentManager = Application.DocumentManager
        Dim acDoc As Document = acDocMg.MdiActiveDocument
        Dim acDb As Database = acDoc.Database

        ' The flags and strings are reset for the same reason as in BB_Get_XData_Right.
        Has_K1 = 0
        Has_K2 = 0
        Has_M1 = 0
        Has_M2 = 0
        tXData11 = "2220"
        tXData12 = "2220"
        tXData13 = "2220"
        tXData21 = "2220"
        tXData22 = "2220"
        tXData23 = "2220"
        Using acTrans As Transaction = acDb.TransactionManager.StartTransaction()
            For i As Integer = 0 To acSSet.Count - 1
                Dim SSObj As Object = acSSet(i)
                If Not IsDBNull(SSObj) Then
                    Dim acEnt As Entity = acTrans.GetObject(SSObj.ObjectId, OpenMode.ForRead)
                    If acEnt.GetType.Name = "Line" And acEnt.Layer = "LA.TC" Then
                        Dim acLine As Line = acEnt
                        ' BB_BreakAt_Left passes Left_Support_X − SYS_Break_At_Lenght, the X to
                        ' which BB_Trim_Line_Left_by_X moved the start points.
                        If acLine.StartPoint.Y = acLine.EndPoint.Y And acLine.StartPoint.X > X_L - SYS_Bar_Ao1 And acLine.StartPoint.X < X_L + SYS_Bar_Ao1 Then
                            Dim acDBObj As DBObject = acTrans.GetObject(acLine.ObjectId, OpenMode.ForRead)
                            Dim resBuf As ResultBuffer = acDBObj.GetXDataForApplication("ALTARIX.COM")
                            If resBuf IsNot Nothing Then
                                ' Declared inside the XData check, but it starts with the same
                                ' default code as on the right side.
                                Dim Field_Name As String = "2220"
                                Dim Field_Value As Integer
                                For Each resVal As TypedValue In resBuf
                                    If resVal.TypeCode = 1000 Then Field_Name = resVal.Value
                                    If resVal.TypeCode = 1070 Then Field_Value = resVal.Value
                                Next
                                ' Maps the 1070 value to the slots exactly as the right-side
                                ' routine does.
                                Select Case Field_Value
                                    Case 11
                                        tXData11 = Field_Name
                                    Case 12
                                        tXData12 = Field_Name
                                        Has_M1 = True
                                    Case 13
                                        tXData13 = Field_Name
                                        Has_K1 = True
                                    Case 21
                                        tXData21 = Field_Name
                                    Case 22
                                        tXData22 = Field_Name
                                        Has_M2 = True
                                    Case 23
                                        tXData23 = Field_Name
                                        Has_K2 = True
                                End Select
                            End If
                        End If
                    End If
                End If
            Next
            acTrans.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Reads a real (group code 1040) value from the first horizontal LA.BT line whose end point
    ''' lies strictly within ±SYS_Bar_Ao1 of (X_L, Y_L) in both X and Y. EL stays 0 when no line
    ''' qualifies.
    ''' </summary>
    Sub BB_Get_XData_Elevation_Left(ByVal acSSet As ArrayList, ByVal X_L As Decimal, ByVal Y_L As Decimal, ByRef EL As Decimal)
        Dim acDocMg As DocumentManager = Application.DocumentManager
        Dim acDoc As Document = acDocMg.MdiActiveDocument
        Dim acDb As Database = acDoc.Database

        ' Cleared first, so 0 is what the caller sees when nothing matches.
        EL = 0

        Using acTrans As Transaction = acDb.TransactionManager.StartTransaction()
            For i As Integer = 0 To acSSet.Count - 1
                Dim SSObj As Object = acSSet(i)
                If Not IsDBNull(SSObj) Then
                    Dim acEnt As Entity = acTrans.GetObject(SSObj.ObjectId, OpenMode.ForRead)
                    If acEnt.GetType().Name = "Line" And acEnt.Layer = "LA.BT" Then
                        Dim acLine As Line = acEnt
                        If acLine.StartPoint.Y = acLine.EndPoint.Y And acLine.EndPoint.X > X_L - SYS_Bar_Ao1 And acLine.EndPoint.X < X_L + SYS_Bar_Ao1 And acLine.EndPoint.Y > Y_L - SYS_Bar_Ao1 And acLine.EndPoint.Y < Y_L + SYS_Bar_Ao1 Then
                            Dim acDBObj As DBObject = acTrans.GetObject(acLine.ObjectId, OpenMode.ForRead)
                            Dim resBuf As ResultBuffer = acDBObj.GetXDataForApplication("ALTARIX.COM")
                            If resBuf IsNot Nothing Then
                                For Each resVal As TypedValue In resBuf
                                    ' If the buffer holds several 1040 entries, the last one is
                                    ' returned.
                                    If resVal.TypeCode = 1040 Then EL = resVal.Value
                                Next
                            End If
                            ' The search stops at the first line that fits the position, even if
                            ' that line has no XData, in which case EL remains 0.
                            Exit For
                        End If
                    End If
                End If
            Next
            acTrans.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Finds the elevation for a cut at X. It first gets the top of the LA.BT span at X, then reads
    ''' the 1040 value of the first horizontal LA.BT line that crosses X and lies within SYS_Bar_Ao1
    ''' of that top.
    ''' </summary>
    Sub BB_Get_XData_Elevation_by_X(ByVal acSSet As ArrayList, ByVal X As Decimal, ByRef EL As Decimal)
        Dim acDocMg As DocumentManager = Application.DocumentManager
        Dim acDoc As Document = acDocMg.MdiActiveDocument
        Dim acDb As Database = acDoc.Database

        EL = 0
        Dim Y_B As Decimal
        Dim Y_T As Decimal
        ' Must run before the scan below, because Y_T is the reference height for choosing the
        ' line.
        BB_Get_Span_Border_Y_by_X(acSSet, X, Y_B, Y_T)

        Using acTrans As Transaction = acDb.TransactionManager.StartTransaction()
            For i As Integer = 0 To acSSet.Count - 1
                Dim SSObj As Object = acSSet(i)
                If Not IsDBNull(SSObj) Then
                    Dim acEnt As Entity = acTrans.GetObject(SSObj.ObjectId, OpenMode.ForRead)
                    If acEnt.GetType().Name = "Line" And acEnt.Layer = "LA.BT" Then
                        Dim acLine As Line = acEnt
                        ' The test assumes each line is drawn left to right: it needs StartPoint.X
                        ' < X < EndPoint.X, both strictly, so a line drawn right to left is not
                        ' found.
                        If acLine.StartPoint.Y = acLine.EndPoint.Y And acLine.StartPoint.X < X And acLine.EndPoint.X > X And Math.Abs(acLine.StartPoint.Y - Y_T) < SYS_Bar_Ao1 And Math.Abs(acLine.EndPoint.Y - Y_T) < SYS_Bar_Ao1 Then
                            Dim acDBObj As DBObject = acTrans.GetObject(acLine.ObjectId, OpenMode.ForRead)
                            Dim resBuf As ResultBuffer = acDBObj.GetXDataForApplication("ALTARIX.COM")
                            If resBuf IsNot Nothing Then
                                For Each resVal As TypedValue In resBuf
                                    If resVal.TypeCode = 1040 Then EL = resVal.Value
                                Next
                            End If
                            ' Only the first qualifying line is read.
                            Exit For
                        End If
                    End If
                End If
            Next
            acTrans.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Returns the vertical extent of the LA.BT border at a right-hand cut. It collects the Y of
    ''' every horizontal LA.BT line whose start point X lies within SYS_Bar_Ao1/2 of X, and orders
    ''' the first two found. Fewer than two matches raise an ArgumentOutOfRangeException at Y(1);
    ''' matches after the second are ignored.
    ''' </summary>
    Sub BB_Get_Border_Right_by_X(ByVal acSSet As ArrayList, ByVal X As Decimal, ByRef Y_Bottom As Decimal, ByRef Y_Top As Decimal)
        Dim acDocMg As DocumentManager = Application.DocumentManager
        Dim acDoc As Document = acDocMg.MdiActiveDocument
        Dim acDb As Database = acDoc.Database
        Dim Y As New ArrayList

        Using acTrans As Transaction = acDb.TransactionManager.StartTransaction()
            For i As Integer = 0 To acSSet.Count - 1
                Dim SSObj As Object = acSSet(i)
                If Not IsDBNull(SSObj) Then
                    Dim acEnt As Entity = acTrans.GetObject(SSObj.ObjectId, OpenMode.ForRead)
                    If acEnt.GetType().Name = "Line" Then
                        Dim acLine As Line = acEnt
                        If Math.Abs(acLine.StartPoint.X - X) < (SYS_Bar_Ao1 / 2) And acLine.StartPoint.Y = acLine.EndPoint.Y And acEnt.Layer = "LA.BT" Then
                            ' The Y values are stored in an untyped ArrayList.
                            Y.Add(acLine.StartPoint.Y)
                        End If
                    End If
                End If
            Next
            acTrans.Commit()
        End Using

        ' Y(0) and Y(1) are Objects, so the Math.Min and Math.Max overloads are chosen at run
        ' time.
        Y_Bottom = Math.Min(Y(0), Y(1))
        Y_Top = Math.Max(Y(0), Y(1))
    End Sub

    ''' <summary>
    ''' The left-hand counterpart of BB_Get_Border_Right_by_X. It matches on end point X instead of
    ''' start point X and keeps the end point Y, with the same two-match requirement.
    ''' </summary>
    Sub BB_Get_Border_Left_by_X(ByVal acSSet As ArrayList, ByVal X As Decimal, ByRef Y_Bottom As Decimal, ByRef Y_Top As Decimal)
        Dim acDocMg As DocumentManager = Application.DocumentManager
        Dim acDoc As Document = acDocMg.MdiActiveDocument
        Dim acDb As Database = acDoc.Database
        Dim Y As New ArrayList

        Using acTrans As Transaction = acDb.TransactionManager.StartTransaction()
            For i As Integer = 0 To acSSet.Count - 1
                Dim SSObj As Object = acSSet(i)
                If Not IsDBNull(SSObj) Then
                    Dim acEnt As Entity = acTrans.GetObject(SSObj.ObjectId, OpenMode.ForRead)
                    If acEnt.GetType().Name = "Line" Then
                        Dim acLine As Line = acEnt
                        If Math.Abs(acLine.EndPoint.X - X) < (SYS_Bar_Ao1 / 2) And acLine.StartPoint.Y = acLine.EndPoint.Y And acEnt.Layer = "LA.BT" Then
                            Y.Add(acLine.EndPoint.Y)
                        End If
                    End If
                End If
            Next
            acTrans.Commit()
        End Using

        Y_Bottom = Math.Min(Y(0), Y(1))
        Y_Top = Math.Max(Y(0), Y(1))
    End Sub

    ''' <summary>
    ''' Finds the lowest and highest LA.BT line crossing X, where a line counts if StartPoint.X ≤ X
    ''' ≤ EndPoint.X and its two ends differ in Y by at most SYS_Bar_Ao1. Unlike the border routines
    ''' it uses all matches, not just two. No match at all raises an exception at Y(0).
    ''' </summary>
    Sub BB_Get_Span_Border_Y_by_X(ByVal acSSet As ArrayList, ByVal X As Decimal, ByRef Y_Bottom As Decimal, ByRef Y_Top As Decimal)
        Dim acDocMg As DocumentManager = Application.DocumentManager
        Dim acDoc As Document = acDocMg.MdiActiveDocument
        Dim acDb As Database = acDoc.Database
        Dim Y As New ArrayList

        Using acTrans As Transaction = acDb.TransactionManager.StartTransaction()
            For i As Integer = 0 To acSSet.Count - 1
                Dim SSObj As Object = acSSet(i)
                If Not IsDBNull(SSObj) Then
                    Dim acEnt As Entity = acTrans.GetObject(SSObj.ObjectId, OpenMode.ForRead)
                    If acEnt.GetType().Name = "Line" And acEnt.Layer = "LA.BT" Then
                        Dim acLine As Line = acEnt
                        If acLine.StartPoint.X <= X And acLine.EndPoint.X >= X And Math.Abs(acLine.StartPoint.Y - acLine.EndPoint.Y) <= SYS_Bar_Ao1 Then
                            ' The end point Y is recorded; for nearly horizontal lines this can
                            ' differ from the start point Y by up to SYS_Bar_Ao1.
                            Y.Add(acLine.EndPoint.Y)
                        End If
                    End If
                End If
            Next
            acTrans.Commit()
        End Using

        ' Both bounds start at the first value. The loop then visits Y(0) to Y(Count−1); for
        ' example 50, 0 and 30 give a bottom of 0 and a top of 50.
        Y_Bottom = Y(0)
        Y_Top = Y(0)
        For i As Integer = 1 To Y.Count
            If Y_Bottom > Y(i - 1) Then Y_Bottom = Y(i - 1)
            If Y_Top < Y(i - 1) Then Y_Top = Y(i - 1)
        Next

    End Sub

    ''' <summary>
    ''' Gives the Y range of the LA.TRUC line whose two ends both lie within SYS_Bar_Ao1 of X. If
    ''' several lines match, the last one wins. With no match, the ByRef outputs keep whatever the
    ''' caller passed in.
    ''' </summary>
    Sub BB_Get_Axis_Y_by_X(ByVal acSSet As ArrayList, ByVal X As Decimal, ByRef Y_Bottom As Decimal, ByRef Y_Top As Decimal)
        Dim acDocMg As DocumentManager = Application.DocumentManager
        Dim acDoc As Document = acDocMg.MdiActiveDocument
        Dim acDb As Database = acDoc.Database

        Using acTrans As Transaction = acDb.TransactionManager.StartTransaction()
            For i As Integer = 0 To acSSet.Count - 1
                Dim SSObj As Object = acSSet(i)
                If Not IsDBNull(SSObj) Then
                    Dim acEnt As Entity = acTrans.GetObject(SSObj.ObjectId, OpenMode.ForRead)
                    If acEnt.GetType().Name = "Line" And acEnt.Layer = "LA.TRUC" Then
                        Dim acLine As Line = acEnt
                        If Math.Abs(acLine.StartPoint.X - X) < SYS_Bar_Ao1 And Math.Abs(acLine.EndPoint.X - X) < SYS_Bar_Ao1 Then
                            Y_Bottom = Math.Min(acLine.StartPoint.Y, acLine.EndPoint.Y)
                            Y_Top = Math.Max(acLine.StartPoint.Y, acLine.EndPoint.Y)
                        End If
                    End If
                End If
            Next
            acTrans.Commit()
        End Using

    End Sub

    ''' <summary>
    ''' Looks up the cut position first, then hands it to BB_BreakAt_Left, which removes everything
    ''' to the left of it.
    ''' </summary>
    Sub BB_Break_Left(ByVal acSSet_DEST As ArrayList, ByVal SUP_ID1 As Integer)
        Dim Left_Support_X As Decimal
        Left_Support_X = BB_Get_Left_Support_X_by_SUP_ID(acSSet_DEST, SUP_ID1)
        BB_BreakAt_Left(acSSet_DEST, Left_Support_X)
    End Sub

    ''' <summary>
    ''' All three X values are read before any entity is erased or trimmed, so every lookup sees the
    ''' copy exactly as it was cloned.
    ''' </summary>
    Sub BB_Break_Mid(ByVal acSSet_DEST As ArrayList, ByVal SUP_ID1 As Integer, ByVal SUP_ID2 As Integer)
        Dim Left_Support_X As Decimal
        Dim Right_Support_X As Decimal
        Dim Left_Support_X1 As Decimal

        Left_Support_X = BB_Get_Left_Support_X_by_SUP_ID(acSSet_DEST, SUP_ID1)
        ' Left_Support_X1 is used only at the right-hand cut, to measure the border height and
        ' elevation that are dimensioned there.
        Left_Support_X1 = BB_Get_Left_Support_X_by_SUP_ID(acSSet_DEST, SUP_ID2)
        Right_Support_X = BB_Get_Right_Support_X_by_SUP_ID(acSSet_DEST, SUP_ID2)
        BB_BreakAt_Left(acSSet_DEST, Left_Support_X)
        ' The left cut is made before the right one; each cut works only on entities that are
        ' still in acSSet_DEST.
        BB_BreakAt_Right(acSSet_DEST, Right_Support_X, Left_Support_X1)
    End Sub

    Sub BB_Break_Right(ByVal acSSet_DEST As ArrayList, ByVal SUP_ID2 As Integer)
        Dim Left_Support_X1 As Decimal
        Dim Right_Support_X1 As Decimal
        ' The lookup order does not matter here, because both calls only read.
        Right_Support_X1 = BB_Get_Right_Support_X_by_SUP_ID(acSSet_DEST, SUP_ID2)
        Left_Support_X1 = BB_Get_Left_Support_X_by_SUP_ID(acSSet_DEST, SUP_ID2)
        BB_BreakAt_Right(acSSet_DEST, Right_Support_X1, Left_Support_X1)
    End Sub

    ''' <summary>
    ''' Decides where to cut from BB_Axis_Line_Num, so BB_Get_Axis_Line_List must have run on a
    ''' selection with the same axis lines. The test depends only on what Check_So_Chan returns for
    ''' that count.
    ''' </summary>
    Public Sub BB_Break_Mirror(ByVal acSSet_DEST As ArrayList)
        If Check_So_Chan(BB_Axis_Line_Num) = False Then
            Dim Sup_ID As Integer
            ' The division produces a Double and Int truncates it. For example, with 5 axis lines
            ' Int(2.5) = 2, so Sup_ID = 3.
            Sup_ID = Int(BB_Axis_Line_Num / 2) + 1

            ' Cuts at the right edge of support Sup_ID and keeps everything up to it.
            BB_Break_Right(acSSet_DEST, Sup_ID)

            Dim X As Decimal
            Dim Y_B As Decimal
            Dim Y_T As Decimal

            ' Counts axes in the copied entities in sorted X order, the same index space that
            ' BB_Get_Axis_Line_List uses.
            X = BB_Get_Axis_Line_X_by_SupID(acSSet_DEST, Sup_ID)
            BB_Get_Axis_Y_by_X(acSSet_DEST, X, Y_B, Y_T)
            ' Places the symbol SYS_D_DimFoot2 above the top end of that axis line.
            Add_Mirror_Symbol(X, Y_T + SYS_D_DimFoot2)
        Else
            Dim X1 As Decimal
            Dim X2 As Decimal
            Dim X As Decimal
            Dim Sup_ID1 As Integer
            Dim Sup_ID2 As Integer
            ' For example, with 4 axis lines at X 0, 3000, 6000 and 9000, Sup_ID1 = 2 and Sup_ID2
            ' = 3 select 3000 and 6000.
            Sup_ID1 = Int(BB_Axis_Line_Num / 2)
            Sup_ID2 = Int(BB_Axis_Line_Num / 2) + 1

            X1 = BB_Get_Axis_Line_X_by_SupID(acSSet_DEST, Sup_ID1)
            X2 = BB_Get_Axis_Line_X_by_SupID(acSSet_DEST, Sup_ID2)
            ' With the example above, X = (3000 + 6000) / 2 = 4500, halfway between the two middle
            ' axes.
            X = (X1 + X2) / 2
            ' This cut variant draws its own axis line and symbol at X.
            BB_BreakAt_Right_by_X(acSSet_DEST, X)
        End If
    End Sub

    ''' <summary>
    ''' Cuts off everything right of Right_Support_X. It erases first and trims second, then reads
    ''' the surviving border, draws the break line, labels the cut bars, and dimensions the height
    ''' with its elevation. Left_Support_X only selects which border and elevation are dimensioned.
    ''' </summary>
    Sub BB_BreakAt_Right(ByVal acSSet_DEST As ArrayList, ByVal Right_Support_X As Decimal, ByVal Left_Support_X As Decimal)
        Dim Y_Bottom As Decimal
        Dim Y_Top As Decimal

        ' Each delete helper removes erased entities from acSSet_DEST. Later helpers open every
        ' list entry, and opening an erased object without the openErased flag raises an error.
        BB_Delete_Dim_Right_by_X(acSSet_DEST, Right_Support_X)
        BB_Delete_Line_Right_by_X(acSSet_DEST, Right_Support_X)
        BB_Delete_SLine_Right_by_X(acSSet_DEST, Right_Support_X)
        BB_Delete_Polyline_Right_by_X(acSSet_DEST, Right_Support_X)
        BB_Delete_Text_Right_by_X(acSSet_DEST, Right_Support_X)
        BB_Delete_Circle_Right_by_X(acSSet_DEST, Right_Support_X)
        BB_Delete_Block_Right_by_X(acSSet_DEST, Right_Support_X)
        BB_Delete_Arc_Right_by_X(acSSet_DEST, Right_Support_X)
        ' Trimming comes after the deletions, so only lines that cross the cut are still in the
        ' list. Their ends move to Right_Support_X + SYS_Break_At_Lenght.
        BB_Trim_Line_Right_by_X(acSSet_DEST, Right_Support_X)

        ' Reads the height from the horizontal LA.BT lines that start at the support X, which the
        ' right-side deletes leave in place.
        Call BB_Get_Border_Right_by_X(acSSet_DEST, Right_Support_X, Y_Bottom, Y_Top)
        ' Draws the break line at the same X where the trimmed lines now end, and the XData read
        ' below searches at that X too.
        Call Add_BreakLineY(Right_Support_X + SYS_Break_At_Lenght, Y_Bottom, Y_Top)

        Dim tBar_Top11 As String = ""
        Dim tBar_Top12 As String = ""
        Dim tBar_Mid1 As String = ""
        Dim tBar_Bot11 As String = ""
        Dim tBar_Bot12 As String = ""
        Dim tBar_Bot1 As String = ""

        Dim Has_K1 As Boolean
        Dim Has_M1 As Boolean
        Dim Has_K2 As Boolean
        Dim Has_M2 As Boolean

        ' The top and bottom bar codes come from the LA.TC lines that end at the break line.
        Call BB_Get_XData_Right(acSSet_DEST, Right_Support_X + SYS_Break_At_Lenght, tBar_Top11, tBar_Top12, Has_M1, tBar_Mid1, Has_K1, tBar_Bot11, tBar_Bot12, Has_M2, tBar_Bot1, Has_K2)

        ' For example, with SYS_D_TextH_SM = 2.5 this gives SYS_Para_Dist = 4 and SYS_Temp_Dist =
        ' 2.
        Dim SYS_Para_Dist As Decimal = 1.6 * SYS_D_TextH_SM
        Dim SYS_Temp_Dist As Decimal = 0.5 * SYS_Para_Dist
        '------------------------------------------------------------------------------------------------------------------------------------------------------------
        If Has_M1 = False Then
            ' Splits the code string by position and passes the pieces in reverse order:
            ' characters from 4 on, then characters 2–3, then character 1. For example, "4185"
            ' gives 5, 18, 4. A piece that is not numeric makes CInt throw. The last argument is
            ' False on the right side and True on the left side.
            Call Add_Bar_Label(Right_Support_X + SYS_Break_At_Lenght + SYS_Temp_Dist, Y_Top + SYS_Para_Dist - SYS_Bar_Ao1, CInt(Mid(tBar_Top11, 4)), CInt(Mid(tBar_Top11, 2, 2)), CInt(Left(tBar_Top11, 1)), False)
        Else
            ' Used when a second top bar (code 12) exists: it passes both top codes, split the
            ' same way.
            Call Add_Bar_Label_2(Right_Support_X + SYS_Break_At_Lenght + SYS_Temp_Dist, Y_Top + SYS_Para_Dist - SYS_Bar_Ao1, CInt(Mid(tBar_Top11, 4)), CInt(Mid(tBar_Top11, 2, 2)), CInt(Left(tBar_Top11, 1)), CInt(Mid(tBar_Top12, 4)), CInt(Mid(tBar_Top12, 2, 2)), CInt(Left(tBar_Top12, 1)), False)
        End If
        ' Draws the leader from the bar end to the label. For example, with the break at 1000,
        ' Y_Top = 500, SYS_Bar_Ao1 = 25, SYS_Para_Dist = 4 and SYS_Temp_Dist = 2, it runs from
        ' (1000, 475) to (1002, 479).
        Add_Line(Right_Support_X + SYS_Break_At_Lenght, Y_Top - SYS_Bar_Ao1, Right_Support_X + SYS_Break_At_Lenght + SYS_Temp_Dist, Y_Top + SYS_Para_Dist - SYS_Bar_Ao1, "LA.KHAC")
        If Has_K1 = True Then
            ' Used when code 13 was found: the label sits below the top bar, lowered by a further
            ' SYS_Bar_Ao1 and by SYS_Para_Dist.
            Call Add_Bar_Label(Right_Support_X + SYS_Break_At_Lenght + SYS_Temp_Dist, Y_Top - SYS_Para_Dist - 2 * SYS_Bar_Ao1, CInt(Mid(tBar_Mid1, 4)), CInt(Mid(tBar_Mid1, 2, 2)), CInt(Left(tBar_Mid1, 1)), False)
            Add_Line(Right_Support_X + SYS_Break_At_Lenght, Y_Top - 2 * SYS_Bar_Ao1, Right_Support_X + SYS_Break_At_Lenght + SYS_Temp_Dist, Y_Top - SYS_Para_Dist - 2 * SYS_Bar_Ao1, "LA.KHAC")
        End If
        '------------------------------------------------------------------------------------------------------------------------------------------------------------

        '-------------------------------------------------------------------------------------------------------------------------------------------------------------
        If Has_M2 = False Then
            ' Mirrors the top labelling downward: the label sits SYS_Para_Dist below the bottom
            ' bar.
            Call Add_Bar_Label(Right_Support_X + SYS_Break_At_Lenght + SYS_Temp_Dist, Y_Bottom - SYS_Para_Dist + SYS_Bar_Ao1, CInt(Mid(tBar_Bot11, 4)), CInt(Mid(tBar_Bot11, 2, 2)), CInt(Left(tBar_Bot11, 1)), False)
        Else
            Call Add_Bar_Label_2(Right_Support_X + SYS_Break_At_Lenght + SYS_Temp_Dist, Y_Bottom - SYS_Para_Dist + SYS_Bar_Ao1, CInt(Mid(tBar_Bot11, 4)), CInt(Mid(tBar_Bot11, 2, 2)), CInt(Left(tBar_Bot11, 1)), CInt(Mid(tBar_Bot12, 4)), CInt(Mid(tBar_Bot12, 2, 2)), CInt(Left(tBar_Bot12, 1)), False)
        End If
        Call Add_Line(Right_Support_X + SYS_Break_At_Lenght, Y_Bottom + SYS_Bar_Ao1, Right_Support_X + SYS_Break_At_Lenght + SYS_Temp_Dist, Y_Bottom - SYS_Para_Dist + SYS_Bar_Ao1, "LA.KHAC")
        If Has_K2 = True Then
            ' The bottom layer's second label goes upward, inside the section, mirroring the
            ' code-13 label at the top.
            Call Add_Bar_Label(Right_Support_X + SYS_Break_At_Lenght + SYS_Temp_Dist, Y_Bottom + SYS_Para_Dist + 2 * SYS_Bar_Ao1, CInt(Mid(tBar_Bot1, 4)), CInt(Mid(tBar_Bot1, 2, 2)), CInt(Left(tBar_Bot1, 1)), False)
            Call Add_Line(Right_Support_X + SYS_Break_At_Lenght, Y_Bottom + 2 * SYS_Bar_Ao1, Right_Support_X + SYS_Break_At_Lenght + SYS_Temp_Dist, Y_Bottom + SYS_Para_Dist + 2 * SYS_Bar_Ao1, "LA.KHAC")
        End If
        '-------------------------------------------------------------------------------------------------------------------------------------------------------------

        '-------------------------------------------------------------------------------------------------------------------------------------------------------------
        Dim Y_Bottom1 As Decimal
        ' The height and elevation are measured at the left support of the kept segment, not at
        ' the cut.
        Dim Y_Top1 As Decimal
        Call BB_Get_Border_Left_by_X(acSSet_DEST, Left_Support_X, Y_Bottom1, Y_Top1)
        Dim ELL As Decimal
        ' Uses the top border Y as the Y of the elevation search point, so the elevation comes
        ' from the top LA.BT line ending at Left_Support_X.
        Call BB_Get_XData_Elevation_Left(acSSet_DEST, Left_Support_X, Y_Top1, ELL)
        ' For example, with SYS_D_TextH_SM = 2.5, the dimension stands 16 units right of the break
        ' line.
        Call Add_DimY(Right_Support_X + SYS_Break_At_Lenght + 6.4 * SYS_D_TextH_SM, Y_Bottom1, Y_Top1, SYS_D_DimFoot2)
        ' The elevation mark sits a further 0.64 × SYS_D_TextH_SM + SYS_D_DimFoot2 to the right,
        ' level with the top border.
        Call Add_CosCD(Right_Support_X + SYS_Break_At_Lenght + 6.4 * SYS_D_TextH_SM + 0.64 * SYS_D_TextH_SM + SYS_D_DimFoot2, Y_Top1, ELL)
        '-------------------------------------------------------------------------------------------------------------------------------------------------------------
    End Sub

    ''' <summary>
    ''' The left-side counterpart of BB_BreakAt_Right: it cuts off everything left of Left_Support_X
    ''' and labels the bars with the side flag True. Unlike the right side, it adds no height
    ''' dimension or elevation.
    ''' </summary>
    Sub BB_BreakAt_Left(ByVal acSSet_DEST As ArrayList, ByVal Left_Support_X As Decimal)
        Dim Y_Bottom As Decimal
        Dim Y_Top As Decimal

        BB_Delete_Dim_Left_by_X(acSSet_DEST, Left_Support_X)
        BB_Delete_Line_Left_by_X(acSSet_DEST, Left_Support_X)
        BB_Delete_SLine_Left_by_X(acSSet_DEST, Left_Support_X)
        BB_Delete_Polyline_Left_by_X(acSSet_DEST, Left_Support_X)
        BB_Delete_Text_Left_by_X(acSSet_DEST, Left_Support_X)
        BB_Delete_Circle_Left_by_X(acSSet_DEST, Left_Support_X)
        BB_Delete_Block_Left_by_X(acSSet_DEST, Left_Support_X)
        BB_Delete_Arc_Left_by_X(acSSet_DEST, Left_Support_X)
        BB_Trim_Line_Left_by_X(acSSet_DEST, Left_Support_X)
        ' Must run after BB_Trim_Line_Left_by_X, because it finds LA.KHAC lines by a start point
        ' already moved to Left_Support_X − SYS_Break_At_Lenght.
        BB_Extent_Frame_Line_Left_by_X(acSSet_DEST, Left_Support_X)
        ' Reads the height from the horizontal LA.BT lines that end at the support X.
        Call BB_Get_Border_Left_by_X(acSSet_DEST, Left_Support_X, Y_Bottom, Y_Top)

        ' The break line sits at the X where the trimmed lines now start, which is also the X that
        ' BB_Get_XData_Left searches.
        Call Add_BreakLineY(Left_Support_X - SYS_Break_At_Lenght, Y_Bottom, Y_Top)
        Dim tBar_Top11 As String = ""
        Dim tBar_Top12 As String = ""
        Dim tBar_Mid1 As String = ""
        Dim tBar_Bot11 As String = ""
        Dim tBar_Bot12 As String = ""
        Dim tBar_Bot1 As String = ""

        Dim Has_K1 As Boolean
        Dim Has_M1 As Boolean
        Dim Has_K2 As Boolean
        Dim Has_M2 As Boolean

        Call BB_Get_XData_Left(acSSet_DEST, Left_Support_X - SYS_Break_At_Lenght, tBar_Top11, tBar_Top12, Has_M1, tBar_Mid1, Has_K1, tBar_Bot11, tBar_Bot12, Has_M2, tBar_Bot1, Has_K2)

        Dim SYS_Para_Dist As Decimal = 1.6 * SYS_D_TextH_SM
        Dim SYS_Temp_Dist As Decimal = 0.5 * SYS_Para_Dist
        '------------------------------------------------------------------------------------------------------------------------------------------------------------
        If Has_M1 = False Then
            ' Labels are placed left of the break line, at the same heights as on the right side.
            Call Add_Bar_Label(Left_Support_X - SYS_Break_At_Lenght - SYS_Temp_Dist, Y_Top + SYS_Para_Dist - SYS_Bar_Ao1, CInt(Mid(tBar_Top11, 4)), CInt(Mid(tBar_Top11, 2, 2)), CInt(Left(tBar_Top11, 1)), True)
        Else
            Call Add_Bar_Label_2(Left_Support_X - SYS_Break_At_Lenght - SYS_Temp_Dist, Y_Top + SYS_Para_Dist - SYS_Bar_Ao1, CInt(Mid(tBar_Top11, 4)), CInt(Mid(tBar_Top11, 2, 2)), CInt(Left(tBar_Top11, 1)), CInt(Mid(tBar_Top12, 4)), CInt(Mid(tBar_Top12, 2, 2)), CInt(Left(tBar_Top12, 1)), True)
        End If
        ' Draws the leader leftward, from the bar start to the label point.
        Call Add_Line(Left_Support_X - SYS_Break_At_Lenght, Y_Top - SYS_Bar_Ao1, Left_Support_X - SYS_Break_At_Lenght - SYS_Temp_Dist, Y_Top + SYS_Para_Dist - SYS_Bar_Ao1, "LA.KHAC")
        If Has_K1 = True Then
            Call Add_Bar_Label(Left_Support_X - SYS_Break_At_Lenght - SYS_Temp_Dist, Y_Top - SYS_Para_Dist - 2 * SYS_Bar_Ao1, CInt(Mid(tBar_Mid1, 4)), CInt(Mid(tBar_Mid1, 2, 2)), CInt(Left(tBar_Mid1, 1)), True)
            Call Add_Line(Left_Support_X - SYS_Break_At_Lenght, Y_Top - 2 * SYS_Bar_Ao1, Left_Support_X - SYS_Break_At_Lenght - SYS_Temp_Dist, Y_Top - SYS_Para_Dist - 2 * SYS_Bar_Ao1, "LA.KHAC")
        End If
        '------------------------------------------------------------------------------------------------------------------------------------------------------------

        '-------------------------------------------------------------------------------------------------------------------------------------------------------------
        If Has_M2 = False Then
            Call Add_Bar_Label(Left_Support_X - SYS_Break_At_Lenght - SYS_Temp_Dist, Y_Bottom - SYS_Para_Dist + SYS_Bar_Ao1, CInt(Mid(tBar_Bot11, 4)), CInt(Mid(tBar_Bot11, 2, 2)), CInt(Left(tBar_Bot11, 1)), True)
        Else
            Call Add_Bar_Label_2(Left_Support_X - SYS_Break_At_Lenght - SYS_Temp_Dist, Y_Bottom - SYS_Para_Dist + SYS_Bar_Ao1, CInt(Mid(tBar_Bot11, 4)), CInt(Mid(tBar_Bot11, 2, 2)), CInt(Left(tBar_Bot11, 1)), CInt(Mid(tBar_Bot12, 4)), CInt(Mid(tBar_Bot12, 2, 2)), CInt(Left(tBar_Bot12, 1)), True)
        End If
        Call Add_Line(Left_Support_X - SYS_Break_At_Lenght, Y_Bottom + SYS_Bar_Ao1, Left_Support_X - SYS_Break_At_Lenght - SYS_Temp_Dist, Y_Bottom - SYS_Para_Dist + SYS_Bar_Ao1, "LA.KHAC")
        If Has_K2 = True Then
            ' The bottom layer's second label on the left side goes upward, as on the right.
            Call Add_Bar_Label(Left_Support_X - SYS_Break_At_Lenght - SYS_Temp_Dist, Y_Bottom + SYS_Para_Dist + 2 * SYS_Bar_Ao1, CInt(Mid(tBar_Bot1, 4)), CInt(Mid(tBar_Bot1, 2, 2)), CInt(Left(tBar_Bot1, 1)), True)
            Call Add_Line(Left_Support_X - SYS_Break_At_Lenght, Y_Bottom + 2 * SYS_Bar_Ao1, Left_Support_X - SYS_Break_At_Lenght - SYS_Temp_Dist, Y_Bottom + SYS_Para_Dist + 2 * SYS_Bar_Ao1, "LA.KHAC")
        End If
        '-------------------------------------------------------------------------------------------------------------------------------------------------------------
    End Sub

    ''' <summary>
    ''' Cuts at an arbitrary X between axes rather than at a support. Dimensions that straddle X are
    ''' clipped instead of erased, the border is found from the LA.BT lines crossing X, and a new
    ''' axis line and symbol are drawn at X.
    ''' </summary>
    Sub BB_BreakAt_Right_by_X(ByVal acSSet_DEST As ArrayList, ByVal X As Decimal)

        Dim Y_Bottom As Decimal
        Dim Y_Top As Decimal
        Dim SYS_Para_Dist As Decimal
        Dim SYS_Temp_Dist As Decimal

        ' This variant erases only dimensions lying wholly right of X; those that straddle X are
        ' left for BB_Trim_Dim_Right_by_X.
        BB_Delete_Dim_Right_by_X_2(acSSet_DEST, X)
        BB_Delete_Line_Right_by_X(acSSet_DEST, X)
        BB_Delete_SLine_Right_by_X(acSSet_DEST, X)
        BB_Delete_Polyline_Right_by_X(acSSet_DEST, X)
        BB_Delete_Text_Right_by_X(acSSet_DEST, X)
        BB_Delete_Circle_Right_by_X(acSSet_DEST, X)
        BB_Delete_Block_Right_by_X(acSSet_DEST, X)
        BB_Delete_Arc_Right_by_X(acSSet_DEST, X)
        ' Dimensions are clipped at X itself, while lines are moved to X + SYS_Break_At_Lenght
        ' just below.
        BB_Trim_Dim_Right_by_X(acSSet_DEST, X)
        BB_Trim_Line_Right_by_X(acSSet_DEST, X)

        ' At this point no support edge lies at X, so the height comes from every LA.BT line that
        ' spans X.
        Call BB_Get_Span_Border_Y_by_X(acSSet_DEST, X, Y_Bottom, Y_Top)
        Call Add_BreakLineY(X + SYS_Break_At_Lenght, Y_Bottom, Y_Top)

        Dim tBar_Top11 As String = ""
        Dim tBar_Top12 As String = ""
        Dim tBar_Mid1 As String = ""
        Dim tBar_Bot11 As String = ""
        Dim tBar_Bot12 As String = ""
        Dim tBar_Bot1 As String = ""

        Dim Has_K1 As Boolean
        Dim Has_M1 As Boolean
        Dim Has_K2 As Boolean
        Dim Has_M2 As Boolean

        ' The XData search uses the same X at which the break line was drawn and the trimmed lines
        ' end.
        Call BB_Get_XData_Right(acSSet_DEST, X + SYS_Break_At_Lenght, tBar_Top11, tBar_Top12, Has_M1, tBar_Mid1, Has_K1, tBar_Bot11, tBar_Bot12, Has_M2, tBar_Bot1, Has_K2)
        ' Assigned here rather than at declaration; the values match the other break routines.
        SYS_Para_Dist = 1.6 * SYS_D_TextH_SM
        SYS_Temp_Dist = 0.5 * SYS_Para_Dist
        '------------------------------------------------------------------------------------------------------------------------------------------------------------
        If Has_M1 = False Then
            Call Add_Bar_Label(X + SYS_Break_At_Lenght + SYS_Temp_Dist, Y_Top + SYS_Para_Dist - SYS_Bar_Ao1, CInt(Mid(tBar_Top11, 4)), CInt(Mid(tBar_Top11, 2, 2)), CInt(Left(tBar_Top11, 1)), False)
        Else
            Call Add_Bar_Label_2(X + SYS_Break_At_Lenght + SYS_Temp_Dist, Y_Top + SYS_Para_Dist - SYS_Bar_Ao1, CInt(Mid(tBar_Top11, 4)), CInt(Mid(tBar_Top11, 2, 2)), CInt(Left(tBar_Top11, 1)), CInt(Mid(tBar_Top12, 4)), CInt(Mid(tBar_Top12, 2, 2)), CInt(Left(tBar_Top12, 1)), False)
        End If
        Call Add_Line(X + SYS_Break_At_Lenght, Y_Top - SYS_Bar_Ao1, X + SYS_Break_At_Lenght + SYS_Temp_Dist, Y_Top + SYS_Para_Dist - SYS_Bar_Ao1, "LA.KHAC")
        If Has_K1 = True Then
            Call Add_Bar_Label(X + SYS_Break_At_Lenght + SYS_Temp_Dist, Y_Top - SYS_Para_Dist - 2 * SYS_Bar_Ao1, CInt(Mid(tBar_Mid1, 4)), CInt(Mid(tBar_Mid1, 2, 2)), CInt(Left(tBar_Mid1, 1)), False)
            Call Add_Line(X + SYS_Break_At_Lenght, Y_Top - 2 * SYS_Bar_Ao1, X + SYS_Break_At_Lenght + SYS_Temp_Dist, Y_Top - SYS_Para_Dist - 2 * SYS_Bar_Ao1, "LA.KHAC")
        End If
        '------------------------------------------------------------------------------------------------------------------------------------------------------------

        '------------------------------------------------------------------------------------------------------------------------------------------------------------
        If Has_M2 = False Then
            Call Add_Bar_Label(X + SYS_Break_At_Lenght + SYS_Temp_Dist, Y_Bottom - SYS_Para_Dist + SYS_Bar_Ao1, CInt(Mid(tBar_Bot11, 4)), CInt(Mid(tBar_Bot11, 2, 2)), CInt(Left(tBar_Bot11, 1)), False)
        Else
            Call Add_Bar_Label_2(X + SYS_Break_At_Lenght + SYS_Temp_Dist, Y_Bottom - SYS_Para_Dist + SYS_Bar_Ao1, CInt(Mid(tBar_Bot11, 4)), CInt(Mid(tBar_Bot11, 2, 2)), CInt(Left(tBar_Bot11, 1)), CInt(Mid(tBar_Bot12, 4)), CInt(Mid(tBar_Bot12, 2, 2)), CInt(Left(tBar_Bot12, 1)), False)
        End If
        Call Add_Line(X + SYS_Break_At_Lenght, Y_Bottom + SYS_Bar_Ao1, X + SYS_Break_At_Lenght + SYS_Temp_Dist, Y_Bottom - SYS_Para_Dist + SYS_Bar_Ao1, "LA.KHAC")
        If Has_K2 = True Then
            Call Add_Bar_Label(X + SYS_Break_At_Lenght + SYS_Temp_Dist, Y_Bottom + SYS_Para_Dist + 2 * SYS_Bar_Ao1, CInt(Mid(tBar_Bot1, 4)), CInt(Mid(tBar_Bot1, 2, 2)), CInt(Left(tBar_Bot1, 1)), False)
            Call Add_Line(X + SYS_Break_At_Lenght, Y_Bottom + 2 * SYS_Bar_Ao1, X + SYS_Break_At_Lenght + SYS_Temp_Dist, Y_Bottom + SYS_Para_Dist + 2 * SYS_Bar_Ao1, "LA.KHAC")
        End If
        '------------------------------------------------------------------------------------------------------------------------------------------------------------

        Dim ELL As Decimal
        ' Looks up the elevation on the top LA.BT line at X, because no left-support line exists
        ' for this cut.
        Call BB_Get_XData_Elevation_by_X(acSSet_DEST, X, ELL)
        ' Dimensions the full span height found at X, unlike BB_BreakAt_Right, which measures at
        ' the left support.
        Call Add_DimY(X + SYS_Break_At_Lenght + 6.4 * SYS_D_TextH_SM, Y_Bottom, Y_Top, SYS_D_DimFoot2)
        Call Add_CosCD(X + SYS_Break_At_Lenght + 6.4 * SYS_D_TextH_SM + 0.64 * SYS_D_TextH_SM + SYS_D_DimFoot2, Y_Top, ELL)
        '------------------------------------------------------------------------------
        Dim Axis_X As Decimal
        ' Takes the height of the new axis line from the leftmost axis (Sup_ID 1) in the copy.
        Axis_X = BB_Get_Axis_Line_X_by_SupID(acSSet_DEST, 1)
        Dim Axis_Y_B As Decimal
        Dim Axis_Y_T As Decimal
        BB_Get_Axis_Y_by_X(acSSet_DEST, Axis_X, Axis_Y_B, Axis_Y_T)

        ' The new LA.TRUC line is drawn but not added to acSSet_DEST.
        Add_Line(X, Axis_Y_B, X, Axis_Y_T, "LA.TRUC")
        Add_Mirror_Symbol(X, Axis_Y_T + SYS_D_DimFoot2)
    End Sub

    ''' <summary>
    ''' Clones every selected entity, moves it by the vector from tPoint1 to tPoint2, and adds it to
    ''' model space. It then lists the clones in acSSet_DEST, so all later edits touch only the copy
    ''' and never the originals.
    ''' </summary>
    Sub BB_Copy_Objects(ByVal acSSet_Source As SelectionSet, ByRef acSSet_DEST As ArrayList, ByVal tPoint1 As Point3d, ByVal tPoint2 As Point3d)
        Dim acDocMg As DocumentManager = Application.DocumentManager
        Dim acDoc As Document = acDocMg.MdiActiveDocument
        Dim acDb As Database = acDoc.Database

        ' Emptied first so the list holds only the entities from this copy.
        acSSet_DEST.Clear()

        Using acTrans As Transaction = acDb.TransactionManager.StartTransaction()
            Dim acBlkTbl As BlockTable
            Dim acBlkTblRec As BlockTableRecord

            acBlkTbl = acTrans.GetObject(acDb.BlockTableId, OpenMode.ForRead)
            ' Model space is opened for write, because each clone is appended to it.
            acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            For Each objID As SelectedObject In acSSet_Source
                Dim acEnt As Entity = acTrans.GetObject(objID.ObjectId, OpenMode.ForRead)
                ' The clone is not yet in the database; it becomes part of the drawing only after
                ' AppendEntity and AddNewlyCreatedDBObject.
                Dim acClone As Entity = acEnt.Clone
                Dim aVec As Vector3d = tPoint1.GetVectorTo(tPoint2)
                ' For example, tPoint1 = (0, 0) and tPoint2 = (0, −5000) shift every clone 5000
                ' units down.
                acClone.TransformBy(Matrix3d.Displacement(aVec))
                acBlkTblRec.AppendEntity(acClone)
                ' Registering the new entity with the transaction makes the commit keep it.
                acTrans.AddNewlyCreatedDBObject(acClone, True)
                ' The Entity object itself is stored, and its ObjectId is valid because it was
                ' appended above.
                acSSet_DEST.Add(acClone)
            Next
            acTrans.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Erases aligned and rotated dimensions that have any extension point beyond X +
    ''' SYS_Bar_Ao1/2, and removes them from the list. For example, with X = 1000 and SYS_Bar_Ao1 =
    ''' 25 the limit is 1012.5.
    ''' </summary>
    Sub BB_Delete_Dim_Right_by_X(ByRef acSSet As ArrayList, ByVal X As Decimal)
        Dim acDocMg As DocumentManager = Application.DocumentManager
        Dim acDoc As Document = acDocMg.MdiActiveDocument
        Dim acDb As Database = acDoc.Database
        Using acTrans As Transaction = acDb.TransactionManager.StartTransaction()
            Dim i As Integer = 0
            ' A While loop is used because the list shrinks during the scan.
            While i < acSSet.Count
                Dim SSObj As Object = acSSet(i)
                If Not IsDBNull(SSObj) Then
                    ' Every entity is opened for write, because a match is erased straight away.
                    Dim acEnt As Entity = acTrans.GetObject(SSObj.ObjectId, OpenMode.ForWrite)
                    If acEnt.GetType().Name = "AlignedDimension" Then
                        Dim acDim As AlignedDimension = acEnt
                        ' The Or means a dimension crossing the cut is erased whole, even if its
                        ' other point lies left of X.
                        If acDim.XLine1Point.X > X + SYS_Bar_Ao1 / 2 Or acDim.XLine2Point.X > X + SYS_Bar_Ao1 / 2 Then
                            acDim.Erase(True)
                            ' RemoveAt shifts the later items down. Restarting at 0 guarantees
                            ' none is skipped: for example, removing B from [A, B, C] gives [A,
                            ' C], and the scan starts again at A.
                            acSSet.RemoveAt(i)
                            i = 0
                            Continue While
                        End If
                    End If
                    If acEnt.GetType().Name = "RotatedDimension" Then
                        Dim acDim As RotatedDimension = acEnt
                        If acDim.XLine1Point.X > X + SYS_Bar_Ao1 / 2 Or acDim.XLine2Point.X > X + SYS_Bar_Ao1 / 2 Then
                            acDim.Erase(True)
                            acSSet.RemoveAt(i)
                            i = 0
                            Continue While
                        End If
                    End If
                End If
                i = i + 1
            End While
            acTrans.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Same as BB_Delete_Dim_Right_by_X, but both extension points must lie beyond X +
    ''' SYS_Bar_Ao1/2. A dimension crossing X survives so BB_Trim_Dim_Right_by_X can shorten it.
    ''' </summary>
    Sub BB_Delete_Dim_Right_by_X_2(ByRef acSSet As ArrayList, ByVal X As Decimal)
        Dim acDocMg As DocumentManager = Application.DocumentManager
        Dim acDoc As Document = acDocMg.MdiActiveDocument
        Dim acDb As Database = acDoc.Database
        Using acTrans As Transaction = acDb.TransactionManager.StartTransaction()
            Dim i As Integer = 0
            While i < acSSet.Count
                Dim SSObj As Object = acSSet(i)
                If Not IsDBNull(SSObj) Then
                    Dim acEnt As Entity = acTrans.GetObject(SSObj.ObjectId, OpenMode.ForWrite)
                    If acEnt.GetType().Name = "AlignedDimension" Then
                        Dim acDim As AlignedDimension = acEnt
                        If acDim.XLine1Point.X > X + SYS_Bar_Ao1 / 2 And acDim.XLine2Point.X > X + SYS_Bar_Ao1 / 2 Then
                            acDim.Erase(True)
                            acSSet.RemoveAt(i)
                            i = 0
                            Continue While
                        End If
                    End If
                    If acEnt.GetType().Name = "RotatedDimension" Then
                        Dim acDim As RotatedDimension = acEnt
                        If acDim.XLine1Point.X > X + SYS_Bar_Ao1 / 2 And acDim.XLine2Point.X > X + SYS_Bar_Ao1 / 2 Then
                            acDim.Erase(True)
                            acSSet.RemoveAt(i)
                            i = 0
                            Continue While
                        End If
                    End If
                End If
                i = i + 1
            End While
            acTrans.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' The left-hand mirror: any extension point left of X − SYS_Bar_Ao1/2 erases the dimension.
    ''' </summary>
    Sub BB_Delete_Dim_Left_by_X(ByRef acSSet As ArrayList, ByVal X As Decimal)
        Dim acDocMg As DocumentManager = Application.DocumentManager
        Dim acDoc As Document = acDocMg.MdiActiveDocument
        Dim acDb As Database = acDoc.Database
        Using acTrans As Transaction = acDb.TransactionManager.StartTransaction()
            Dim i As Integer = 0
            While i < acSSet.Count
                Dim SSObj As Object = acSSet(i)
                If Not IsDBNull(SSObj) Then
                    Dim acEnt As Entity = acTrans.GetObject(SSObj.ObjectId, OpenMode.ForWrite)
                    If acEnt.GetType().Name = "AlignedDimension" Then
                        Dim acDim As AlignedDimension = acEnt
                        If acDim.XLine1Point.X < X - SYS_Bar_Ao1 / 2 Or acDim.XLine2Point.X < X - SYS_Bar_Ao1 / 2 Then
                            acDim.Erase(True)
                            acSSet.RemoveAt(i)
                            i = 0
                            Continue While
                        End If
                    End If
                    If acEnt.GetType().Name = "RotatedDimension" Then
                        Dim acDim As RotatedDimension = acEnt
                        If acDim.XLine1Point.X < X - SYS_Bar_Ao1 / 2 Or acDim.XLine2Point.X < X - SYS_Bar_Ao1 / 2 Then
                            acDim.Erase(True)
                            acSSet.RemoveAt(i)
                            i = 0
                            Continue While
                        End If
                    End If
                End If
                i = i + 1
            End While
            acTrans.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Erases lines lying wholly beyond X + SYS_Bar_Ao1/2. Lines crossing the cut are left for
    ''' BB_Trim_Line_Right_by_X.
    ''' </summary>
    Sub BB_Delete_Line_Right_by_X(ByRef acSSet As ArrayList, ByVal X As Decimal)
        Dim acDocMg As DocumentManager = Application.DocumentManager
        Dim acDoc As Document = acDocMg.MdiActiveDocument
        Dim acDb As Database = acDoc.Database
        Using acTrans As Transaction = acDb.TransactionManager.StartTransaction()
            Dim i As Integer = 0
            While i < acSSet.Count
                Dim SSObj As Object = acSSet(i)
                If Not IsDBNull(SSObj) Then
                    Dim acEnt As Entity = acTrans.GetObject(SSObj.ObjectId, OpenMode.ForWrite)
                    If acEnt.GetType().Name = "Line" Then
                        Dim acLine As Line = acEnt
                        ' The SYS_Bar_Ao1/2 margin keeps lines that start within that half-width
                        ' of X. For example, with X = 1000 and SYS_Bar_Ao1 = 25, a line from 1010
                        ' to 1400 stays.
                        If acLine.StartPoint.X > X + SYS_Bar_Ao1 / 2 And acLine.EndPoint.X > X + SYS_Bar_Ao1 / 2 Then
                            acLine.Erase(True)
                            acSSet.RemoveAt(i)
                            i = 0
                            Continue While
                        End If
                    End If
                End If
                i = i + 1
            End While
            acTrans.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' The left-hand mirror: both ends must lie left of X − SYS_Bar_Ao1/2.
    ''' </summary>
    Sub BB_Delete_Line_Left_by_X(ByRef acSSet As ArrayList, ByVal X As Decimal)
        Dim acDocMg As DocumentManager = Application.DocumentManager
        Dim acDoc As Document = acDocMg.MdiActiveDocument
        Dim acDb As Database = acDoc.Database


        Using acTrans As Transaction = acDb.TransactionManager.StartTransaction()

            Dim i As Integer = 0
            While i < acSSet.Count
                Dim SSObj As Object = acSSet(i)
                If Not IsDBNull(SSObj) Then
                    Dim acEnt As Entity = acTrans.GetObject(SSObj.ObjectId, OpenMode.ForWrite)
                    If acEnt.GetType().Name = "Line" Then
                        Dim acLine As Line = acEnt
                        If acLine.StartPoint.X < X - SYS_Bar_Ao1 / 2 And acLine.EndPoint.X < X - SYS_Bar_Ao1 / 2 Then
                            acLine.Erase(True)
                            acSSet.RemoveAt(i)
                            i = 0
                            Continue While
                        End If
                    End If
                End If
                i = i + 1
            End While
            acTrans.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' On the LA.TC layer, any line starting right of X − SYS_Bar_Ao1/2 is erased, wherever it
    ''' ends. LA.TC lines that start left of that and cross the cut stay, so they are trimmed and
    ''' later read by BB_Get_XData_Right.
    ''' </summary>
    Sub BB_Delete_SLine_Right_by_X(ByRef acSSet As ArrayList, ByVal X As Decimal)
        Dim acDocMg As DocumentManager = Application.DocumentManager
        Dim acDoc As Document = acDocMg.MdiActiveDocument
        Dim acDb As Database = acDoc.Database
        Using acTrans As Transaction = acDb.TransactionManager.StartTransaction()
            Dim i As Integer = 0
            While i < acSSet.Count
                Dim SSObj As Object = acSSet(i)
                If Not IsDBNull(SSObj) Then
                    Dim acEnt As Entity = acTrans.GetObject(SSObj.ObjectId, OpenMode.ForWrite)
                    If acEnt.GetType().Name = "Line" Then
                        Dim acLine As Line = acEnt
                        ' The margin here lies left of X, whereas the plain line delete puts it
                        ' right of X.
                        If acLine.StartPoint.X > X - SYS_Bar_Ao1 / 2 And acLine.Layer = "LA.TC" Then
                            acLine.Erase(True)
                            acSSet.RemoveAt(i)
                            i = 0
                            Continue While
                        End If
                    End If
                End If
                i = i + 1
            End While
            acTrans.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' The left-hand mirror: LA.TC lines ending left of X + SYS_Bar_Ao1/2 are erased.
    ''' </summary>
    Sub BB_Delete_SLine_Left_by_X(ByRef acSSet As ArrayList, ByVal X As Decimal)
        Dim acDocMg As DocumentManager = Application.DocumentManager
        Dim acDoc As Document = acDocMg.MdiActiveDocument
        Dim acDb As Database = acDoc.Database
        Using acTrans As Transaction = acDb.TransactionManager.StartTransaction()
            Dim i As Integer = 0
            While i < acSSet.Count
                Dim SSObj As Object = acSSet(i)
                If Not IsDBNull(SSObj) Then
                    Dim acEnt As Entity = acTrans.GetObject(SSObj.ObjectId, OpenMode.ForWrite)
                    If acEnt.GetType().Name = "Line" Then
                        Dim acLine As Line = acEnt
                        If acLine.EndPoint.X < X + SYS_Bar_Ao1 / 2 And acLine.Layer = "LA.TC" Then
                            acLine.Erase(True)
                            acSSet.RemoveAt(i)
                            i = 0
                            Continue While
                        End If
                    End If
                End If
                i = i + 1
            End While
            acTrans.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Polylines are judged by their start point alone, with a fixed margin of 150 drawing units
    ''' that does not depend on SYS_Bar_Ao1.
    ''' </summary>
    Sub BB_Delete_Polyline_Right_by_X(ByRef acSSet As ArrayList, ByVal X As Decimal)
        Dim acDocMg As DocumentManager = Application.DocumentManager
        Dim acDoc As Document = acDocMg.MdiActiveDocument
        Dim acDb As Database = acDoc.Database
        Using acTrans As Transaction = acDb.TransactionManager.StartTransaction()
            Dim i As Integer = 0
            While i < acSSet.Count
                Dim SSObj As Object = acSSet(i)
                If Not IsDBNull(SSObj) Then
                    Dim acEnt As Entity = acTrans.GetObject(SSObj.ObjectId, OpenMode.ForWrite)
                    If acEnt.GetType().Name = "Polyline" Then
                        Dim acPline As Polyline = acEnt
                        If acPline.StartPoint.X > X + 150 Then
                            acPline.Erase(True)
                            acSSet.RemoveAt(i)
                            i = 0
                            Continue While
                        End If
                    End If
                End If
                i = i + 1
            End While
            acTrans.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' The left-hand mirror, using the same fixed margin of 150.
    ''' </summary>
    Sub BB_Delete_Polyline_Left_by_X(ByRef acSSet As ArrayList, ByVal X As Decimal)
        Dim acDocMg As DocumentManager = Application.DocumentManager
        Dim acDoc As Document = acDocMg.MdiActiveDocument
        Dim acDb As Database = acDoc.Database
        Using acTrans As Transaction = acDb.TransactionManager.StartTransaction()
            Dim i As Integer = 0
            While i < acSSet.Count
                Dim SSObj As Object = acSSet(i)
                If Not IsDBNull(SSObj) Then
                    Dim acEnt As Entity = acTrans.GetObject(SSObj.ObjectId, OpenMode.ForWrite)
                    If acEnt.GetType().Name = "Polyline" Then
                        Dim acPline As Polyline = acEnt
                        If acPline.StartPoint.X < X - 150 Then
                            acPline.Erase(True)
                            acSSet.RemoveAt(i)
                            i = 0
                            Continue While
                        End If
                    End If
                End If
                i = i + 1
            End While
            acTrans.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Texts are judged by their insertion position, with no tolerance, so a text exactly at X is
    ''' kept.
    ''' </summary>
    Sub BB_Delete_Text_Right_by_X(ByRef acSSet As ArrayList, ByVal X As Decimal)
        Dim acDocMg As DocumentManager = Application.DocumentManager
        Dim acDoc As Document = acDocMg.MdiActiveDocument
        Dim acDb As Database = acDoc.Database
        Using acTrans As Transaction = acDb.TransactionManager.StartTransaction()
            Dim i As Integer = 0
            While i < acSSet.Count
                Dim SSObj As Object = acSSet(i)
                If Not IsDBNull(SSObj) Then
                    Dim acEnt As Entity = acTrans.GetObject(SSObj.ObjectId, OpenMode.ForWrite)
                    If acEnt.GetType().Name = "DBText" Then
                        Dim acText As DBText = acEnt
                        If acText.Position.X > X Then
                            acText.Erase(True)
                            acSSet.RemoveAt(i)
                            i = 0
                            Continue While
                        End If
                    End If
                End If
                i = i + 1
            End While
            acTrans.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' The left-hand mirror: texts positioned left of X are erased.
    ''' </summary>
    Sub BB_Delete_Text_Left_by_X(ByRef acSSet As ArrayList, ByVal X As Decimal)
        Dim acDocMg As DocumentManager = Application.DocumentManager
        Dim acDoc As Document = acDocMg.MdiActiveDocument
        Dim acDb As Database = acDoc.Database
        Using acTrans As Transaction = acDb.TransactionManager.StartTransaction()
            Dim i As Integer = 0
            While i < acSSet.Count
                Dim SSObj As Object = acSSet(i)
                If Not IsDBNull(SSObj) Then
                    Dim acEnt As Entity = acTrans.GetObject(SSObj.ObjectId, OpenMode.ForWrite)
                    If acEnt.GetType().Name = "DBText" Then
                        Dim acText As DBText = acEnt
                        If acText.Position.X < X Then
                            acText.Erase(True)
                            acSSet.RemoveAt(i)
                            i = 0
                            Continue While
                        End If
                    End If
                End If
                i = i + 1
            End While
            acTrans.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Circles are judged by their StartPoint as a curve rather than by their centre.
    ''' </summary>
    Sub BB_Delete_Circle_Right_by_X(ByRef acSSet As ArrayList, ByVal X As Decimal)
        Dim acDocMg As DocumentManager = Application.DocumentManager
        Dim acDoc As Document = acDocMg.MdiActiveDocument
        Dim acDb As Database = acDoc.Database
        Using acTrans As Transaction = acDb.TransactionManager.StartTransaction()
            Dim i As Integer = 0
            While i < acSSet.Count
                Dim SSObj As Object = acSSet(i)
                If Not IsDBNull(SSObj) Then
                    Dim acEnt As Entity = acTrans.GetObject(SSObj.ObjectId, OpenMode.ForWrite)
                    If acEnt.GetType().Name = "Circle" Then
                        Dim acCircle As Circle = acEnt
                        If acCircle.StartPoint.X > X Then
                            acCircle.Erase(True)
                            acSSet.RemoveAt(i)
                            i = 0
                            Continue While
                        End If
                    End If
                End If
                i = i + 1
            End While
            acTrans.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' The left-hand mirror of the circle delete.
    ''' </summary>
    Sub BB_Delete_Circle_Left_by_X(ByRef acSSet As ArrayList, ByVal X As Decimal)
        Dim acDocMg As DocumentManager = Application.DocumentManager
        Dim acDoc As Document = acDocMg.MdiActiveDocument
        Dim acDb As Database = acDoc.Database
        Using acTrans As Transaction = acDb.TransactionManager.StartTransaction()
            Dim i As Integer = 0
            While i < acSSet.Count
                Dim SSObj As Object = acSSet(i)
                If Not IsDBNull(SSObj) Then
                    Dim acEnt As Entity = acTrans.GetObject(SSObj.ObjectId, OpenMode.ForWrite)
                    If acEnt.GetType().Name = "Circle" Then
                        Dim acCircle As Circle = acEnt
                        If acCircle.StartPoint.X < X Then
                            acCircle.Erase(True)
                            acSSet.RemoveAt(i)
                            i = 0
                            Continue While
                        End If
                    End If
                End If
                i = i + 1
            End While
            acTrans.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Block references are judged by their insertion point, so a block inserted left of X survives
    ''' even if its graphics reach past the cut.
    ''' </summary>
    Sub BB_Delete_Block_Right_by_X(ByRef acSSet As ArrayList, ByVal X As Decimal)
        Dim acDocMg As DocumentManager = Application.DocumentManager
        Dim acDoc As Document = acDocMg.MdiActiveDocument
        Dim acDb As Database = acDoc.Database
        Using acTrans As Transaction = acDb.TransactionManager.StartTransaction()
            Dim i As Integer = 0
            While i < acSSet.Count
                Dim SSObj As Object = acSSet(i)
                If Not IsDBNull(SSObj) Then
                    Dim acEnt As Entity = acTrans.GetObject(SSObj.ObjectId, OpenMode.ForWrite)
                    If acEnt.GetType().Name = "BlockReference" Then
                        Dim acBlock As BlockReference = acEnt
                        If acBlock.Position.X > X Then
                            acBlock.Erase(True)
                            acSSet.RemoveAt(i)
                            i = 0
                            Continue While
                        End If
                    End If
                End If
                i = i + 1
            End While
            acTrans.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' The left-hand mirror of the block delete.
    ''' </summary>
    Sub BB_Delete_Block_Left_by_X(ByRef acSSet As ArrayList, ByVal X As Decimal)
        Dim acDocMg As DocumentManager = Application.DocumentManager
        Dim acDoc As Document = acDocMg.MdiActiveDocument
        Dim acDb As Database = acDoc.Database
        Using acTrans As Transaction = acDb.TransactionManager.StartTransaction()
            Dim i As Integer = 0
            While i < acSSet.Count
                Dim SSObj As Object = acSSet(i)
                If Not IsDBNull(SSObj) Then
                    Dim acEnt As Entity = acTrans.GetObject(SSObj.ObjectId, OpenMode.ForWrite)
                    If acEnt.GetType().Name = "BlockReference" Then
                        Dim acBlock As BlockReference = acEnt
                        If acBlock.Position.X < X Then
                            acBlock.Erase(True)
                            acSSet.RemoveAt(i)
                            i = 0
                            Continue While
                        End If
                    End If
                End If
                i = i + 1
            End While
            acTrans.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Arcs are judged by their start point only.
    ''' </summary>
    Sub BB_Delete_Arc_Right_by_X(ByRef acSSet As ArrayList, ByVal X As Decimal)
        Dim acDocMg As DocumentManager = Application.DocumentManager
        Dim acDoc As Document = acDocMg.MdiActiveDocument
        Dim acDb As Database = acDoc.Database
        Using acTrans As Transaction = acDb.TransactionManager.StartTransaction()
            Dim i As Integer = 0
            While i < acSSet.Count
                Dim SSObj As Object = acSSet(i)
                If Not IsDBNull(SSObj) Then
                    Dim acEnt As Entity = acTrans.GetObject(SSObj.ObjectId, OpenMode.ForWrite)
                    If acEnt.GetType().Name = "Arc" Then
                        Dim acArc As Arc = acEnt
                        If acArc.StartPoint.X > X Then
                            acArc.Erase(True)
                            acSSet.RemoveAt(i)
                            i = 0
                            Continue While
                        End If
                    End If
                End If
                i = i + 1
            End While
            acTrans.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' The left-hand mirror of the arc delete.
    ''' </summary>
    Sub BB_Delete_Arc_Left_by_X(ByRef acSSet As ArrayList, ByVal X As Decimal)
        Dim acDocMg As DocumentManager = Application.DocumentManager
        Dim acDoc As Document = acDocMg.MdiActiveDocument
        Dim acDb As Database = acDoc.Database
        Using acTrans As Transaction = acDb.TransactionManager.StartTransaction()
            Dim i As Integer = 0
            While i < acSSet.Count
                Dim SSObj As Object = acSSet(i)
                If Not IsDBNull(SSObj) Then
                    Dim acEnt As Entity = acTrans.GetObject(SSObj.ObjectId, OpenMode.ForWrite)
                    If acEnt.GetType().Name = "Arc" Then
                        Dim acArc As Arc = acEnt
                        If acArc.StartPoint.X < X Then
                            acArc.Erase(True)
                            acSSet.RemoveAt(i)
                            i = 0
                            Continue While
                        End If
                    End If
                End If
                i = i + 1
            End While
            acTrans.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Clips rotated dimensions that cross X by moving the second extension point to X. Only
    ''' dimensions whose first point is left of X and second point right of X qualify. For example,
    ''' 800 to 1300 becomes 800 to 1000 when X = 1000.
    ''' </summary>
    Sub BB_Trim_Dim_Right_by_X(ByRef acSSet As ArrayList, ByVal X As Decimal)
        Dim acDocMg As DocumentManager = Application.DocumentManager
        Dim acDoc As Document = acDocMg.MdiActiveDocument
        Dim acDb As Database = acDoc.Database
        Using acTrans As Transaction = acDb.TransactionManager.StartTransaction()
            ' Nothing is removed, so a plain For loop over the fixed count is enough.
            For i As Integer = 0 To acSSet.Count - 1
                Dim SSObj As Object = acSSet(i)
                If Not IsDBNull(SSObj) Then
                    Dim acEnt As Entity = acTrans.GetObject(SSObj.ObjectId, OpenMode.ForWrite)
                    If acEnt.GetType().Name = "RotatedDimension" Then
                        Dim acDim As RotatedDimension = acEnt
                        If acDim.XLine1Point.X < X And acDim.XLine2Point.X > X Then
                            acDim.XLine2Point = New Point3d(X, acDim.XLine2Point.Y, acDim.XLine2Point.Z)
                        End If
                    End If
                End If
            Next
            acTrans.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Moves the right end of each horizontal line crossing the cut to X + SYS_Break_At_Lenght. For
    ''' example, with X = 1000 and SYS_Break_At_Lenght = 50, a line from 600 to 1800 becomes 600 to
    ''' 1050. A line ending between 1000 and 1050 is lengthened to 1050. Vertical and sloped lines
    ''' are not touched.
    ''' </summary>
    Sub BB_Trim_Line_Right_by_X(ByRef acSSet As ArrayList, ByVal X As Decimal)
        Dim acDocMg As DocumentManager = Application.DocumentManager
        Dim acDoc As Document = acDocMg.MdiActiveDocument
        Dim acDb As Database = acDoc.Database
        Using acTrans As Transaction = acDb.TransactionManager.StartTransaction()
            For i As Integer = 0 To acSSet.Count - 1
                Dim SSObj As Object = acSSet(i)
                If Not IsDBNull(SSObj) Then
                    Dim acEnt As Entity = acTrans.GetObject(SSObj.ObjectId, OpenMode.ForWrite)
                    If acEnt.GetType().Name = "Line" Then
                        Dim acLine As Line = acEnt
                        If acLine.StartPoint.X < X + SYS_Bar_Ao1 / 2 And acLine.EndPoint.X > X And acLine.StartPoint.Y = acLine.EndPoint.Y Then
                            acLine.EndPoint = New Point3d(X + SYS_Break_At_Lenght, acLine.EndPoint.Y, acLine.EndPoint.Z)
                        End If
                    End If
                End If
            Next
            acTrans.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Finds horizontal LA.KHAC lines whose start lies within SYS_Bar_Ao1 of X −
    ''' SYS_Break_At_Lenght, and moves that start to X − 925.
    ''' </summary>
    Sub BB_Extent_Frame_Line_Left_by_X(ByRef acSSet As ArrayList, ByVal X As Decimal)
        Dim acDocMg As DocumentManager = Application.DocumentManager
        Dim acDoc As Document = acDocMg.MdiActiveDocument
        Dim acDb As Database = acDoc.Database
        Using acTrans As Transaction = acDb.TransactionManager.StartTransaction()
            For i As Integer = 0 To acSSet.Count - 1
                Dim SSObj As Object = acSSet(i)
                If Not IsDBNull(SSObj) Then
                    Dim acEnt As Entity = acTrans.GetObject(SSObj.ObjectId, OpenMode.ForWrite)
                    If acEnt.GetType().Name = "Line" Then
                        Dim acLine As Line = acEnt
                        ' StartX − X + L equals StartX − (X − L). For example, with X = 1000,
                        ' SYS_Break_At_Lenght = 50 and SYS_Bar_Ao1 = 25, a start at 960 is 10 away
                        ' from 950 and qualifies.
                        If Math.Abs(acLine.StartPoint.X - X + SYS_Break_At_Lenght) < SYS_Bar_Ao1 And acLine.StartPoint.Y = acLine.EndPoint.Y And acLine.Layer = "LA.KHAC" Then
                            ' With X = 1000, the start moves to 75; the offset of 925 does not
                            ' scale with any SYS_ value.
                            acLine.StartPoint = New Point3d(X - 925, acLine.StartPoint.Y, acLine.StartPoint.Z)
                        End If
                    End If
                End If
            Next
            acTrans.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' The left-hand mirror of BB_Trim_Line_Right_by_X. Horizontal lines starting left of X and
    ''' ending beyond X − SYS_Bar_Ao1/2 get their start moved to X − SYS_Break_At_Lenght.
    ''' </summary>
    Sub BB_Trim_Line_Left_by_X(ByRef acSSet As ArrayList, ByVal X As Decimal)
        Dim acDocMg As DocumentManager = Application.DocumentManager
        Dim acDoc As Document = acDocMg.MdiActiveDocument
        Dim acDb As Database = acDoc.Database

        Using acTrans As Transaction = acDb.TransactionManager.StartTransaction()
            For i As Integer = 0 To acSSet.Count - 1
                Dim SSObj As Object = acSSet(i)
                If Not IsDBNull(SSObj) Then
                    Dim acEnt As Entity = acTrans.GetObject(SSObj.ObjectId, OpenMode.ForWrite)
                    If acEnt.GetType().Name = "Line" Then
                        Dim acLine As Line = acEnt
                        If acLine.StartPoint.X < X And acLine.EndPoint.X > X - SYS_Bar_Ao1 / 2 And acLine.StartPoint.Y = acLine.EndPoint.Y Then
                            acLine.StartPoint = New Point3d(X - SYS_Break_At_Lenght, acLine.StartPoint.Y, acLine.StartPoint.Z)
                        End If
                    End If
                End If
            Next
            acTrans.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Renumbers section marks in two passes. The first finds the smallest number among LA.TEXT.MC
    ''' texts. The second shifts every LA.TEXT.MC number so that smallest becomes No, and rewrites
    ''' each LA.TEXT text containing "-" to show the shifted number twice.
    ''' </summary>
    Sub BB_Change_Section_Name(ByVal acSSet As SelectionSet, ByVal No As Integer)
        Dim acDocMg As DocumentManager = Application.DocumentManager
        Dim acDoc As Document = acDocMg.MdiActiveDocument
        Dim acDb As Database = acDoc.Database

        Using acTrans As Transaction = acDb.TransactionManager.StartTransaction()
            ' The start value caps the search: numbers of 10000 or more never lower BB. If no
            ' LA.TEXT.MC text exists, the offset becomes No − 10000.
            Dim BB As Integer = 10000
            For Each SSObj As SelectedObject In acSSet
                If Not IsDBNull(SSObj) Then
                    Dim acEnt As Entity = acTrans.GetObject(SSObj.ObjectId, OpenMode.ForRead)
                    If acEnt.GetType().Name = "DBText" And acEnt.Layer = "LA.TEXT.MC" Then
                        Dim acText As DBText = acEnt
                        ' Val reads the leading numeric part, so "12A" gives 12 and text with no
                        ' leading digits gives 0. Storing the result in an Integer rounds it.
                        Dim TT As Integer = Val(acText.TextString)
                        If TT < BB Then BB = TT
                    End If
                End If
            Next
            ' For example, texts 3, 4 and 5 with No = 7 give Temp = 4, so the texts become 7, 8
            ' and 9.
            Dim Temp As Integer = No - BB
            ' --------------------------------------------------------------------------------------------------------
            For Each SSObj As SelectedObject In acSSet
                If Not IsDBNull(SSObj) Then
                    ' The second pass reopens each entity for write, because both kinds of text
                    ' are changed.
                    Dim acEnt As Entity = acTrans.GetObject(SSObj.ObjectId, OpenMode.ForWrite)
                    If acEnt.GetType().Name = "DBText" And acEnt.Layer = "LA.TEXT.MC" Then
                        Dim acText As DBText = acEnt
                        Dim TT1 As Integer = Val(acText.TextString)
                        ' The Integer sum is converted to a String when it is assigned.
                        acText.TextString = TT1 + Temp
                    End If
                    If acEnt.GetType().Name = "DBText" And acEnt.Layer = "LA.TEXT" Then
                        Dim acText As DBText = acEnt
                        Dim ST As String = acText.TextString
                        Dim TTT As Boolean = False
                        Dim Vi_Tri As Integer
                        Dim SSS As Integer = Len(ST)
                        ' Finds the 1-based position of the first "-" in the text.
                        For i As Integer = 1 To SSS
                            If Mid(ST, i, 1) = "-" Then
                                Vi_Tri = i
                                TTT = True
                                Exit For
                            End If
                        Next
                        ' A LA.TEXT text without a "-" is left unchanged.
                        If TTT = False Then Continue For
                        ' Drops the first three characters before the dash and reads the number
                        ' that follows. For example, "%%u5-5" has its dash at position 5, Left
                        ' gives "%%u5", and Mid from 4 gives "5".
                        Dim TT2 As Integer = Val(Mid(Left(ST, Vi_Tri - 1), 4))
                        Dim TMP As Integer = TT2 + Temp
                        ' "%%u" is the AutoCAD underline control code. Both sides receive the same
                        ' shifted number whatever followed the dash; with Temp = 4, "%%u5-5"
                        ' becomes "%%u9-9".
                        acText.TextString = "%%u" & TMP & "-" & TMP
                    End If
                End If
            Next
            acTrans.Commit()
        End Using
    End Sub

End Module
