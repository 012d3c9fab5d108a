' Cuts a copied beam drawing in AutoCAD at chosen supports. Geometry beyond the cut is erased and
' bars crossing it are shortened. A break line, bar labels and a level dimension are then drawn,
' plus a mirror axis when the beam is halved. BB_Copy_Objects, or its exploding variant, clones
' the selected source into model space and returns the clones in an ArrayList; the break routines
' pass that list to every helper, and the delete helpers remove erased items from it in place so
' that later scans no longer see them. Support positions come from X values: axis lines on LA_TRUC
' ordered left to right, and LA_BT lines whose SYS_XData_App xdata holds code 32 and a span
' number. A cut runs delete, trim, read and draw in that order, because borders and bar xdata are
' found at the positions trimming produces; each helper opens and commits its own transaction on
' the active document, and BB_Break_Mirror needs BB_Axis_Line_Num filled beforehand by
' BB_Get_Axis_Line_List.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports vallavan.Mat_Bang_Dam
Imports Application = Autodesk.AutoCAD.ApplicationServices.Core.Application

Module molBreakBeam
    ''' <summary>
    ''' Per-axis record filled by BB_Get_Axis_Line_List: the axis X taken from the line's start
    ''' point, its lower and upper Y whatever the drawing direction, and the label text found
    ''' beneath it, which stays empty when no text matches.
    ''' </summary>
    Structure BB_Axis_Line_Info
        Dim A_X As Decimal
        Dim B_Ymin As Decimal
        Dim C_Ymax As Decimal
        Dim D_Label As String
    End Structure

    ''' <summary>
    ''' Count of valid entries in BB_Axis_Line_List; slots 1 to this count are meaningful after
    ''' BB_Get_Axis_Line_List runs. BB_Break_Mirror reads it to choose the middle support, so the
    ''' list sub has to run before a mirror break.
    ''' </summary>
    Public BB_Axis_Line_Num As Integer
    ''' <summary>
    ''' Fixed array with indices 0 to 50. Filling starts at index 1, so slot 0 is never written and
    ''' at most 50 axes fit; a 51st axis raises an index error.
    ''' </summary>
    Public BB_Axis_Line_List(50) As BB_Axis_Line_Info
    Public BB_acSSet As SelectionSet
    Public BB_BasePoint As Point3d
    ''' <summary>
    ''' Rebuilds the axis table from a selection in three passes: gather lines on LA_TRUC, order
    ''' them by X, then attach to each the text label placed below its lower end. The count is reset
    ''' first, so old records past the new count stay in the array but fall outside the valid range.
    ''' </summary>
    Public Sub BB_Get_Axis_Line_List(ByVal acSSet As SelectionSet)
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        BB_Axis_Line_Num = 0
        ' Start a transaction
        Using acTrans As Transaction = db.TransactionManager.StartTransaction()

            ' Every entity on LA_TRUC is treated as a Line. TryCast gives Nothing for any other
            ' type on that layer, and reading StartPoint then throws, so the layer is expected to
            ' hold only lines.
            For Each acSSObj As SelectedObject In acSSet

                If IsDBNull(acSSObj) = False Then
                    ' Open the selected object for read
                    Dim acEnt = TryCast(acTrans.GetObject(acSSObj.ObjectId, OpenMode.ForRead), Entity)
                    If acEnt.Layer = LA_TRUC Then
                        Dim LBT = TryCast(acEnt, Line)

                        'Get line size
                        BB_Axis_Line_Num = BB_Axis_Line_Num + 1
                        ' X comes from the start point alone, which fits vertical axes; Min and
                        ' Max make the Y range independent of drawing direction. The Double
                        ' coordinates are narrowed to Decimal implicitly.
                        BB_Axis_Line_List(BB_Axis_Line_Num).A_X = LBT.StartPoint.X
                        BB_Axis_Line_List(BB_Axis_Line_Num).B_Ymin = Math.Min(LBT.StartPoint.Y, LBT.EndPoint.Y)
                        BB_Axis_Line_List(BB_Axis_Line_Num).C_Ymax = Math.Max(LBT.StartPoint.Y, LBT.EndPoint.Y)
                        BB_Axis_Line_List(BB_Axis_Line_Num).D_Label = ""
                    End If
                End If


            Next
            ' Sort the lines list
            For i = 1 To BB_Axis_Line_Num - 1
                For j = i + 1 To BB_Axis_Line_Num
                    ' Each pair i < j is compared, and Trao_Doi_Gia_Tri receives the pair when the
                    ' lower index holds the larger X. This leaves index 1 as the leftmost axis;
                    ' axes at X 6000, 0 and 3000 end up ordered 0, 3000, 6000.
                    If BB_Axis_Line_List(i).A_X > BB_Axis_Line_List(j).A_X Then
                        Trao_Doi_Gia_Tri(BB_Axis_Line_List(i), BB_Axis_Line_List(j))
                    End If
                Next
            Next

            'Get level label from text
            For sID = 1 To BB_Axis_Line_Num

                ' For each axis the whole selection is scanned again, so the work grows with axes
                ' times selected objects. When several texts fall inside the window, the last one
                ' scanned wins.
                For Each acSSObj As SelectedObject In acSSet
                    If IsDBNull(acSSObj) = False Then
                        Dim acEnt = TryCast(acTrans.GetObject(acSSObj.ObjectId, OpenMode.ForRead), Entity)


                        ' Only single-line text with color index 4 is a candidate. And evaluates
                        ' both sides, which does no harm here because neither side casts.
                        If acEnt.GetType().Name = "DBText" And acEnt.ColorIndex = 4 Then
                            Dim txt = TryCast(acEnt, DBText)
                            ' Ypos is the height expected for the label below the axis foot. With
                            ' B_Ymin 1000, SYS_D_DimFoot1 100, SYS_D_TextH_MID 250 and
                            ' SYS_D_TextH_SM 250, it is 1000 - 200 - 250 - 160 = 390.
                            Dim Ypos As Decimal = BB_Axis_Line_List(sID).B_Ymin - 2 * SYS_D_DimFoot1 - SYS_D_TextH_MID - 0.64 * SYS_D_TextH_SM
                            ' The alignment point must fall inside an open square of side
                            ' SYS_D_TextH_SM centred on (axis X, Ypos). In the example above, X
                            ' must be within 125 of the axis and Y strictly between 265 and 515.
                            If (txt.AlignmentPoint.X < BB_Axis_Line_List(sID).A_X + 0.5 * SYS_D_TextH_SM _
                            And txt.AlignmentPoint.X > BB_Axis_Line_List(sID).A_X - 0.5 * SYS_D_TextH_SM _
                            And txt.AlignmentPoint.Y > Ypos - 0.5 * SYS_D_TextH_SM _
                            And txt.AlignmentPoint.Y < Ypos + 0.5 * SYS_D_TextH_SM) Then
                                BB_Axis_Line_List(sID).D_Label = txt.TextString
                            End If
                        End If
                    End If
                Next
            Next
            ' Save the new object to the database
            acTrans.Commit()
        End Using


    End Sub

    ''' <summary>
    ''' Returns the X of the Sup_ID-th axis, counting from 1 at the left, among LA_TRUC lines in a
    ''' SelectionSet. It works independently of BB_Axis_Line_List and gives the same result as the
    ''' ArrayList variant below.
    ''' </summary>
    Public Function BB_Get_Axis_Line_X_by_SupID_2(ByVal acSSet As SelectionSet, ByVal Sup_ID As Integer) As Decimal

        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database

        'Get All Left Support Position
        Dim Left_Support_X(0) As Decimal
        ' k is a Decimal that serves as array bound and index through implicit conversion. Slot 0
        ' of Left_Support_X stays 0, so Sup_ID 0 returns 0, and a Sup_ID above the number of axes
        ' raises an index error.
        Dim k As Decimal = 0D
        ' Start a transaction
        Using acTrans As Transaction = db.TransactionManager.StartTransaction()

            For Each acSSObj As SelectedObject In acSSet

                If IsDBNull(acSSObj) = False Then
                    ' Open the selected object for read
                    Dim acEnt = TryCast(acTrans.GetObject(acSSObj.ObjectId, OpenMode.ForRead), Entity)

                    If acEnt.Layer = LA_TRUC Then
                        Dim LBT = TryCast(acEnt, Line)
                        k = k + 1D
                        ' The array grows by one slot per axis found; ReDim Preserve keeps the
                        ' values already stored.
                        ReDim Preserve Left_Support_X(k)
                        Left_Support_X(k) = LBT.StartPoint.X

                    End If
                End If

            Next

            ' Save the new object to the database
            acTrans.Commit()
        End Using

        'Sort Left_Support_X
        For i = 1 To k - 1
            For j = i + 1 To k
                ' Same pairwise ordering as the axis table, ascending by X. For example, X values
                ' 6000, 0 and 3000 with Sup_ID 2 return 3000.
                If Left_Support_X(i) > Left_Support_X(j) Then
                    Trao_Doi_Gia_Tri(Left_Support_X(i), Left_Support_X(j))
                End If
            Next
        Next
        'Get Left_Support_X(Sup_ID)
        Dim Support_X = Left_Support_X(Sup_ID)

        Return Support_X
    End Function

    ''' <summary>
    ''' ArrayList variant used by the break routines. Its items are the Entity objects put in the
    ''' list by BB_Copy_Objects, and acSSObj.ObjectId is resolved late-bound at run time, so an item
    ''' without an ObjectId member raises an error.
    ''' </summary>
    Public Function BB_Get_Axis_Line_X_by_SupID(ByVal acSSet As ArrayList, ByVal Sup_ID As Integer) As Decimal

        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database

        'Get All Left Support Position
        Dim Left_Support_X(0) As Decimal
        Dim k As Decimal = 0D
        ' Start a transaction
        Using acTrans As Transaction = db.TransactionManager.StartTransaction()

            For Each acSSObj As Object In acSSet

                If IsDBNull(acSSObj) = False Then
                    ' Open the selected object for read
                    Dim oId As ObjectId = acSSObj.ObjectId
                    Dim acEnt = TryCast(acTrans.GetObject(oId, OpenMode.ForRead), Entity)

                    ' As in BB_Get_Axis_Line_List, each LA_TRUC entity is taken to be a Line.
                    ' After a cut, only axes still in the list are counted, so Sup_ID indexes the
                    ' surviving axes.
                    If acEnt.Layer = LA_TRUC Then
                        Dim LBT = TryCast(acEnt, Line)
                        k = k + 1D
                        ReDim Preserve Left_Support_X(k)
                        Left_Support_X(k) = LBT.StartPoint.X

                    End If
                End If

            Next

            ' Save the new object to the database
            acTrans.Commit()
        End Using

        'Sort Left_Support_X
        For i = 1 To k - 1
            For j = i + 1 To k
                If Left_Support_X(i) > Left_Support_X(j) Then
                    Trao_Doi_Gia_Tri(Left_Support_X(i), Left_Support_X(j))
                End If
            Next
        Next
        'Get Left_Support_X(Sup_ID)
        Dim Support_X = Left_Support_X(Sup_ID)

        Return Support_X
    End Function

    ''' <summary>
    ''' Finds where a tagged beam line of span SUP_ID - 1 ends. Among LA_BT lines whose xdata has
    ''' integer code 32 and text equal to SUP_ID - 1, it returns the largest EndPoint X, or 0 when
    ''' nothing matches. For example, SUP_ID 3 looks at lines tagged "2".
    ''' </summary>
    Public Function BB_Get_Left_Support_X_by_SUP_ID(ByVal acSSet As ArrayList, ByVal SUP_ID As Decimal) As Decimal

        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database

        'Get All Left Support Position
        Dim Right_Support_X(0) As Decimal
        Dim k As Decimal = 0D
        ' Start a transaction
        Using acTrans As Transaction = db.TransactionManager.StartTransaction()

            For Each acSSObj As Object In acSSet

                If IsDBNull(acSSObj) = False Then
                    ' Open the selected object for read
                    Dim oId As ObjectId = acSSObj.ObjectId
                    Dim acEnt = TryCast(acTrans.GetObject(oId, OpenMode.ForRead), Entity)

                    ' Matches exact Line entities on LA_BT only, because the test is on the
                    ' runtime type name.
                    If acEnt.GetType.Name = "Line" And acEnt.Layer = LA_BT Then
                        Dim LBT = TryCast(acEnt, Line)
                        Dim dbObj As DBObject = acTrans.GetObject(LBT.ObjectId, OpenMode.ForRead)
                        'B2------------------------------
                        Dim resBuf As ResultBuffer = dbObj.GetXDataForApplication(SYS_XData_App)
                        ' The text defaults to "-1", so a line with no text xdata still converts
                        ' to a number in the comparison below.
                        Dim str As String = CStr(-1)
                        Dim code As Integer
                        If (Not (resBuf) Is Nothing) Then
                            ' When several items share a type code, the last one read wins. code
                            ' stays 0 when no Int16 item exists, which fails the test for 32.
                            For Each rb As TypedValue In resBuf
                                If (rb.TypeCode = CInt(DxfCode.ExtendedDataAsciiString)) Then str = CStr(rb.Value)
                                If (rb.TypeCode = CInt(DxfCode.ExtendedDataInteger16)) Then code = CInt(rb.Value)
                            Next
                        End If

                        ' And does not short-circuit, so the conversion of str to Double runs for
                        ' each LA_BT line, including those whose code is not 32. The text must
                        ' therefore be numeric on all of them.
                        If (code = 32 And CType(str, Double) = CType((SUP_ID - 1), Double)) Then
                            k = k + 1D
                            ReDim Preserve Right_Support_X(k)
                            Right_Support_X(k) = LBT.EndPoint.X
                        End If
                    End If
                End If

            Next

            ' Save the new object to the database
            acTrans.Commit()
        End Using

        'Sort Left_Support_X
        For i = 1 To k - 1
            For j = i + 1 To k
                ' The comparison is reversed here, so the order is descending and index 1 holds
                ' the largest X; only that value is returned.
                If Right_Support_X(i) < Right_Support_X(j) Then
                    Trao_Doi_Gia_Tri(Right_Support_X(i), Right_Support_X(j))
                End If
            Next
        Next
        'Get Left_Support_X(Sup_ID)
        If k > 0 Then
            BB_Get_Left_Support_X_by_SUP_ID = Right_Support_X(1)
        Else
            Exit Function
        End If

        Return BB_Get_Left_Support_X_by_SUP_ID
    End Function

    ''' <summary>
    ''' Counterpart of the left lookup: it matches code 32 with text equal to SUP_ID itself and
    ''' collects StartPoint X, so it returns where span SUP_ID's tagged line begins. It takes the
    ''' largest start X when several match and 0 when none do.
    ''' </summary>
    Public Function BB_Get_Right_Support_X_by_SUP_ID(ByVal acSSet As ArrayList, ByVal SUP_ID As Decimal) As Decimal

        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database

        'Get All Left Support Position
        Dim Right_Support_X(0) As Decimal
        Dim k As Decimal = 0D
        ' Start a transaction
        Using acTrans As Transaction = db.TransactionManager.StartTransaction()

            For Each acSSObj As Object In acSSet

                If IsDBNull(acSSObj) = False Then
                    ' Open the selected object for read
                    Dim oId As ObjectId = acSSObj.ObjectId
                    Dim acEnt = TryCast(acTrans.GetObject(oId, OpenMode.ForRead), Entity)

                    If acEnt.GetType.Name = "Line" And acEnt.Layer = LA_BT Then
                        Dim LBT = TryCast(acEnt, Line)
                        Dim dbObj As DBObject = acTrans.GetObject(LBT.ObjectId, OpenMode.ForRead)
                        'B2------------------------------
                        Dim resBuf As ResultBuffer = dbObj.GetXDataForApplication(SYS_XData_App)
                        Dim str As String = CStr(-1)
                        Dim code As Integer
                        If (Not (resBuf) Is Nothing) Then
                            For Each rb As TypedValue In resBuf
                                If (rb.TypeCode = CInt(DxfCode.ExtendedDataAsciiString)) Then str = CStr(rb.Value)
                                If (rb.TypeCode = CInt(DxfCode.ExtendedDataInteger16)) Then code = CInt(rb.Value)
                            Next
                        End If

                        ' As in the left lookup, both operands of And are evaluated, so a
                        ' non-numeric text on any LA_BT line raises a conversion error.
                        If (code = 32 And CType(str, Double) = SUP_ID) Then
                            k = k + 1D
                            ReDim Preserve Right_Support_X(k)
                            Right_Support_X(k) = LBT.StartPoint.X
                        End If
                    End If
                End If

            Next

            ' Save the new object to the database
            acTrans.Commit()
        End Using

        'Sort Left_Support_X
        For i = 1 To k - 1
            For j = i + 1 To k
                If Right_Support_X(i) < Right_Support_X(j) Then
                    Trao_Doi_Gia_Tri(Right_Support_X(i), Right_Support_X(j))
                End If
            Next
        Next
        'Get Left_Support_X(SUP_ID)
        If k > 0 Then
            BB_Get_Right_Support_X_by_SUP_ID = Right_Support_X(1)
        Else
            Exit Function
        End If

        Return BB_Get_Right_Support_X_by_SUP_ID
    End Function

    ''' <summary>
    ''' Collects the bar xdata at a right-hand cut. It looks at horizontal curves on LA_TC with
    ''' either end within SYS_Bar_Ao1 of X_R and sorts their xdata text into six slots by integer
    ''' code. Codes 11, 12 and 13 fill the top group and 21, 22 and 23 the bottom; 12, 13, 22 and 23
    ''' also raise their Has_ flag, and other codes are ignored.
    ''' </summary>
    Public Sub BB_Get_XData_Right(ByVal acSSet As ArrayList, ByVal X_R As Decimal,
                                  ByRef tXData11 As String, ByRef tXData12 As String, ByRef Has_M1 As Boolean, ByRef tXData13 As String, ByRef Has_K1 As Boolean,
                                  ByRef tXData21 As String, ByRef tXData22 As String, ByRef Has_M2 As Boolean, ByRef tXData23 As String, ByRef Has_K2 As Boolean)
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Has_K1 = False : Has_K2 = False : Has_M1 = False : Has_M2 = False
        ' Flags and strings are reset first, so a slot with no matching curve keeps the "2220"
        ' default, whose two-digit slices still convert with CInt in the label code.
        tXData11 = "2220" : tXData12 = "2220" : tXData13 = "2220" : tXData21 = "2220" : tXData22 = "2220" : tXData23 = "2220"
        ' Start a transaction
        Using acTrans As Transaction = db.TransactionManager.StartTransaction()

            For i = 0 To acSSet.Count - 1

                Dim acSSObj = acSSet(i)
                If IsDBNull(acSSObj) = False Then
                    ' Open the selected object for read
                    Dim oId As ObjectId = acSSObj.ObjectId
                    Dim acEnt = DirectCast(acTrans.GetObject(oId, OpenMode.ForRead), Entity)

                    ' Contains("Line") admits Line and polyline classes such as Polyline, which
                    ' are then handled through their Curve base for start and end points.
                    If acEnt.GetType.Name.Contains("Line") _
                        And acEnt.Layer = LA_TC Then
                        Dim Line = DirectCast(acEnt, Curve)
                        ' Exact equality on Y keeps only truly horizontal curves. Both ends are
                        ' tested, so a curve qualifies whichever way it was drawn; after
                        ' BB_Trim_Line_Right_by_X the crossing bars end exactly at the break
                        ' position the caller passes.
                        If Line.StartPoint.Y = Line.EndPoint.Y And (Math.Abs(Line.EndPoint.X - X_R) < SYS_Bar_Ao1 _
                            Or Math.Abs(Line.StartPoint.X - X_R) < SYS_Bar_Ao1) Then
                            Dim dbObj As DBObject = acTrans.GetObject(Line.ObjectId, OpenMode.ForRead)
                            Dim resBuf As ResultBuffer = dbObj.GetXDataForApplication(SYS_XData_App)
                            ' str and code are local to each curve, so no values carry over
                            ' between curves. code 0 matches no Case and changes nothing.
                            Dim str As String = "2220"
                            Dim code As Integer
                            If (Not (resBuf) Is Nothing) Then
                                For Each rb As TypedValue In resBuf
                                    If (rb.TypeCode = CInt(DxfCode.ExtendedDataAsciiString)) Then str = CStr(rb.Value)
                                    If (rb.TypeCode = CInt(DxfCode.ExtendedDataInteger16)) Then code = CInt(rb.Value)
                                Next

                                ' A later curve with the same code overwrites an earlier one, so
                                ' the result depends on list order when several bars carry one
                                ' code.
                                Select Case code
                                    Case 11
                                        tXData11 = str
                                    Case 12
                                        tXData12 = str
                                        Has_M1 = True
                                    Case 13
                                        tXData13 = str
                                        Has_K1 = True
                                    Case 21
                                        tXData21 = str
                                    Case 22
                                        tXData22 = str
                                        Has_M2 = True
                                    Case 23
                                        tXData23 = str
                                        Has_K2 = True
                                End Select
                            End If
                        End If
                    End If
                End If

            Next
            ' Save the new object to the database
            acTrans.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Left-hand counterpart with the same defaults, layer and code mapping. Because both ends are
    ''' tested through Or, it matches the same curves that BB_Get_XData_Right would for the same X.
    ''' </summary>
    Sub BB_Get_XData_Left(ByVal acSSet As ArrayList, ByVal X_L As Decimal,
                          ByRef tXData11 As String, ByRef tXData12 As String, ByRef Has_M1 As Boolean, ByRef tXData13 As String, ByRef Has_K1 As Boolean,
                          ByRef tXData21 As String, ByRef tXData22 As String, ByRef Has_M2 As Boolean, ByRef tXData23 As String, ByRef Has_K2 As Boolean)

        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Has_K1 = False : Has_K2 = False : Has_M1 = False : Has_M2 = False
        tXData11 = "2220" : tXData12 = "2220" : tXData13 = "2220" : tXData21 = "2220" : tXData22 = "2220" : tXData23 = "2220"
        ' Start a transaction
        Using acTrans As Transaction = db.TransactionManager.StartTransaction()

            For i = 0 To acSSet.Count - 1

                Dim acSSObj = acSSet(i)
                If IsDBNull(acSSObj) = False Then
                    ' Open the selected object for read
                    Dim oId As ObjectId = acSSObj.ObjectId
                    Dim acEnt = DirectCast(acTrans.GetObject(oId, OpenMode.ForRead), Entity)

                    If acEnt.GetType.Name.Contains("Line") _
                        And acEnt.Layer = LA_TC Then
                        Dim Line = DirectCast(acEnt, Curve)
                        If Line.StartPoint.Y = Line.EndPoint.Y And (Math.Abs(Line.StartPoint.X - X_L) < SYS_Bar_Ao1 _
                                                                    Or Math.Abs(Line.EndPoint.X - X_L) < SYS_Bar_Ao1) Then
                            Dim dbObj As DBObject = acTrans.GetObject(Line.ObjectId, OpenMode.ForRead)
                            Dim resBuf As ResultBuffer = dbObj.GetXDataForApplication(SYS_XData_App)
                            Dim str As String = "2220"
                            Dim code As Integer
                            If (Not (resBuf) Is Nothing) Then
                                For Each rb As TypedValue In resBuf
                                    If (rb.TypeCode = CInt(DxfCode.ExtendedDataAsciiString)) Then str = CStr(rb.Value)
                                    If (rb.TypeCode = CInt(DxfCode.ExtendedDataInteger16)) Then code = CInt(rb.Value)
                                Next
                                Select Case code
                                    Case 11
                                        tXData11 = str
                                    Case 12
                                        tXData12 = str
                                        Has_M1 = True
                                    Case 13
                                        tXData13 = str
                                        Has_K1 = True
                                    Case 21
                                        tXData21 = str
                                    Case 22
                                        tXData22 = str
                                        Has_M2 = True
                                    Case 23
                                        tXData23 = str
                                        Has_K2 = True
                                End Select
                            End If
                        End If
                    End If
                End If

            Next ' i
            ' Save the new object to the database
            acTrans.Commit()
        End Using


    End Sub

    ''' <summary>
    ''' Reads an elevation from the first horizontal LA_BT curve whose end point lies strictly
    ''' within SYS_Bar_Ao1 of (X_L, Y_L) in both X and Y. The last real-number xdata item becomes
    ''' EL, which stays 0 when no curve matches or the match has no real value.
    ''' </summary>
    Public Sub BB_Get_XData_Elevation_Left(ByVal acSSet As ArrayList, ByVal X_L As Decimal, ByVal Y_L As Decimal, ByRef EL As Decimal)

        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        EL = 0D
        ' Start a transaction
        Using acTrans As Transaction = db.TransactionManager.StartTransaction()

            For i = 0 To acSSet.Count - 1

                Dim acSSObj = acSSet(i)
                If IsDBNull(acSSObj) = False Then
                    ' Open the selected object for read
                    Dim oId As ObjectId = acSSObj.ObjectId
                    Dim acEnt = DirectCast(acTrans.GetObject(oId, OpenMode.ForRead), Entity)

                    If acEnt.GetType.Name.Contains("Line") _
                        And acEnt.Layer = LA_BT Then
                        Dim Line = DirectCast(acEnt, Curve)
                        If Line.StartPoint.Y = Line.EndPoint.Y _
                            And Line.EndPoint.X > X_L - SYS_Bar_Ao1 And Line.EndPoint.X < X_L + SYS_Bar_Ao1 _
                            And Line.EndPoint.Y > Y_L - SYS_Bar_Ao1 And Line.EndPoint.Y < Y_L + SYS_Bar_Ao1 Then
                            Dim dbObj As DBObject = acTrans.GetObject(Line.ObjectId, OpenMode.ForRead)

                            'B2------------------------------
                            Dim resBuf As ResultBuffer = dbObj.GetXDataForApplication(SYS_XData_App)
                            If (Not (resBuf) Is Nothing) Then
                                For Each rb As TypedValue In resBuf
                                    If (rb.TypeCode = CInt(DxfCode.ExtendedDataReal)) Then EL = CType(rb.Value, Decimal)
                                Next
                            End If
                            ' The loop stops at the first matching curve even when it had no real
                            ' xdata. Exit For leaves only the loop, so the transaction is still
                            ' committed.
                            Exit For
                        End If
                    End If
                End If

            Next ' i
            ' Save the new object to the database
            acTrans.Commit()
        End Using


    End Sub

    ''' <summary>
    ''' Reads the elevation at the top edge of the span that crosses X. It first gets the span's Y
    ''' range from BB_Get_Span_Border_Y_by_X, then takes the first horizontal LA_BT Line that
    ''' strictly straddles X and has both ends within SYS_Bar_Ao1 of that top Y.
    ''' </summary>
    Public Sub BB_Get_XData_Elevation_by_X(ByVal acSSet As ArrayList, ByVal X As Decimal, ByRef EL As Decimal)

        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        EL = 0D

        Dim yT As Decimal
        Dim yD As Decimal
        ' Arguments bind by position: yT receives the lower border and yD the upper, so the search
        ' below runs at the top of the span. The call also needs at least one line crossing X, or
        ' it throws.
        BB_Get_Span_Border_Y_by_X(acSSet, X, yT, yD)

        ' Start a transaction
        Using acTrans As Transaction = db.TransactionManager.StartTransaction()

            For i = 0 To acSSet.Count - 1

                Dim acSSObj = acSSet(i)
                If IsDBNull(acSSObj) = False Then
                    ' Open the selected object for read
                    Dim oId As ObjectId = acSSObj.ObjectId
                    Dim acEnt = DirectCast(acTrans.GetObject(oId, OpenMode.ForRead), Entity)

                    If acEnt.GetType.Name = "Line" _
                        And acEnt.Layer = LA_BT Then
                        Dim Line = DirectCast(acEnt, Line)
                        ' StartPoint.X < X < EndPoint.X assumes the line runs left to right; a
                        ' line drawn the other way does not match.
                        If Line.StartPoint.Y = Line.EndPoint.Y _
                            And Line.StartPoint.X < X And Line.EndPoint.X > X _
                            And Math.Abs(Line.StartPoint.Y - yD) < SYS_Bar_Ao1 _
                            And Math.Abs(Line.EndPoint.Y - yD) < SYS_Bar_Ao1 Then
                            Dim dbObj As DBObject = acTrans.GetObject(Line.ObjectId, OpenMode.ForRead)

                            'B2------------------------------
                            Dim resBuf As ResultBuffer = dbObj.GetXDataForApplication(SYS_XData_App)
                            If (Not (resBuf) Is Nothing) Then
                                For Each rb As TypedValue In resBuf
                                    If (rb.TypeCode = CInt(DxfCode.ExtendedDataReal)) Then EL = CType(rb.Value, Decimal)
                                Next

                            End If
                            Exit For
                        End If
                    End If
                End If

            Next ' i
            ' Save the new object to the database
            acTrans.Commit()
        End Using


    End Sub

    ''' <summary>
    ''' Returns the beam's Y range at a right support. Horizontal LA_BT lines whose start point is
    ''' within half of SYS_Bar_Ao1 of X each add their Y. Only the first two matches in list order
    ''' are used, and with fewer than two the indexing below throws.
    ''' </summary>
    Public Sub BB_Get_Border_Right_by_X(ByVal acSSet As ArrayList, ByVal X As Decimal, ByRef Y_Bottom As Decimal, ByRef Y_Top As Decimal)

        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Dim list As New ArrayList
        ' Start a transaction
        Using acTrans As Transaction = db.TransactionManager.StartTransaction()

            For i = 0 To acSSet.Count - 1

                Dim acSSObj = acSSet(i)
                If IsDBNull(acSSObj) = False Then
                    ' Open the selected object for read
                    Dim oId As ObjectId = acSSObj.ObjectId
                    Dim acEnt = DirectCast(acTrans.GetObject(oId, OpenMode.ForRead), Entity)

                    If acEnt.GetType.Name = "Line" Then
                        Dim Line = DirectCast(acEnt, Line)
                        If Math.Abs(Line.StartPoint.X - X) < SYS_Bar_Ao1 / 2 _
                            And Line.StartPoint.Y = Line.EndPoint.Y _
                            And Line.Layer = LA_BT Then
                            list.Add(Line.StartPoint.Y)
                        End If
                    End If
                End If

            Next ' i
            ' Save the new object to the database
            acTrans.Commit()
        End Using

        ' The items are boxed values in an ArrayList, so Math.Min and Math.Max resolve late-bound.
        ' For example, Ys 0 and 500 give a bottom of 0 and a top of 500.
        Y_Bottom = Math.Min(list(0), list(1))
        Y_Top = Math.Max(list(0), list(1))

    End Sub

    ''' <summary>
    ''' Same as the right-hand version, but lines are matched by their end point, so it measures the
    ''' beam where it arrives at X from the left.
    ''' </summary>
    Public Sub BB_Get_Border_Left_by_X(ByVal acSSet As ArrayList, ByVal X As Decimal, ByRef Y_Bottom As Decimal, ByRef Y_Top As Decimal)

        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Dim list As New ArrayList
        ' Start a transaction
        Using acTrans As Transaction = db.TransactionManager.StartTransaction()

            For i = 0 To acSSet.Count - 1

                Dim acSSObj = acSSet(i)
                If IsDBNull(acSSObj) = False Then
                    ' Open the selected object for read
                    Dim oId As ObjectId = acSSObj.ObjectId
                    Dim acEnt = DirectCast(acTrans.GetObject(oId, OpenMode.ForRead), Entity)

                    If acEnt.GetType.Name = "Line" Then
                        Dim Line = DirectCast(acEnt, Line)
                        If Math.Abs(Line.EndPoint.X - X) < SYS_Bar_Ao1 / 2 _
                            And Line.StartPoint.Y = Line.EndPoint.Y _
                            And Line.Layer = LA_BT Then
                            list.Add(Line.EndPoint.Y)
                        End If
                    End If
                End If

            Next ' i
            ' Save the new object to the database
            acTrans.Commit()
        End Using

        Y_Bottom = Math.Min(list(0), list(1))
        Y_Top = Math.Max(list(0), list(1))

    End Sub

    ''' <summary>
    ''' Finds the vertical extent of the LA_BT lines crossing X: lines whose rise is at most
    ''' SYS_Bar_Ao1, with start X at most X and end X at least X. Unlike the border routines, it
    ''' keeps the minimum and maximum over all matches.
    ''' </summary>
    Public Sub BB_Get_Span_Border_Y_by_X(ByVal acSSet As ArrayList, ByVal X As Decimal, ByRef Y_Bottom As Decimal, ByRef Y_Top As Decimal)
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Dim list As New ArrayList
        ' Start a transaction
        Using acTrans As Transaction = db.TransactionManager.StartTransaction()

            For i = 0 To acSSet.Count - 1

                Dim acSSObj = acSSet(i)
                If IsDBNull(acSSObj) = False Then
                    ' Open the selected object for read
                    Dim oId As ObjectId = acSSObj.ObjectId
                    Dim acEnt = DirectCast(acTrans.GetObject(oId, OpenMode.ForRead), Entity)

                    If acEnt.GetType.Name = "Line" _
                        And acEnt.Layer = LA_BT Then
                        Dim Line = DirectCast(acEnt, Line)
                        ' The bounds are inclusive, so a line ending exactly at X counts. Lines
                        ' drawn right to left do not match.
                        If Line.StartPoint.X <= X _
                            And Line.EndPoint.X >= X _
                            And Math.Abs(Line.StartPoint.Y - Line.EndPoint.Y) <= SYS_Bar_Ao1 Then
                            list.Add(Line.EndPoint.Y)
                        End If
                    End If
                End If

            Next ' i
            ' Save the new object to the database
            acTrans.Commit()
        End Using

        ' list(0) seeds both outputs, so an empty list throws here. The loop runs i from 1 to
        ' Count and reads i - 1, which covers each item; Ys of 500, 0 and 480 give 0 and 500.
        Y_Bottom = list(0)
        Y_Top = list(0)
        For i = 1 To list.Count
            If Y_Bottom > list(i - 1) Then Y_Bottom = list(i - 1)
            If Y_Top < list(i - 1) Then Y_Top = list(i - 1)
        Next

    End Sub

    ''' <summary>
    ''' Returns the Y range of the LA_TRUC line whose two ends both lie within SYS_Bar_Ao1 of X.
    ''' When several match, the last one wins; when none match, Y_Bottom and Y_Top keep whatever the
    ''' caller passed in.
    ''' </summary>
    Public Sub BB_Get_Axis_Y_by_X(ByVal acSSet As ArrayList, ByVal X As Decimal, ByRef Y_Bottom As Decimal, ByRef Y_Top As Decimal)

        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        ' Start a transaction
        Using acTrans As Transaction = db.TransactionManager.StartTransaction()

            For i = 0 To acSSet.Count - 1

                Dim acSSObj = acSSet(i)
                If IsDBNull(acSSObj) = False Then
                    ' Open the selected object for read
                    Dim oId As ObjectId = acSSObj.ObjectId
                    Dim acEnt = DirectCast(acTrans.GetObject(oId, OpenMode.ForRead), Entity)

                    If acEnt.GetType.Name = "Line" _
                        And acEnt.Layer = LA_TRUC Then
                        Dim Line = DirectCast(acEnt, Line)
                        If Math.Abs(Line.StartPoint.X - X) < SYS_Bar_Ao1 _
                            And Math.Abs(Line.EndPoint.X - X) < SYS_Bar_Ao1 Then
                            Y_Bottom = Math.Min(Line.StartPoint.Y, Line.EndPoint.Y)
                            Y_Top = Math.Max(Line.StartPoint.Y, Line.EndPoint.Y)
                        End If
                    End If
                End If

            Next ' i
            ' Save the new object to the database
            acTrans.Commit()
        End Using


    End Sub

    ''' <summary>
    ''' Cuts away everything left of the support of SUP_ID1. The X is read from the tagged beam
    ''' lines before any deletion takes place.
    ''' </summary>
    Public Sub BB_Break_Left(ByVal acSSet_DEST As ArrayList, ByVal SUP_ID1 As Integer)

        Dim Support_X1 = BB_Get_Left_Support_X_by_SUP_ID(acSSet_DEST, CDec(SUP_ID1))

        BB_BreakAt_Left(acSSet_DEST, Support_X1)


    End Sub

    ''' <summary>
    ''' Keeps the part between two supports, with the left cut at SUP_ID1 and the right cut at
    ''' SUP_ID2. All three X values are read before cutting, because the deletions remove tagged
    ''' lines that the lookups depend on.
    ''' </summary>
    Public Sub BB_Break_Mid(ByVal acSSet_DEST As ArrayList, ByVal SUP_ID1 As Integer, ByVal SUP_ID2 As Integer)

        Dim Left_X1 = BB_Get_Left_Support_X_by_SUP_ID(acSSet_DEST, CDec(SUP_ID1))
        Dim Left_X2 = BB_Get_Left_Support_X_by_SUP_ID(acSSet_DEST, CDec(SUP_ID2))
        Dim Right_X2 = BB_Get_Right_Support_X_by_SUP_ID(acSSet_DEST, CDec(SUP_ID2))

        BB_BreakAt_Left(acSSet_DEST, Left_X1)
        ' Left_X2 is passed so that the right cut can take its closing dimension at the start of
        ' span SUP_ID2.
        BB_BreakAt_Right(acSSet_DEST, Right_X2, Left_X2)
    End Sub

    ''' <summary>
    ''' Right cut only. Left_X2 is also read before the cut, for the closing dimension.
    ''' </summary>
    Public Sub BB_Break_Right(ByVal acSSet_DEST As ArrayList, ByVal SUP_ID2 As Integer)

        Dim Right_X2 = BB_Get_Right_Support_X_by_SUP_ID(acSSet_DEST, CDec(SUP_ID2))
        Dim Left_X2 = BB_Get_Left_Support_X_by_SUP_ID(acSSet_DEST, CDec(SUP_ID2))

        BB_BreakAt_Right(acSSet_DEST, Right_X2, Left_X2)

    End Sub

    ''' <summary>
    ''' Halves a symmetric drawing and marks the mirror axis. It relies on BB_Axis_Line_Num from an
    ''' earlier BB_Get_Axis_Line_List call.
    ''' </summary>
    Public Sub BB_Break_Mirror(ByVal acSSet_DEST As ArrayList)
        Dim SUP_ID2 As Integer
        If Check_So_Chan(BB_Axis_Line_Num) = False Then
            ' Int floors the half: with 5 axes, Int(2.5) + 1 = 3, the centre axis, whose support
            ' becomes the right cut.
            SUP_ID2 = Int(BB_Axis_Line_Num / 2) + 1

            BB_Break_Right(acSSet_DEST, SUP_ID2)

            ' The axis X is read after the cut from the axes left in the list. Axes to its left
            ' keep their sorted positions, so index SUP_ID2 still names the centre axis while it
            ' survives; the mirror symbol goes SYS_D_DimFoot2 above that axis's top.
            Dim Right_X2 = BB_Get_Axis_Line_X_by_SupID(acSSet_DEST, SUP_ID2)
            Dim vD, vT As Decimal
            BB_Get_Axis_Y_by_X(acSSet_DEST, Right_X2, vD, vT)
            Add_Mirror_Symbol(Right_X2, vT + SYS_D_DimFoot2)
        Else
            'EVEN AXIES
            Dim SID1 As Integer = Int(BB_Axis_Line_Num / 2)
            Dim SID2 As Integer = Int(BB_Axis_Line_Num / 2) + 1
            ' With 4 axes, SID1 is 2 and SID2 is 3. The cut is made at the midpoint of their X
            ' values; for example, 3000 and 9000 give 6000.
            Dim X1 = BB_Get_Axis_Line_X_by_SupID(acSSet_DEST, SID1)
            Dim X2 = BB_Get_Axis_Line_X_by_SupID(acSSet_DEST, SID2)
            Dim X_R As Decimal
            X_R = (X1 + X2) / 2D
            BB_BreakAt_Right_by_X(acSSet_DEST, X_R)
        End If

    End Sub

    ''' <summary>
    ''' Right-hand cut at a support. Deletion and trimming come first; then the border and bar xdata
    ''' are read from the trimmed geometry. The break line and labels are placed at Right_Support_X
    ''' + SYS_Break_At_Lenght, which is where the trimmed bars now end.
    ''' </summary>
    Public Sub BB_BreakAt_Right(ByVal acSSet_DEST As ArrayList, ByVal Right_Support_X As Decimal, ByVal Left_Support_X As Decimal)
        'DELETE ALL OBJECT IN THE RIGHT
        BB_Delete_Dim_Right_by_X(acSSet_DEST, Right_Support_X)
        BB_Delete_Line_Right_by_X(acSSet_DEST, Right_Support_X)
        BB_Delete_SLine_Right_by_X(acSSet_DEST, Right_Support_X)
        BB_Delete_Polyline_Right_by_X(acSSet_DEST, Right_Support_X)
        BB_Delete_Text_Right_by_X(acSSet_DEST, Right_Support_X)
        BB_Delete_Circle_Right_by_X(acSSet_DEST, Right_Support_X)
        BB_Delete_Block_Right_by_X(acSSet_DEST, Right_Support_X)
        BB_Delete_Arc_Right_by_X(acSSet_DEST, Right_Support_X)

        ' Trimming has to come before BB_Get_XData_Right, which finds bars by an end lying near
        ' the break position.
        BB_Trim_Line_Right_by_X(acSSet_DEST, Right_Support_X)

        Dim Y_Bottom, Y_Top As Decimal
        ' The border is read from lines that start at the support. They survive deletion because
        ' their start is not beyond X + SYS_Bar_Ao1 / 2.
        BB_Get_Border_Right_by_X(acSSet_DEST, Right_Support_X, Y_Bottom, Y_Top)
        Add_BreakLineY(Right_Support_X + SYS_Break_At_Lenght, Y_Bottom, Y_Top)
        'Add right Section Label
        Dim tXData11, tXData12 As String
        Dim tXData13, tXData21, tXData22, tXData23 As String
        Dim Has_M1, Has_K1, Has_M2, Has_K2 As Boolean
        BB_Get_XData_Right(acSSet_DEST, Right_Support_X + SYS_Break_At_Lenght, tXData11, tXData12, Has_M1, tXData13, Has_K1, tXData21, tXData22, Has_M2, tXData23, Has_K2)
        ' Label geometry: with SYS_D_TextH_SM 250, TextH is 400 and Fr is 200, so the top label
        ' sits 200 right of the break line and 400 - SYS_Bar_Ao1 above the top border.
        Dim TextH = CDec(1.6 * SYS_D_TextH_SM)
        Dim Fr = CDec(0.5 * TextH)
        If Has_M1 = False Then
            ' Each xdata string is the count and diameter, two digits each, then the mark, as the
            ' bar lines are written: Left(s, 2), Mid(s, 3, 2), Mid(s, 5); "03203" gives 3, 20, 3. CInt
            ' raises an error on a non-numeric slice. The last argument is False on the right cut
            ' and True on the left cut.
            Add_Bar_Label(Right_Support_X + SYS_Break_At_Lenght + Fr, Y_Top + TextH - SYS_Bar_Ao1, Mat_Bang_Dam.Maths.ToInt(Mid(tXData11, 5), 0), CInt(Mid(tXData11, 3, 2)), CInt(Left(tXData11, 2)), False)
        Else
            ' Any error raised while building the double top label, such as a non-numeric slice,
            ' is caught and discarded, and the cut continues without that label.
            Try
                Add_Bar_Label_2(Right_Support_X + SYS_Break_At_Lenght + Fr, Y_Top + TextH - SYS_Bar_Ao1, Mat_Bang_Dam.Maths.ToInt(Mid(tXData11, 5), 0), CInt(Mid(tXData11, 3, 2)), CInt(Left(tXData11, 2)), Mat_Bang_Dam.Maths.ToInt(Mid(tXData12, 5), 0), CInt(Mid(tXData12, 3, 2)), CInt(Left(tXData12, 2)), False)
            Catch ex As Exception

            End Try

        End If

        ' A leader on LA_KHAC runs from just below the top border at the break line up to the
        ' label position.
        Add_Line(Right_Support_X + SYS_Break_At_Lenght, Y_Top - SYS_Bar_Ao1, Right_Support_X + SYS_Break_At_Lenght + Fr, Y_Top + TextH - SYS_Bar_Ao1, LA_KHAC)
        ' Extra top bars, code 13, get a second label below the top edge, 2 SYS_Bar_Ao1 down, with
        ' its own leader.
        If Has_K1 Then

            Add_Bar_Label(Right_Support_X + SYS_Break_At_Lenght + Fr, Y_Top - TextH - 2D * SYS_Bar_Ao1, Mat_Bang_Dam.Maths.ToInt(Mid(tXData13, 5), 0), CInt(Mid(tXData13, 3, 2)), CInt(Left(tXData13, 2)), False)
            Add_Line(Right_Support_X + SYS_Break_At_Lenght, Y_Top - 2D * SYS_Bar_Ao1, Right_Support_X + SYS_Break_At_Lenght + Fr, Y_Top - TextH - 2D * SYS_Bar_Ao1, LA_KHAC)

        End If

        ' The bottom single label sits TextH - SYS_Bar_Ao1 below the bottom border, and here all
        ' three slices are parsed through Maths.ToInt instead of CInt.
        If Has_M2 = False Then
            Add_Bar_Label(Right_Support_X + SYS_Break_At_Lenght + Fr, Y_Bottom - TextH + SYS_Bar_Ao1, Mat_Bang_Dam.Maths.ToInt(Mid(tXData21, 5), 0), Mat_Bang_Dam.Maths.ToInt(Mid(tXData21, 3, 2), 0), Mat_Bang_Dam.Maths.ToInt(Left(tXData21, 2), 0), False)
        Else
            Add_Bar_Label_2(Right_Support_X + SYS_Break_At_Lenght + Fr, Y_Bottom - TextH + SYS_Bar_Ao1, Mat_Bang_Dam.Maths.ToInt(Mid(tXData21, 5), 0), CInt(Mid(tXData21, 3, 2)), CInt(Left(tXData21, 2)), Mat_Bang_Dam.Maths.ToInt(Mid(tXData22, 5), 0), CInt(Mid(tXData22, 3, 2)), CInt(Left(tXData22, 2)), False)
        End If

        Add_Line(Right_Support_X + SYS_Break_At_Lenght, Y_Bottom + SYS_Bar_Ao1, Right_Support_X + SYS_Break_At_Lenght + Fr, Y_Bottom - TextH + SYS_Bar_Ao1, LA_KHAC)


        If Has_K2 Then
            Add_Bar_Label(Right_Support_X + SYS_Break_At_Lenght + Fr, Y_Bottom + TextH + SYS_Bar_Ao1 * 2, Mat_Bang_Dam.Maths.ToInt(Mid(tXData23, 5), 0), CInt(Mid(tXData23, 3, 2)), CInt(Left(tXData23, 2)), False)
            Add_Line(Right_Support_X + SYS_Break_At_Lenght, Y_Bottom + SYS_Bar_Ao1 * 2, Right_Support_X + SYS_Break_At_Lenght + Fr, Y_Bottom + TextH + SYS_Bar_Ao1 * 2, LA_KHAC)
        End If

        'Add OutSide Dimension Y
        Dim Y_Bottom_L, Y_Top_L, Top_EL As Decimal
        ' The closing level dimension is measured at the left support of the kept span, not at the
        ' cut; its border and elevation both come from Left_Support_X.
        BB_Get_Border_Left_by_X(acSSet_DEST, Left_Support_X, Y_Bottom_L, Y_Top_L)
        BB_Get_XData_Elevation_Left(acSSet_DEST, Left_Support_X, Y_Top_L, Top_EL)
        ' The dimension is offset 6.4 SYS_D_TextH_SM right of the break, and the level mark sits a
        ' further 0.64 SYS_D_TextH_SM plus SYS_D_DimFoot2 out. With a text height of 250, that is
        ' 1600, then 160 plus the foot.
        Add_DimY(Right_Support_X + SYS_Break_At_Lenght + 6.4 * SYS_D_TextH_SM, Y_Bottom_L, Y_Top_L, SYS_D_DimFoot2)
        Add_CosCD(Right_Support_X + SYS_Break_At_Lenght + 6.4 * SYS_D_TextH_SM + 0.64 * SYS_D_TextH_SM + SYS_D_DimFoot2, Y_Top_L, Top_EL)

    End Sub

    ''' <summary>
    ''' Left-hand cut, the mirror image of BB_BreakAt_Right. Labels are placed left of X -
    ''' SYS_Break_At_Lenght with True as the last argument, and no level dimension is added.
    ''' </summary>
    Public Sub BB_BreakAt_Left(ByVal acSSet_DEST As ArrayList, ByVal Left_Support_X As Decimal)
        'DELETE ALL OBJECT IN THE LEFT SIDE OF Left_Support_X
        BB_Delete_Dim_Left_by_X(acSSet_DEST, Left_Support_X)
        BB_Delete_Line_Left_by_X(acSSet_DEST, Left_Support_X)
        BB_Delete_SLine_Left_by_X(acSSet_DEST, Left_Support_X)
        BB_Delete_Polyline_Left_by_X(acSSet_DEST, Left_Support_X)
        BB_Delete_Text_Left_by_X(acSSet_DEST, Left_Support_X)
        BB_Delete_Circle_Left_by_X(acSSet_DEST, Left_Support_X)
        BB_Delete_Block_Left_by_X(acSSet_DEST, Left_Support_X)
        BB_Delete_Arc_Left_by_X(acSSet_DEST, Left_Support_X)
        ' Trimming moves the start of crossing bars to X - SYS_Break_At_Lenght.
        ' BB_Extent_Frame_Line_Left_by_X then finds LA_KHAC lines by that new start, so it has to
        ' run after the trim.
        BB_Trim_Line_Left_by_X(acSSet_DEST, Left_Support_X)
        BB_Extent_Frame_Line_Left_by_X(acSSet_DEST, Left_Support_X)
        Dim Y_Bottom_R, Y_Top_R As Decimal

        ' The border comes from lines ending at the support; on this side they survive because
        ' their end is not below X - SYS_Bar_Ao1 / 2.
        BB_Get_Border_Left_by_X(acSSet_DEST, Left_Support_X, Y_Bottom_R, Y_Top_R)
        Add_BreakLineY(Left_Support_X - SYS_Break_At_Lenght, Y_Bottom_R, Y_Top_R)
        'Add Section Label
        Dim tXData11, tXData12 As String
        Dim tXData13, tXData21, tXData22, tXData23 As String
        Dim Has_M1, Has_K1, Has_M2, Has_K2 As Boolean
        BB_Get_XData_Left(acSSet_DEST, Left_Support_X - SYS_Break_At_Lenght, tXData11, tXData12, Has_M1, tXData13, Has_K1, tXData21, tXData22, Has_M2, tXData23, Has_K2)
        Dim TextH = CDec(1.6 * SYS_D_TextH_SM)
        Dim Fr = CDec(0.5 * TextH)
        If Has_M1 = False Then
            Add_Bar_Label(Left_Support_X - SYS_Break_At_Lenght - Fr, Y_Top_R + TextH - SYS_Bar_Ao1, Mat_Bang_Dam.Maths.ToInt(Mid(tXData11, 5), 0), CInt(Mid(tXData11, 3, 2)), CInt(Left(tXData11, 2)), True)
        Else
            Add_Bar_Label_2(Left_Support_X - SYS_Break_At_Lenght - Fr, Y_Top_R + TextH - SYS_Bar_Ao1, Mat_Bang_Dam.Maths.ToInt(Mid(tXData11, 5), 0), CInt(Mid(tXData11, 3, 2)), CInt(Left(tXData11, 2)), Mat_Bang_Dam.Maths.ToInt(Mid(tXData12, 5), 0), CInt(Mid(tXData12, 3, 2)), CInt(Left(tXData12, 2)), True)
        End If

        Add_Line(Left_Support_X - SYS_Break_At_Lenght, Y_Top_R - SYS_Bar_Ao1, Left_Support_X - SYS_Break_At_Lenght - Fr, Y_Top_R + TextH - SYS_Bar_Ao1, LA_KHAC)
        If Has_K1 Then
            Add_Bar_Label(Left_Support_X - SYS_Break_At_Lenght - Fr, Y_Top_R - TextH - 2D * SYS_Bar_Ao1, Mat_Bang_Dam.Maths.ToInt(Mid(tXData13, 5), 0), CInt(Mid(tXData13, 3, 2)), CInt(Left(tXData13, 2)), True)
            Add_Line(Left_Support_X - SYS_Break_At_Lenght, Y_Top_R - 2D * SYS_Bar_Ao1, Left_Support_X - SYS_Break_At_Lenght - Fr, Y_Top_R - TextH - 2D * SYS_Bar_Ao1, LA_KHAC)
        End If
        If Has_M2 = False Then
            Add_Bar_Label(Left_Support_X - SYS_Break_At_Lenght - Fr, Y_Bottom_R - TextH + SYS_Bar_Ao1, Mat_Bang_Dam.Maths.ToInt(Mid(tXData21, 5), 0), CInt(Mid(tXData21, 3, 2)), CInt(Left(tXData21, 2)), True)
        Else
            Add_Bar_Label_2(Left_Support_X - SYS_Break_At_Lenght - Fr, Y_Bottom_R - TextH + SYS_Bar_Ao1, Mat_Bang_Dam.Maths.ToInt(Mid(tXData21, 5), 0), CInt(Mid(tXData21, 3, 2)), CInt(Left(tXData21, 2)), Mat_Bang_Dam.Maths.ToInt(Mid(tXData22, 5), 0), CInt(Mid(tXData22, 3, 2)), CInt(Left(tXData22, 2)), True)
        End If
        Add_Line(Left_Support_X - SYS_Break_At_Lenght, Y_Bottom_R + SYS_Bar_Ao1, Left_Support_X - SYS_Break_At_Lenght - Fr, Y_Bottom_R - TextH + SYS_Bar_Ao1, LA_KHAC)
        If Has_K2 Then
            Add_Bar_Label(Left_Support_X - SYS_Break_At_Lenght - Fr, Y_Bottom_R + TextH + SYS_Bar_Ao1 * 2, Mat_Bang_Dam.Maths.ToInt(Mid(tXData23, 5), 0), CInt(Mid(tXData23, 3, 2)), CInt(Left(tXData23, 2)), True)
            Add_Line(Left_Support_X - SYS_Break_At_Lenght, Y_Bottom_R + SYS_Bar_Ao1 * 2, Left_Support_X - SYS_Break_At_Lenght - Fr, Y_Bottom_R + TextH + SYS_Bar_Ao1 * 2, LA_KHAC)
        End If

    End Sub

    ''' <summary>
    ''' Right cut at an arbitrary X between axes, used for an even axis count. Dimensions lying
    ''' wholly beyond X are deleted and those straddling it are clipped. The Y range comes from
    ''' lines crossing X rather than from a support border.
    ''' </summary>
    Public Sub BB_BreakAt_Right_by_X(ByVal acSSet_DEST As ArrayList, ByVal X As Decimal)
        ''DELETE ALL OBJECT IN THE RIGHT X
        BB_Delete_Dim_Right_by_X_2(acSSet_DEST, X)
        BB_Delete_Line_Right_by_X(acSSet_DEST, X)
        BB_Delete_SLine_Right_by_X(acSSet_DEST, X)
        BB_Delete_Polyline_Right_by_X(acSSet_DEST, X)
        BB_Delete_Text_Right_by_X(acSSet_DEST, X)
        BB_Delete_Circle_Right_by_X(acSSet_DEST, X)
        BB_Delete_Block_Right_by_X(acSSet_DEST, X)
        BB_Delete_Arc_Right_by_X(acSSet_DEST, X)
        ' Clipping runs after deletion, so only rotated dimensions that start left of X and end
        ' right of it are shortened.
        BB_Trim_Dim_Right_by_X(acSSet_DEST, X)
        BB_Trim_Line_Right_by_X(acSSet_DEST, X)

        Dim Y_Bottom, Y_Top As Decimal
        ' Here X normally lies mid-span where no line starts, so the range of lines crossing X is
        ' used.
        BB_Get_Span_Border_Y_by_X(acSSet_DEST, X, Y_Bottom, Y_Top)
        Add_BreakLineY(X + SYS_Break_At_Lenght, Y_Bottom, Y_Top)
        'Add right Section Label
        Dim tXData11, tXData12 As String
        Dim tXData13, tXData21, tXData22, tXData23 As String
        Dim Has_M1, Has_K1, Has_M2, Has_K2 As Boolean
        BB_Get_XData_Right(acSSet_DEST, X + SYS_Break_At_Lenght, tXData11, tXData12, Has_M1, tXData13, Has_K1, tXData21, tXData22, Has_M2, tXData23, Has_K2)
        Dim TextH = CDec(1.6 * SYS_D_TextH_SM)
        Dim Fr = CDec(0.5 * TextH)
        If Has_M1 = False Then
            Add_Bar_Label(X + SYS_Break_At_Lenght + Fr, Y_Top + TextH - SYS_Bar_Ao1, Mat_Bang_Dam.Maths.ToInt(Mid(tXData11, 5), 0), CInt(Mid(tXData11, 3, 2)), CInt(Left(tXData11, 2)), False)
        Else
            Add_Bar_Label_2(X + SYS_Break_At_Lenght + Fr, Y_Top + TextH - SYS_Bar_Ao1, Mat_Bang_Dam.Maths.ToInt(Mid(tXData11, 5), 0), CInt(Mid(tXData11, 3, 2)), CInt(Left(tXData11, 2)), Mat_Bang_Dam.Maths.ToInt(Mid(tXData12, 5), 0), CInt(Mid(tXData12, 3, 2)), CInt(Left(tXData12, 2)), False)
        End If

        Add_Line(X + SYS_Break_At_Lenght, Y_Top - SYS_Bar_Ao1, X + SYS_Break_At_Lenght + Fr, Y_Top + TextH - SYS_Bar_Ao1, LA_KHAC)
        If Has_K1 Then
            Add_Bar_Label(X + SYS_Break_At_Lenght + Fr, Y_Top - TextH - 2D * SYS_Bar_Ao1, Mat_Bang_Dam.Maths.ToInt(Mid(tXData13, 5), 0), CInt(Mid(tXData13, 3, 2)), CInt(Left(tXData13, 2)), False)
            Add_Line(X + SYS_Break_At_Lenght, Y_Top - 2D * SYS_Bar_Ao1, X + SYS_Break_At_Lenght + Fr, Y_Top - TextH - 2D * SYS_Bar_Ao1, LA_KHAC)
        End If

        If Has_M2 = False Then
            Add_Bar_Label(X + SYS_Break_At_Lenght + Fr, Y_Bottom - TextH + SYS_Bar_Ao1, Mat_Bang_Dam.Maths.ToInt(Mid(tXData21, 5), 0), CInt(Mid(tXData21, 3, 2)), CInt(Left(tXData21, 2)), False)
        Else
            Add_Bar_Label_2(X + SYS_Break_At_Lenght + Fr, Y_Bottom - TextH + SYS_Bar_Ao1, Mat_Bang_Dam.Maths.ToInt(Mid(tXData21, 5), 0), CInt(Mid(tXData21, 3, 2)), CInt(Left(tXData21, 2)), Mat_Bang_Dam.Maths.ToInt(Mid(tXData22, 5), 0), CInt(Mid(tXData22, 3, 2)), CInt(Left(tXData22, 2)), False)
        End If

        Add_Line(X + SYS_Break_At_Lenght, Y_Bottom + SYS_Bar_Ao1, X + SYS_Break_At_Lenght + Fr, Y_Bottom - TextH + SYS_Bar_Ao1, LA_KHAC)


        If Has_K2 Then
            Add_Bar_Label(X + SYS_Break_At_Lenght + Fr, Y_Bottom + TextH + SYS_Bar_Ao1 * 2, Mat_Bang_Dam.Maths.ToInt(Mid(tXData23, 5), 0), CInt(Mid(tXData23, 3, 2)), CInt(Left(tXData23, 2)), False)
            Add_Line(X + SYS_Break_At_Lenght, Y_Bottom + SYS_Bar_Ao1 * 2, X + SYS_Break_At_Lenght + Fr, Y_Bottom + TextH + SYS_Bar_Ao1 * 2, LA_KHAC)
        End If

        'Add OutSide Dimension Y
        Dim Top_EL As Decimal
        ' The elevation is taken at the top edge of the span at X, as found by
        ' BB_Get_XData_Elevation_by_X.
        BB_Get_XData_Elevation_by_X(acSSet_DEST, X, Top_EL)
        Add_DimY(X + SYS_Break_At_Lenght + 6.4 * SYS_D_TextH_SM, Y_Bottom, Y_Top, SYS_D_DimFoot2)
        Add_CosCD(X + SYS_Break_At_Lenght + 6.4 * SYS_D_TextH_SM + 0.64 * SYS_D_TextH_SM + SYS_D_DimFoot2, Y_Top, Top_EL)

        'Add Mirror symbol at right X, outside Dim Y
        Dim X_L = BB_Get_Axis_Line_X_by_SupID(acSSet_DEST, 1)
        Dim Y_Bottom_L, Y_Top_L As Decimal
        ' The mirror axis spans the same Y range as the leftmost surviving axis, and the symbol
        ' sits SYS_D_DimFoot2 above its top.
        BB_Get_Axis_Y_by_X(acSSet_DEST, X_L, Y_Bottom_L, Y_Top_L)
        Add_Line(X, Y_Bottom_L, X, Y_Top_L, LA_TRUC)
        Add_Mirror_Symbol(X, Y_Top_L + SYS_D_DimFoot2)
    End Sub

    ''' <summary>
    ''' Copies the source entities into model space, moved by the vector from tPoint1 to tPoint2,
    ''' and returns the clones as Entity objects in acSSet_DEST. The list is cleared first so it
    ''' holds only this copy, and the break routines then edit the clones without touching the
    ''' source.
    ''' </summary>
    Public Sub BB_Copy_Objects(ByVal acSSet_Source As SelectionSet, ByRef acSSet_DEST As ArrayList, ByVal tPoint1 As Point3d, ByVal tPoint2 As Point3d)

        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        acSSet_DEST.Clear()
        ' Start a transaction
        Using acTrans As Transaction = db.TransactionManager.StartTransaction()

            ' Open the Block table record for read
            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans.GetObject(db.BlockTableId,
                                            OpenMode.ForRead)
            ' Open the Block table record Model space for write
            Dim acBlkTblRec As BlockTableRecord
            acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace),
                                            OpenMode.ForWrite)

            For Each acSSObj As SelectedObject In acSSet_Source

                ' Open the selected object for read
                Dim acEnt As Entity = acTrans.GetObject(acSSObj.ObjectId,
                                                        OpenMode.ForRead)

                ' Clone the selected object for copy
                Dim CloneEnt As Entity = acEnt.Clone()

                ' The same displacement is built again on each pass. For example, tPoint1 (0,0)
                ' and tPoint2 (0,-5000) place each copy 5000 lower.
                Dim vect As Vector3d = tPoint1.GetVectorTo(tPoint2)

                'Copy Object
                CloneEnt.TransformBy(Matrix3d.Displacement(vect))
                ' Add the new object to the model space
                acBlkTblRec.AppendEntity(CloneEnt)

                ' Add the new object to the transaction
                acTrans.AddNewlyCreatedDBObject(CloneEnt, True)

                ' The list stores the Entity itself, and later routines read its ObjectId
                ' late-bound.
                acSSet_DEST.Add(CloneEnt)
            Next

            ' Save the new object to the database
            acTrans.Commit()
        End Using

    End Sub

    ''' <summary>
    ''' Like BB_Copy_Objects, but curves that carry the beam's xdata (SYS_XData_App) or lie on LA_DUT are
    ''' exploded into pieces. LA_DUT entities that carry MIVELIA.HK3.TTH xdata are not copied at all.
    ''' </summary>
    Public Sub BB_Copy_Objects_AndExplode_Steel(ByVal acSSet_Source As SelectionSet, ByRef acSSet_DEST As ArrayList, ByVal tPoint1 As Point3d, ByVal tPoint2 As Point3d)

        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        acSSet_DEST.Clear()
        ' Start a transaction
        Using acTrans As Transaction = db.TransactionManager.StartTransaction()

            ' Open the Block table record for read
            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans.GetObject(db.BlockTableId,
                                            OpenMode.ForRead)
            ' Open the Block table record Model space for write
            Dim acBlkTblRec As BlockTableRecord
            acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace),
                                            OpenMode.ForWrite)

            For Each acSSObj As SelectedObject In acSSet_Source

                ' Open the selected object for read
                Dim acEnt As Entity = acTrans.GetObject(acSSObj.ObjectId,
                                                        OpenMode.ForRead)

                If mdl_MongDonNew.Eq(acEnt.Layer, LA_DUT) AndAlso acEnt.GetXDataForApplication("MIVELIA.HK3.TTH") IsNot Nothing Then
                    Continue For
                End If
                ' Clone the selected object for copy
                Dim CloneEnt1 As Entity = acEnt.Clone()

                ' The displacement is applied to the clone before exploding, so the pieces are
                ' already in their final place.
                Dim vect1 As Vector3d = tPoint1.GetVectorTo(tPoint2)

                'Copy Object
                CloneEnt1.TransformBy(Matrix3d.Displacement(vect1))
                'Explode Object
                Try

                    ' The xdata is read from the source entity, not from the clone.
                    Dim resBuf1 As ResultBuffer = acEnt.GetXDataForApplication(SYS_XData_App)

                    'B2------------------------------
                    If resBuf1 Is Nothing = False OrElse mdl_MongDonNew.Eq(acEnt.Layer, LA_DUT) Then
                        Dim Line = TryCast(CloneEnt1, Line) : Dim Curve = TryCast(CloneEnt1, Curve)
                        If Line Is Nothing AndAlso Curve Is Nothing = False Then
                            Dim objs As New DBObjectCollection
                            Curve.Explode(objs)
                            For Each ent1 As Object In objs
                                Dim ent2 = TryCast(ent1, Curve)
                                ' Pieces whose Curves.Length is 1.0 or less are dropped. Pieces
                                ' longer than 100.0 get the source's xdata for SYS_XData_App, and
                                ' shorter ones are added without it.
                                If ent2 Is Nothing = False AndAlso Curves.Length(ent2) > 1.0 Then
                                    If ent2 Is Nothing = False AndAlso Curves.Length(ent2) > 100.0 Then
                                        ent2.XData = acEnt.GetXDataForApplication(SYS_XData_App)
                                    End If
                                    ' In developer mode, each piece gets color index 30.
                                    If EDs.isDeveloper Then ent2.ColorIndex = 30
                                    acBlkTblRec.AppendEntity(ent2)
                                    ' Add the new object to the transaction
                                    acTrans.AddNewlyCreatedDBObject(ent2, True)

                                    acSSet_DEST.Add(ent2)
                                End If
                            Next
                            ' Continue For skips appending the clone itself, so only the pieces
                            ' enter model space and the list.
                            Continue For
                        End If
                    End If
                Catch ex As Exception
                    ' On an error, the exception text goes to the editor and execution falls
                    ' through to add the whole clone; pieces appended before the error stay as
                    ' well.
                    EDs.WriteLine(ex.ToString, "")
                End Try

                ' Add the new object to the model space
                acBlkTblRec.AppendEntity(CloneEnt1)

                ' Add the new object to the transaction
                acTrans.AddNewlyCreatedDBObject(CloneEnt1, True)

                acSSet_DEST.Add(CloneEnt1)
            Next

            ' Save the new object to the database
            acTrans.Commit()
        End Using

    End Sub

    ''' <summary>
    ''' Erases aligned and rotated dimensions with either extension point beyond X + SYS_Bar_Ao1 /
    ''' 2. They are also removed from the list, because later helpers scan the same list.
    ''' </summary>
    Public Sub BB_Delete_Dim_Right_by_X(ByRef acSSet As ArrayList, ByVal X As Decimal)
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database

        ' Start a transaction
        Using acTrans As Transaction = db.TransactionManager.StartTransaction()
LT:
            ' After each removal, GoTo LT restarts the For from 0. The upper bound was fixed at
            ' entry and indices shift after RemoveAt, so the rescan repeats until a full pass
            ' erases nothing.
            For i = 0 To acSSet.Count - 1

                Dim acSSObj = acSSet(i)
                If IsDBNull(acSSObj) = False Then
                    ' Open the selected object for write
                    Dim oId As ObjectId = acSSObj.ObjectId
                    ' Each object is opened for write even when nothing is erased; the transaction
                    ' holds it until commit.
                    Dim acEnt = DirectCast(acTrans.GetObject(oId, OpenMode.ForWrite), Entity)

                    If acEnt.GetType.Name = "AlignedDimension" Then
                        Dim Line = DirectCast(acEnt, AlignedDimension)
                        ' Or means that a dimension merely reaching past the cut is removed whole.
                        ' With X 6000 and SYS_Bar_Ao1 50, points at 5000 and 6100 pass 6025, so
                        ' the dimension goes.
                        If Line.XLine1Point.X > X + SYS_Bar_Ao1 / 2 Or Line.XLine2Point.X > X + SYS_Bar_Ao1 / 2 Then
                            Line.Erase(True)
                            acSSet.RemoveAt(i)
                            GoTo LT
                        End If
                    End If

                    If acEnt.GetType.Name = "RotatedDimension" Then
                        Dim Line = DirectCast(acEnt, RotatedDimension)
                        If Line.XLine1Point.X > X + SYS_Bar_Ao1 / 2 Or Line.XLine2Point.X > X + SYS_Bar_Ao1 / 2 Then
                            Line.Erase(True)
                            acSSet.RemoveAt(i)
                            GoTo LT
                        End If
                    End If

                End If

            Next
            ' Save the new object to the database
            acTrans.Commit()
        End Using

    End Sub

    ''' <summary>
    ''' Stricter version for the mid-span cut: both extension points must lie beyond X + SYS_Bar_Ao1
    ''' / 2. Dimensions crossing the cut survive, for BB_Trim_Dim_Right_by_X to shorten.
    ''' </summary>
    Public Sub BB_Delete_Dim_Right_by_X_2(ByRef acSSet As ArrayList, ByVal X As Decimal)
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database

        ' Start a transaction
        Using acTrans As Transaction = db.TransactionManager.StartTransaction()
LT:
            For i = 0 To acSSet.Count - 1

                Dim acSSObj = acSSet(i)
                If IsDBNull(acSSObj) = False Then
                    ' Open the selected object for write
                    Dim oId As ObjectId = acSSObj.ObjectId
                    Dim acEnt = DirectCast(acTrans.GetObject(oId, OpenMode.ForWrite), Entity)

                    If acEnt.GetType.Name = "AlignedDimension" Then
                        Dim Line = DirectCast(acEnt, AlignedDimension)
                        ' With X 6000 and SYS_Bar_Ao1 50, points 5000 and 6100 keep the dimension,
                        ' while 6100 and 7000 erase it.
                        If (Line.XLine1Point.X > X + SYS_Bar_Ao1 / 2 And Line.XLine2Point.X > X + SYS_Bar_Ao1 / 2) Then
                            Line.Erase(True)
                            acSSet.RemoveAt(i)
                            GoTo LT
                        End If
                    End If

                    If acEnt.GetType.Name = "RotatedDimension" Then
                        Dim Line = DirectCast(acEnt, RotatedDimension)
                        If (Line.XLine1Point.X > X + SYS_Bar_Ao1 / 2 And Line.XLine2Point.X > X + SYS_Bar_Ao1 / 2) Then
                            Line.Erase(True)
                            acSSet.RemoveAt(i)
                            GoTo LT
                        End If
                    End If

                End If

            Next
            ' Save the new object to the database
            acTrans.Commit()
        End Using

    End Sub

    ''' <summary>
    ''' Left-side counterpart: it erases dimensions with either extension point before X -
    ''' SYS_Bar_Ao1 / 2.
    ''' </summary>
    Public Sub BB_Delete_Dim_Left_by_X(ByRef acSSet As ArrayList, ByVal X As Decimal)
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database

        ' Start a transaction
        Using acTrans As Transaction = db.TransactionManager.StartTransaction()
LT:
            For i = 0 To acSSet.Count - 1

                Dim acSSObj = acSSet(i)
                If IsDBNull(acSSObj) = False Then
                    ' Open the selected object for write
                    Dim oId As ObjectId = acSSObj.ObjectId
                    Dim acEnt = DirectCast(acTrans.GetObject(oId, OpenMode.ForWrite), Entity)

                    If acEnt.GetType.Name = "AlignedDimension" Then
                        Dim Line = DirectCast(acEnt, AlignedDimension)
                        If Line.XLine1Point.X < X - SYS_Bar_Ao1 / 2 Or Line.XLine2Point.X < X - SYS_Bar_Ao1 / 2 Then
                            Line.Erase(True)
                            acSSet.RemoveAt(i)
                            GoTo LT
                        End If
                    End If

                    If acEnt.GetType.Name = "RotatedDimension" Then
                        Dim Line = DirectCast(acEnt, RotatedDimension)
                        If Line.XLine1Point.X < X - SYS_Bar_Ao1 / 2 Or Line.XLine2Point.X < X - SYS_Bar_Ao1 / 2 Then
                            Line.Erase(True)
                            acSSet.RemoveAt(i)
                            GoTo LT
                        End If
                    End If

                End If

            Next
            ' Save the new object to the database
            acTrans.Commit()
        End Using


    End Sub

    ''' <summary>
    ''' Erases Lines on any layer lying wholly right of X + SYS_Bar_Ao1 / 2. Lines touching or
    ''' crossing that band stay, for the trim step.
    ''' </summary>
    Public Sub BB_Delete_Line_Right_by_X(ByRef acSSet As ArrayList, ByVal X As Decimal)
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database

        ' Start a transaction
        Using acTrans As Transaction = db.TransactionManager.StartTransaction()
LT:
            For i = 0 To acSSet.Count - 1

                Dim acSSObj = acSSet(i)
                If IsDBNull(acSSObj) = False Then
                    ' Open the selected object for write
                    Dim oId As ObjectId = acSSObj.ObjectId
                    Dim acEnt = DirectCast(acTrans.GetObject(oId, OpenMode.ForWrite), Entity)

                    If acEnt.GetType.Name = "Line" Then
                        Dim Line = DirectCast(acEnt, Line)
                        ' Both ends must pass. With X 6000 and SYS_Bar_Ao1 50, a line from 6030 to
                        ' 9000 goes and one from 6000 to 9000 stays.
                        If Line.StartPoint.X > X + SYS_Bar_Ao1 / 2 And Line.EndPoint.X > X + SYS_Bar_Ao1 / 2 Then
                            Line.Erase(True)
                            acSSet.RemoveAt(i)
                            GoTo LT
                        End If
                    End If
                End If


            Next
            ' Save the new object to the database
            acTrans.Commit()
        End Using


    End Sub

    ''' <summary>
    ''' Counterpart of the right-side line deletion; it keeps lines with either end at or right of X
    ''' - SYS_Bar_Ao1 / 2.
    ''' </summary>
    Public Sub BB_Delete_Line_Left_by_X(ByRef acSSet As ArrayList, ByVal X As Decimal)
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database

        ' Start a transaction
        Using acTrans As Transaction = db.TransactionManager.StartTransaction()
LT:
            For i = 0 To acSSet.Count - 1

                Dim acSSObj = acSSet(i)
                If IsDBNull(acSSObj) = False Then
                    ' Open the selected object for write
                    Dim oId As ObjectId = acSSObj.ObjectId
                    Dim acEnt = DirectCast(acTrans.GetObject(oId, OpenMode.ForWrite), Entity)

                    If acEnt.GetType.Name = "Line" Then
                        Dim Line = DirectCast(acEnt, Line)
                        If Line.StartPoint.X < X - SYS_Bar_Ao1 / 2 And Line.EndPoint.X < X - SYS_Bar_Ao1 / 2 Then
                            Line.Erase(True)
                            acSSet.RemoveAt(i)
                            GoTo LT
                        End If
                    End If
                End If


            Next
            ' Save the new object to the database
            acTrans.Commit()
        End Using


    End Sub

    ''' <summary>
    ''' Extra pass for LA_TC bars. The threshold is X - SYS_Bar_Ao1 / 2, on the near side of the
    ''' cut, so a non-vertical bar starting right at the support is erased entirely even though the
    ''' general line pass kept it. Vertical LA_TC lines are excluded by the test that start X
    ''' differs from end X.
    ''' </summary>
    Public Sub BB_Delete_SLine_Right_by_X(ByRef acSSet As ArrayList, ByVal X As Decimal)
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database

        ' Start a transaction
        Using acTrans As Transaction = db.TransactionManager.StartTransaction()
LT:
            For i = 0 To acSSet.Count - 1

                Dim acSSObj = acSSet(i)
                If IsDBNull(acSSObj) = False Then
                    ' Open the selected object for write
                    Dim oId As ObjectId = acSSObj.ObjectId
                    Dim acEnt = DirectCast(acTrans.GetObject(oId, OpenMode.ForWrite), Entity)

                    If acEnt.GetType.Name = "Line" Then
                        Dim Line = DirectCast(acEnt, Line)
                        ' With X 6000 and SYS_Bar_Ao1 50, a bar from 6000 to 9000 is beyond 5975
                        ' at both ends and is erased; one from 4000 to 9000 remains and is trimmed
                        ' later.
                        If Line.StartPoint.X > X - SYS_Bar_Ao1 / 2 And Line.EndPoint.X > X - SYS_Bar_Ao1 / 2 _
                            And Line.Layer = LA_TC And Not Line.StartPoint.X = Line.EndPoint.X Then
                            Line.Erase(True)
                            acSSet.RemoveAt(i)
                            GoTo LT
                        End If
                    End If

                End If

            Next
            ' Save the new object to the database
            acTrans.Commit()
        End Using


    End Sub

    ''' <summary>
    ''' Left-side bar pass: non-vertical LA_TC lines with both ends below X + SYS_Bar_Ao1 / 2 are
    ''' erased, including bars ending right at the support.
    ''' </summary>
    Public Sub BB_Delete_SLine_Left_by_X(ByRef acSSet As ArrayList, ByVal X As Decimal)
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database

        ' Start a transaction
        Using acTrans As Transaction = db.TransactionManager.StartTransaction()
LT:
            For i = 0 To acSSet.Count - 1

                Dim acSSObj = acSSet(i)
                If IsDBNull(acSSObj) = False Then
                    ' Open the selected object for write
                    Dim oId As ObjectId = acSSObj.ObjectId
                    Dim acEnt = DirectCast(acTrans.GetObject(oId, OpenMode.ForWrite), Entity)

                    If acEnt.GetType.Name = "Line" Then
                        Dim Line = DirectCast(acEnt, Line)
                        If Line.StartPoint.X < X + SYS_Bar_Ao1 / 2 And Line.EndPoint.X < X + SYS_Bar_Ao1 / 2 _
                            And Line.Layer = LA_TC And Not Line.StartPoint.X = Line.EndPoint.X Then
                            Line.Erase(True)
                            acSSet.RemoveAt(i)
                            GoTo LT
                        End If
                    End If

                End If

            Next
            ' Save the new object to the database
            acTrans.Commit()
        End Using


    End Sub

    ''' <summary>
    ''' Erases polylines whose start point lies more than 150 drawing units right of X; the end
    ''' point is not examined.
    ''' </summary>
    Public Sub BB_Delete_Polyline_Right_by_X(ByRef acSSet As ArrayList, ByVal X As Decimal)
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database

        ' Start a transaction
        Using acTrans As Transaction = db.TransactionManager.StartTransaction()
LT:
            For i = 0 To acSSet.Count - 1

                Dim acSSObj = acSSet(i)
                If IsDBNull(acSSObj) = False Then
                    ' Open the selected object for write
                    Dim oId As ObjectId = acSSObj.ObjectId
                    Dim acEnt = DirectCast(acTrans.GetObject(oId, OpenMode.ForWrite), Entity)

                    If acEnt.GetType.Name = "Polyline" Then
                        Dim Line = DirectCast(acEnt, Polyline)
                        If Line.StartPoint.X > X + 150 Then
                            Line.Erase(True)
                            acSSet.RemoveAt(i)
                            GoTo LT
                        End If
                    End If
                End If


            Next
            ' Save the new object to the database
            acTrans.Commit()
        End Using


    End Sub

    ''' <summary>
    ''' Erases polylines whose start point lies more than 150 drawing units left of X; the end point
    ''' is not examined.
    ''' </summary>
    Public Sub BB_Delete_Polyline_Left_by_X(ByRef acSSet As ArrayList, ByVal X As Decimal)
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database

        ' Start a transaction
        Using acTrans As Transaction = db.TransactionManager.StartTransaction()
LT:
            For i = 0 To acSSet.Count - 1

                Dim acSSObj = acSSet(i)
                If IsDBNull(acSSObj) = False Then
                    ' Open the selected object for write
                    Dim oId As ObjectId = acSSObj.ObjectId
                    Dim acEnt = DirectCast(acTrans.GetObject(oId, OpenMode.ForWrite), Entity)

                    If acEnt.GetType.Name = "Polyline" Then
                        Dim Line = DirectCast(acEnt, Polyline)
                        If Line.StartPoint.X < X - 150 Then
                            Line.Erase(True)
                            acSSet.RemoveAt(i)
                            GoTo LT
                        End If
                    End If
                End If


            Next
            ' Save the new object to the database
            acTrans.Commit()
        End Using


    End Sub


    ''' <summary>
    ''' Erases single-line text whose insertion position is right of X, with no tolerance band, so
    ''' text exactly at X stays.
    ''' </summary>
    Public Sub BB_Delete_Text_Right_by_X(ByRef acSSet As ArrayList, ByVal X As Decimal)
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database

        ' Start a transaction
        Using acTrans As Transaction = db.TransactionManager.StartTransaction()
LT:
            For i = 0 To acSSet.Count - 1

                Dim acSSObj = acSSet(i)
                If IsDBNull(acSSObj) = False Then
                    ' Open the selected object for write
                    Dim oId As ObjectId = acSSObj.ObjectId
                    Dim acEnt = DirectCast(acTrans.GetObject(oId, OpenMode.ForWrite), Entity)

                    If acEnt.GetType.Name = "DBText" Then
                        Dim Line = DirectCast(acEnt, DBText)
                        If Line.Position.X > X Then
                            Line.Erase(True)
                            acSSet.RemoveAt(i)
                            GoTo LT
                        End If
                    End If
                End If


            Next
            ' Save the new object to the database
            acTrans.Commit()
        End Using


    End Sub

    ''' <summary>
    ''' Erases single-line text whose insertion position is left of X; text exactly at X stays.
    ''' </summary>
    Public Sub BB_Delete_Text_Left_by_X(ByRef acSSet As ArrayList, ByVal X As Decimal)
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database

        ' Start a transaction
        Using acTrans As Transaction = db.TransactionManager.StartTransaction()
LT:
            For i = 0 To acSSet.Count - 1

                Dim acSSObj = acSSet(i)
                If IsDBNull(acSSObj) = False Then
                    ' Open the selected object for write
                    Dim oId As ObjectId = acSSObj.ObjectId
                    Dim acEnt = DirectCast(acTrans.GetObject(oId, OpenMode.ForWrite), Entity)

                    If acEnt.GetType.Name = "DBText" Then
                        Dim Line = DirectCast(acEnt, DBText)
                        If Line.Position.X < X Then
                            Line.Erase(True)
                            acSSet.RemoveAt(i)
                            GoTo LT
                        End If
                    End If
                End If


            Next
            ' Save the new object to the database
            acTrans.Commit()
        End Using

    End Sub

    ''' <summary>
    ''' Circles are judged by their StartPoint X, compared with X directly and without a tolerance.
    ''' </summary>
    Public Sub BB_Delete_Circle_Right_by_X(ByRef acSSet As ArrayList, ByVal X As Decimal)
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database

        ' Start a transaction
        Using acTrans As Transaction = db.TransactionManager.StartTransaction()
LT:
            For i = 0 To acSSet.Count - 1

                Dim acSSObj = acSSet(i)
                If IsDBNull(acSSObj) = False Then
                    ' Open the selected object for write
                    Dim oId As ObjectId = acSSObj.ObjectId
                    Dim acEnt = DirectCast(acTrans.GetObject(oId, OpenMode.ForWrite), Entity)

                    If acEnt.GetType.Name = "Circle" Then
                        Dim Line = DirectCast(acEnt, Circle)
                        If Line.StartPoint.X > X Then
                            Line.Erase(True)
                            acSSet.RemoveAt(i)
                            GoTo LT
                        End If
                    End If
                End If


            Next
            ' Save the new object to the database
            acTrans.Commit()
        End Using


    End Sub

    ''' <summary>
    ''' Left-side circle pass, using the same StartPoint test.
    ''' </summary>
    Public Sub BB_Delete_Circle_Left_by_X(ByRef acSSet As ArrayList, ByVal X As Decimal)
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database

        ' Start a transaction
        Using acTrans As Transaction = db.TransactionManager.StartTransaction()
LT:
            For i = 0 To acSSet.Count - 1

                Dim acSSObj = acSSet(i)
                If IsDBNull(acSSObj) = False Then
                    ' Open the selected object for write
                    Dim oId As ObjectId = acSSObj.ObjectId
                    Dim acEnt = DirectCast(acTrans.GetObject(oId, OpenMode.ForWrite), Entity)

                    If acEnt.GetType.Name = "Circle" Then
                        Dim Line = DirectCast(acEnt, Circle)
                        If Line.StartPoint.X < X Then
                            Line.Erase(True)
                            acSSet.RemoveAt(i)
                            GoTo LT
                        End If
                    End If
                End If


            Next
            ' Save the new object to the database
            acTrans.Commit()
        End Using


    End Sub

    ''' <summary>
    ''' Block references are judged by their insertion point X alone.
    ''' </summary>
    Public Sub BB_Delete_Block_Right_by_X(ByRef acSSet As ArrayList, ByVal X As Decimal)
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database

        ' Start a transaction
        Using acTrans As Transaction = db.TransactionManager.StartTransaction()
LT:
            For i = 0 To acSSet.Count - 1

                Dim acSSObj = acSSet(i)
                If IsDBNull(acSSObj) = False Then
                    ' Open the selected object for write
                    Dim oId As ObjectId = acSSObj.ObjectId
                    Dim acEnt = DirectCast(acTrans.GetObject(oId, OpenMode.ForWrite), Entity)

                    If acEnt.GetType.Name = "BlockReference" Then
                        Dim Line = DirectCast(acEnt, BlockReference)
                        If Line.Position.X > X Then
                            Line.Erase(True)
                            acSSet.RemoveAt(i)
                            GoTo LT
                        End If
                    End If
                End If


            Next
            ' Save the new object to the database
            acTrans.Commit()
        End Using

    End Sub

    ''' <summary>
    ''' Left-side block pass, using the insertion point.
    ''' </summary>
    Public Sub BB_Delete_Block_Left_by_X(ByRef acSSet As ArrayList, ByVal X As Decimal)
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database

        ' Start a transaction
        Using acTrans As Transaction = db.TransactionManager.StartTransaction()
LT:
            For i = 0 To acSSet.Count - 1

                Dim acSSObj = acSSet(i)
                If IsDBNull(acSSObj) = False Then
                    ' Open the selected object for write
                    Dim oId As ObjectId = acSSObj.ObjectId
                    Dim acEnt = DirectCast(acTrans.GetObject(oId, OpenMode.ForWrite), Entity)

                    If acEnt.GetType.Name = "BlockReference" Then
                        Dim Line = DirectCast(acEnt, BlockReference)
                        If Line.Position.X < X Then
                            Line.Erase(True)
                            acSSet.RemoveAt(i)
                            GoTo LT
                        End If
                    End If
                End If


            Next
            ' Save the new object to the database
            acTrans.Commit()
        End Using

    End Sub

    ''' <summary>
    ''' Arcs are judged only by their start point, so an arc crossing X is kept or erased according
    ''' to the direction in which it runs.
    ''' </summary>
    Public Sub BB_Delete_Arc_Right_by_X(ByRef acSSet As ArrayList, ByVal X As Decimal)
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database

        ' Start a transaction
        Using acTrans As Transaction = db.TransactionManager.StartTransaction()
LT:
            For i = 0 To acSSet.Count - 1

                Dim acSSObj = acSSet(i)
                If IsDBNull(acSSObj) = False Then

                    ' Open the selected object for write
                    Dim oId As ObjectId = acSSObj.ObjectId
                    Dim acEnt = DirectCast(acTrans.GetObject(oId, OpenMode.ForWrite), Entity)

                    If acEnt.GetType.Name = "Arc" Then
                        Dim Line = DirectCast(acEnt, Arc)
                        If Line.StartPoint.X > X Then
                            Line.Erase(True)
                            acSSet.RemoveAt(i)
                            GoTo LT
                        End If
                    End If
                End If


            Next
            ' Save the new object to the database
            acTrans.Commit()
        End Using


    End Sub

    ''' <summary>
    ''' Left-side arc pass, again by start point only.
    ''' </summary>
    Public Sub BB_Delete_Arc_Left_by_X(ByRef acSSet As ArrayList, ByVal X As Decimal)
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database

        ' Start a transaction
        Using acTrans As Transaction = db.TransactionManager.StartTransaction()
LT:
            For i = 0 To acSSet.Count - 1

                Dim acSSObj = acSSet(i)
                If IsDBNull(acSSObj) = False Then
                    ' Open the selected object for write
                    Dim oId As ObjectId = acSSObj.ObjectId
                    Dim acEnt = DirectCast(acTrans.GetObject(oId, OpenMode.ForWrite), Entity)

                    If acEnt.GetType.Name = "Arc" Then
                        Dim Line = DirectCast(acEnt, Arc)
                        If Line.StartPoint.X < X Then
                            Line.Erase(True)
                            acSSet.RemoveAt(i)
                            GoTo LT
                        End If
                    End If
                End If


            Next
            ' Save the new object to the database
            acTrans.Commit()
        End Using


    End Sub

    ''' <summary>
    ''' Shortens rotated dimensions that straddle X by moving their second extension point to X.
    ''' Dimensions with the first point at or beyond X, or the second at or before it, are left as
    ''' they are, and aligned dimensions are not touched.
    ''' </summary>
    Public Sub BB_Trim_Dim_Right_by_X(ByRef acSSet As ArrayList, ByVal X As Decimal)
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database

        ' Start a transaction
        Using acTrans As Transaction = db.TransactionManager.StartTransaction()
            For i = 0 To acSSet.Count - 1

                Dim acSSObj = acSSet(i)
                If IsDBNull(acSSObj) = False Then
                    ' Open the selected object for write
                    Dim oId As ObjectId = acSSObj.ObjectId
                    Dim acEnt = DirectCast(acTrans.GetObject(oId, OpenMode.ForWrite), Entity)

                    If acEnt.GetType.Name = "RotatedDimension" Then
                        Dim Line = DirectCast(acEnt, RotatedDimension)
                        If Line.XLine1Point.X < X And Line.XLine2Point.X > X Then
                            Line.XLine2Point = New Point3d(X, Line.XLine2Point.Y, Line.XLine2Point.Z)
                        End If
                    End If
                End If


            Next
            ' Save the new object to the database
            acTrans.Commit()
        End Using


    End Sub

    ''' <summary>
    ''' Cuts horizontal Lines that cross X so that they end at X + SYS_Break_At_Lenght, handling
    ''' both drawing directions. A line counts as horizontal when Maths.Eq with 0.1 accepts its two
    ''' end Ys.
    ''' </summary>
    Public Sub BB_Trim_Line_Right_by_X(ByRef acSSet As ArrayList, ByVal X As Decimal)
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database

        ' Start a transaction
        Using acTrans As Transaction = db.TransactionManager.StartTransaction()
            For i = 0 To acSSet.Count - 1

                Dim acSSObj = acSSet(i)
                If IsDBNull(acSSObj) = False Then
                    ' Open the selected object for write
                    Dim oId As ObjectId = acSSObj.ObjectId
                    Dim acEnt = DirectCast(acTrans.GetObject(oId, OpenMode.ForWrite), Entity)

                    If acEnt.GetType.Name = "Line" Then
                        Dim Line = DirectCast(acEnt, Line)
                        ' Left-to-right case: the start is at or before X + SYS_Bar_Ao1 / 2 and
                        ' the end is past X. With X 6000 and SYS_Break_At_Lenght 300, a line from
                        ' 4000 to 9000 becomes 4000 to 6300.
                        If Line.StartPoint.X < X + SYS_Bar_Ao1 / 2 And Line.EndPoint.X > X And Maths.Eq(Line.StartPoint.Y, Line.EndPoint.Y, 0.1) Then
                            Line.EndPoint = New Point3d(X + SYS_Break_At_Lenght, Line.EndPoint.Y, Line.EndPoint.Z)
                        ElseIf Line.StartPoint.X > X And Line.EndPoint.X < X + SYS_Bar_Ao1 / 2 And Maths.Eq(Line.StartPoint.Y, Line.EndPoint.Y, 0.1) Then
                            ' Right-to-left case: the start is past X and the end lies before X +
                            ' SYS_Bar_Ao1 / 2, so the start point moves to the break position
                            ' instead.
                            Line.StartPoint = New Point3d(X + SYS_Break_At_Lenght, Line.StartPoint.Y, Line.StartPoint.Z)
                        End If
                    End If
                End If

            Next
            ' Save the new object to the database
            acTrans.Commit()
        End Using

    End Sub

    ''' <summary>
    ''' After a left cut, extends LA_KHAC horizontal lines to the left. Those whose start lies
    ''' within SYS_Bar_Ao1 of X - SYS_Break_At_Lenght get their start moved to X - 925.
    ''' </summary>
    Public Sub BB_Extent_Frame_Line_Left_by_X(ByRef acSSet As ArrayList, ByVal X As Decimal)
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database

        ' Start a transaction
        Using acTrans As Transaction = db.TransactionManager.StartTransaction()
            For i = 0 To acSSet.Count - 1

                Dim acSSObj = acSSet(i)
                If IsDBNull(acSSObj) = False Then
                    ' Open the selected object for write
                    Dim oId As ObjectId = acSSObj.ObjectId
                    Dim acEnt = DirectCast(acTrans.GetObject(oId, OpenMode.ForWrite), Entity)

                    If acEnt.GetType.Name = "Line" Then
                        Dim Line = DirectCast(acEnt, Line)
                        ' The expression inside Abs equals start X minus (X -
                        ' SYS_Break_At_Lenght). With X 6000 and a break length of 300, a start
                        ' near 5700 matches and is moved to 5075.
                        If Math.Abs(Line.StartPoint.X - X + SYS_Break_At_Lenght) < SYS_Bar_Ao1 _
                            And Maths.Eq(Line.StartPoint.Y, Line.EndPoint.Y, 0.1) _
                            And Line.Layer = LA_KHAC Then
                            Line.StartPoint = New Point3d(X - 925D, Line.StartPoint.Y, Line.StartPoint.Z)
                        End If
                    End If
                End If

            Next
            ' Save the new object to the database
            acTrans.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Cuts horizontal Lines that cross X from the left so that they start at X -
    ''' SYS_Break_At_Lenght, keeping the part to the right.
    ''' </summary>
    Public Sub BB_Trim_Line_Left_by_X(ByRef acSSet As ArrayList, ByVal X As Decimal)
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database

        ' Start a transaction
        Using acTrans As Transaction = db.TransactionManager.StartTransaction()
            For i = 0 To acSSet.Count - 1

                Dim acSSObj = acSSet(i)
                If IsDBNull(acSSObj) = False Then
                    ' Open the selected object for write
                    Dim oId As ObjectId = acSSObj.ObjectId
                    Dim acEnt = DirectCast(acTrans.GetObject(oId, OpenMode.ForWrite), Entity)

                    If acEnt.GetType.Name = "Line" Then
                        Dim Line = DirectCast(acEnt, Line)
                        ' With X 6000 and a break length of 300, a line from 4000 to 9000 becomes
                        ' 5700 to 9000.
                        If Line.StartPoint.X < X And Line.EndPoint.X > X - SYS_Bar_Ao1 / 2 And Maths.Eq(Line.StartPoint.Y, Line.EndPoint.Y, 0.1) Then
                            Line.StartPoint = New Point3d(X - SYS_Break_At_Lenght, Line.StartPoint.Y, Line.StartPoint.Z)
                        ElseIf Line.StartPoint.X > X And Line.EndPoint.X < X - SYS_Bar_Ao1 / 2 And Maths.Eq(Line.StartPoint.Y, Line.EndPoint.Y, 0.1) Then
                            ' For a line drawn right to left, the end point is moved instead.
                            Line.EndPoint = New Point3d(X - SYS_Break_At_Lenght, Line.EndPoint.Y, Line.EndPoint.Z)
                        End If
                    End If
                End If

            Next
            ' Save the new object to the database
            acTrans.Commit()
        End Using


    End Sub

    ''' <summary>
    ''' Renumbers section marks on LA_TEXT_MC so that the smallest plain number becomes No. The
    ''' first pass finds that minimum; the second pass shifts plain numbers, and titles containing a
    ''' hyphen, by the same amount.
    ''' </summary>
    Public Sub BB_Change_Section_Name(ByVal acSSet As SelectionSet, ByVal No As Integer)
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database

        ' Start a transaction
        Using acTrans As Transaction = db.TransactionManager.StartTransaction()
            ' Starts at 10000, so when no plain number text exists the shift becomes No - 10000.
            Dim min_No As Integer = 10000
            For Each acSSObj As SelectedObject In acSSet

                ' Open the selected object for read
                If IsDBNull(acSSObj) = False Then

                    Dim acEnt As Entity = acTrans.GetObject(acSSObj.ObjectId,
                                                            OpenMode.ForRead)
                    ' This reads as (A And B) AndAlso C, so the DBText cast on the right runs only
                    ' after the type name and layer have matched. Texts containing "-" are titles
                    ' and are kept out of the minimum.
                    If acEnt.GetType.Name = "DBText" And acEnt.Layer = LA_TEXT_MC AndAlso InStr(CType(acEnt, DBText).TextString, "-") = 0 Then
                        Dim Txt As DBText = acEnt
                        ' Val reads the leading number and CInt rounds it; text without leading
                        ' digits counts as 0.
                        Dim cNo = CInt(Val(Txt.TextString))
                        If cNo < min_No Then min_No = cNo
                    End If
                End If
            Next

            ' Example: plain numbers 3 and 5 with No 10 give a shift of 7, so they become 10 and
            ' 12.
            Dim deltaNo = No - min_No
            For Each acSSObj As SelectedObject In acSSet

                ' Open the selected object for write
                If IsDBNull(acSSObj) = False Then

                    Dim acEnt As Entity = acTrans.GetObject(acSSObj.ObjectId,
                                                            OpenMode.ForWrite)
                    If acEnt.GetType.Name = "DBText" And acEnt.Layer = LA_TEXT_MC AndAlso InStr(CType(acEnt, DBText).TextString, "-") = 0 Then
                        Dim Txt As DBText = acEnt
                        Dim cNo = CInt(Val(Txt.TextString))
                        ' The integer sum is converted to text implicitly when assigned.
                        Txt.TextString = cNo + deltaNo
                    End If


                    ' A plain number rewritten just above also passes this test, but it has no
                    ' hyphen, so Continue For skips it.
                    If acEnt.GetType.Name = "DBText" And acEnt.Layer = LA_TEXT_MC Then
                        Dim Txt As DBText = acEnt
                        Dim cName = Txt.TextString
                        Dim vtri = 0
                        Dim isMToText = False
                        For i = 1 To Len(cName)
                            If Mid(cName, i, 1) = "-" Then vtri = i : isMToText = True : Exit For
                        Next
                        If isMToText = False Then Continue For
                        ' The number is read from the seventh character of the part before "-",
                        ' skipping the title's prefix "%%uMC " (Draw_Section_Name). For example,
                        ' "%%uMC 5-5" with a shift of 7 becomes "%%uMC 12-12".
                        Dim cNo = CInt(Val(Mid(Left(cName, vtri - 1), 7)))
                        Dim cNo2 = cNo + deltaNo
                        ' The title is rebuilt with the same number on both sides of the hyphen,
                        ' so a different number after the hyphen in the old text is replaced.
                        Txt.TextString = "%%uMC " & cNo2 & "-" & cNo2
                    End If

                End If
            Next

            ' Save the new object to the database
            acTrans.Commit()
        End Using


    End Sub

End Module
