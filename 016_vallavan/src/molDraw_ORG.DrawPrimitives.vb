Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.ApplicationServices
''' <summary>
''' Everything in the module is shared and callable without qualification from the rest of the
''' project. The constant below is the application name that opens every XData buffer built here,
''' and AddRegAppTableRecord registers it in the drawing before any buffer uses it.
''' </summary>
Module molDraw_ORG
    '========================================================================================
    ' Khai norlazo cac ham ho tro
    '========================================================================================
    Public Const SYS_XData_App = "ALTARIX.COM"
    '========================================================================================
    ' Nhom ham Get du lieu
    '========================================================================================
    ' Lay toa do diem
    Public Function Get_Point(ByVal tText) As Point3d
        ' The active document is looked up again on every call, so the prompt goes to whichever
        ' drawing is current at that moment.
        Dim fDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim fEd As Editor = fDoc.Editor

        Dim fPointResult As PromptPointResult

        Dim fPointOptions As PromptPointOptions = New PromptPointOptions("")
        ' The leading line feed makes the prompt start on a fresh command-line row instead of
        ' trailing the previous output.
        fPointOptions.Message = vbLf & tText
        ' GetPoint blocks until the user picks a point, types coordinates or presses Esc; the
        ' Value read next is only meaningful when the status is OK.
        fPointResult = fEd.GetPoint(fPointOptions)

        Dim _ptr As Point3d = fPointResult.Value

        ' Only the Cancel status raises SYS_GET_OUT. On Cancel the function result is never
        ' assigned, so the caller receives a default Point3d, the origin, and must test the flag
        ' rather than the point. Any other status clears the flag and returns the value.
        If fPointResult.Status = PromptStatus.Cancel Then
            SYS_GET_OUT = True
        Else
            SYS_GET_OUT = False
            Get_Point = _ptr
        End If
    End Function
    ' Lay toa do diem
    Public Function Get_Point_Array(ByVal tText As String) As ArrayList
        ' Collects an open-ended list of picked points: the first prompt and every repeat use the
        ' same options, and the list grows until the user presses Enter or Esc.
        Dim fDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim fEd As Editor = fDoc.Editor
        Dim fPointResult As PromptPointResult
        Dim fPointOptions As PromptPointOptions = New PromptPointOptions("")
        fPointOptions.Message = vbLf & tText
        ' AllowNone lets a bare Enter come back as PromptStatus.None instead of being rejected,
        ' and that status is what ends the loop below.
        fPointOptions.AllowNone = True
        fPointResult = fEd.GetPoint(fPointOptions)

        Dim _pArray As New ArrayList
        ' The None test runs before the first point is stored, so pressing Enter at the first
        ' prompt returns an empty list with SYS_GET_OUT cleared. Example: pick three points, then
        ' press Enter, and the result holds those three points in pick order.
        While Not fPointResult.Status = PromptStatus.None
            Dim _ptr As Point3d = fPointResult.Value()
            If fPointResult.Status = PromptStatus.Cancel Then
                ' Esc keeps the points already collected: after two picks and Esc the caller gets
                ' a two-element list together with SYS_GET_OUT = True and has to decide whether to
                ' use or discard it.
                SYS_GET_OUT = True : Get_Point_Array = _pArray : Exit Function
            End If
            ' Elements are boxed Point3d values. Add_PLine and Add_PLine_with_Layer_Color cast
            ' each element to Point2d, so a list from here has to be converted to Point2d before
            ' being passed to them.
            _pArray.Add(_ptr)
            fPointResult = fEd.GetPoint(fPointOptions)
        End While
        ' Reaching this line means the loop ended on Enter, so the flag is cleared for the caller.
        SYS_GET_OUT = False
        Get_Point_Array = _pArray
    End Function

    ' Lay 2 diem tao window
    Public Sub Get_Window(ByRef tPoint1 As Point3d, ByRef tPoint2 As Point3d)
        ' Picks the first corner with Get_Point and stops if that prompt was cancelled; in that
        ' case tPoint2 keeps exactly the value the caller passed in.
        tPoint1 = Get_Point("Điểm thứ 1: ")
        If SYS_GET_OUT Then Exit Sub
        Dim fDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim fEd As Editor = fDoc.Editor

        Dim fPointResult As PromptPointResult

        ' A corner prompt anchored at tPoint1 shows a rubber-band rectangle from the first corner
        ' while the user picks the second, so the two ByRef points end up as opposite corners of a
        ' window, in either order.
        Dim fPointOptions As PromptCornerOptions = New PromptCornerOptions(vbLf & "Điểm thứ 2: ", tPoint1)

        fPointResult = fEd.GetCorner(fPointOptions)
        tPoint2 = fPointResult.Value

        ' tPoint2 is written before the status test, so after Esc it holds whatever Value the
        ' cancelled result carries; SYS_GET_OUT = True tells the caller to ignore it.
        If fPointResult.Status = PromptStatus.Cancel Then
            SYS_GET_OUT = True
        Else
            SYS_GET_OUT = False
        End If
    End Sub

    'Get_Integer
    Public Function Get_Integer(ByVal tText As String) As Integer
        ' Prompts for a whole number and returns it, signalling cancellation through SYS_GET_OUT
        ' as the point prompts do.
        Dim fDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim fEd As Editor = fDoc.Editor

        Dim fPointResult As PromptIntegerResult

        Dim fPointOptions As PromptIntegerOptions = New PromptIntegerOptions("")
        fPointOptions.Message = vbLf & tText
        ' With zero and negatives disallowed the editor itself rejects such input and asks again,
        ' so an OK result is at least 1.
        fPointOptions.AllowZero = False
        fPointOptions.AllowNegative = False
        fPointResult = fEd.GetInteger(fPointOptions)

        Dim _ptr As Integer = fPointResult.Value

        ' On Cancel the flag is raised; the result's Value is returned whatever the status, so
        ' callers should consult SYS_GET_OUT before using the number.
        If fPointResult.Status = PromptStatus.Cancel Then SYS_GET_OUT = True
        Get_Integer = _ptr
    End Function

    '========================================================================================
    ' Nhom ham ve _Line
    '========================================================================================
    Public Sub Add_Line(ByVal X1 As Decimal, ByVal Y1 As Decimal, ByVal X2 As Decimal, ByVal Y2 As Decimal, ByVal tLayer As String)
        ' A zero-length segment is skipped before any transaction starts, so callers can pass
        ' degenerate coordinates without checking them first. The Decimal coordinates are widened
        ' to Double when the Point3d values are built.
        If X1 = X2 And Y1 = Y2 Then Exit Sub
        Dim fDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim cDB As Database = fDoc.Database

        ' Bat dau giao tac 
        Using myT As Transaction = cDB.TransactionManager.StartTransaction
            ' Mo cac bang de viet ket qua
            Dim acBlkTbl As BlockTable = CType(myT.GetObject(cDB.BlockTableId, OpenMode.ForRead), BlockTable)
            ' Model space is opened for write because AppendEntity modifies that block table
            ' record; the block table itself is only read to look up the model space id.
            Dim cCurSpace As BlockTableRecord = CType(myT.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)
            ' Tao doi tuong
            Dim fLine As New Line(New Point3d(X1, Y1, 0), New Point3d(X2, Y2, 0))
            ' Set cac thuoc tinh cua doi tuong
            fLine.SetDatabaseDefaults()
            ' SetDatabaseDefaults runs first so the line picks up the drawing's current
            ' properties, and the explicit layer then replaces the current layer. The layer name
            ' has to exist in the layer table, or the assignment throws.
            fLine.Layer = tLayer
            ' Ghep vao modelspace
            cCurSpace.AppendEntity(fline)
            ' A new entity must be both appended to its owner and registered with the transaction;
            ' registration lets the commit write it and lets the transaction close it, and without
            ' the commit below nothing is kept.
            myT.AddNewlyCreatedDBObject(fline, True)
            ' Commit giao tac
            myT.Commit()
        End Using
    End Sub
    ''' <summary>
    ''' Ensures a registered-application record with the given name exists, which AutoCAD requires
    ''' before any entity's XData can name that application. The XData line helpers call it while
    ''' their own transaction is open, so there it runs as a nested transaction whose result is kept
    ''' only when the outer one commits.
    ''' </summary>
    Public Sub AddRegAppTableRecord(ByVal regAppName As String)
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = doc.Editor
        Dim db As Database = doc.Database
        Dim tr As Transaction = doc.TransactionManager.StartTransaction
        ' When the name is already registered the block ends without Commit; disposing an
        ' uncommitted transaction aborts it, which changes nothing because nothing was modified.
        Using (tr)
            ' Get the RegApp table from the drawing
            Dim rat As RegAppTable = tr.GetObject(db.RegAppTableId, OpenMode.ForRead, False)
            ' Check to see whether it already contains an entry for
            ' our application
            If Not rat.Has(regAppName) Then
                ' If not, then get ready to add it
                rat.UpgradeOpen()
                ' The table is upgraded from read to write only when a record actually has to be
                ' added, so repeated calls with an existing name never open it for write.
                Dim ratr As New RegAppTableRecord
                ratr.Name = regAppName

                ' Add the new RegApp record to the table
                ' and the transaction
                rat.Add(ratr)
                ' Like any new database object, the record must be registered with the transaction
                ' before the commit or it is not persisted.
                tr.AddNewlyCreatedDBObject(ratr, True)

                ' Everything is OK so commit the changes
                tr.Commit()
            End If
        End Using
    End Sub
    ''' <summary>
    ''' Draws a line in the same way as Add_Line and attaches one real value to it as XData under
    ''' the module's application name, so the value can be read back from the entity later.
    ''' </summary>
    Public Sub Add_Line_With_XData_Real(ByVal X1 As Decimal, ByVal Y1 As Decimal, ByVal X2 As Decimal, ByVal Y2 As Decimal, ByVal tLayer As String, ByVal tXData As Decimal)
        If X1 = X2 And Y1 = Y2 Then Exit Sub
        Dim fDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim cDB As Database = fDoc.Database

        ' Bat dau giao tac 
        Using myT As Transaction = cDB.TransactionManager.StartTransaction
            ' Mo cac bang de viet ket qua
            Dim acBlkTbl As BlockTable = CType(myT.GetObject(cDB.BlockTableId, OpenMode.ForRead), BlockTable)
            Dim cCurSpace As BlockTableRecord = CType(myT.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)
            ' Tao doi tuong
            Dim fLine As New Line(New Point3d(X1, Y1, 0), New Point3d(X2, Y2, 0))
            ' Set cac thuoc tinh cua doi tuong
            fLine.SetDatabaseDefaults()
            ' Registration happens after the layer is set but before XData is assigned; XData
            ' naming an application that is not registered is rejected, so that order matters.
            fLine.Layer = tLayer
            ' Gan XData cho doi tuong
            AddRegAppTableRecord(SYS_XData_App)
            ' The buffer is positional: code 1001 names the application and must come first, then
            ' code 1040 holds a double. The Decimal argument goes through CDbl because XData reals
            ' are stored as doubles.
            Dim xLine As New ResultBuffer(New TypedValue(1001, SYS_XData_App), New TypedValue(1040, CDbl(tXData)))
            fLine.XData = xLine
            ' Ghep vao modelspace
            cCurSpace.AppendEntity(fline)
            myT.AddNewlyCreatedDBObject(fline, True)
            ' Commit giao tac
            myT.Commit()
        End Using
    End Sub
    '====================================================================================================
    Public Sub Add_Line_With_XData_And_Key(ByVal X1 As Decimal, ByVal Y1 As Decimal, ByVal X2 As Decimal, ByVal Y2 As Decimal, ByVal tLayer As String, ByVal tXData As String, ByVal tXData_Key As Integer)
        ' Same drawing steps as Add_Line_With_XData_Real, but the XData carries a string and an
        ' integer key instead of a real, so one line can be tagged with a name plus an index.
        If X1 = X2 And Y1 = Y2 Then Exit Sub
        Dim fDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim cDB As Database = fDoc.Database

        ' Bat dau giao tac 
        Using myT As Transaction = cDB.TransactionManager.StartTransaction
            ' Mo cac bang de viet ket qua
            Dim acBlkTbl As BlockTable = CType(myT.GetObject(cDB.BlockTableId, OpenMode.ForRead), BlockTable)
            Dim cCurSpace As BlockTableRecord = CType(myT.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)
            ' Tao doi tuong
            Dim fLine As New Line(New Point3d(X1, Y1, 0), New Point3d(X2, Y2, 0))
            ' Set cac thuoc tinh cua doi tuong
            fLine.SetDatabaseDefaults()
            fLine.Layer = tLayer
            ' Gan XData cho doi tuong
            AddRegAppTableRecord(SYS_XData_App)
            ' Code 1000 holds the string and code 1070 a 16-bit integer, so the key has to fit the
            ' Int16 range of -32768 to 32767. Readers of this XData see the three values in
            ' exactly this order.
            Dim xLine As New ResultBuffer(New TypedValue(1001, SYS_XData_App), New TypedValue(1000, tXData), New TypedValue(1070, tXData_Key))
            fLine.XData = xLine
            ' Ghep vao modelspace
            cCurSpace.AppendEntity(fline)
            myT.AddNewlyCreatedDBObject(fline, True)
            ' Commit giao tac
            myT.Commit()
        End Using
    End Sub
    '====================================================================================================
    Public Function Get_Line_With_XData_And_Key(ByVal X1 As Decimal, ByVal Y1 As Decimal, ByVal X2 As Decimal, ByVal Y2 As Decimal, ByVal tLayer As String, ByVal tXData As String, ByVal tXData_Key As Integer)
        ' Builds only the XData buffer that Add_Line_With_XData_And_Key would attach, with the
        ' same codes in the same order, after making sure the application is registered; the
        ' caller attaches it to an entity of its own. With no declared return type the
        ' ResultBuffer comes back as Object.
        AddRegAppTableRecord(SYS_XData_App)
        Dim xLine As New ResultBuffer(New TypedValue(1001, SYS_XData_App), New TypedValue(1000, tXData), New TypedValue(1070, tXData_Key))
        Get_Line_With_XData_And_Key = xLine
    End Function
    '========================================================================================
    ' Nhom ham ve Stick
    '========================================================================================
    Public Sub Add_Stick(ByVal X As Decimal, ByVal Y As Decimal)
        ' Draws a short diagonal tick through (X, Y) whose size scales with the small text height.
        Dim fDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim cDB As Database = fDoc.Database
        Using myT As Transaction = cDB.TransactionManager.StartTransaction
            Dim acBlkTbl As BlockTable = myT.GetObject(cDB.BlockTableId, OpenMode.ForRead)
            Dim cCurSpace As BlockTableRecord = myT.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            ' The tick spans plus and minus 0.32 × SYS_D_TextH_SM on both axes. Example: with a
            ' small height of 2.5 the offsets are 0.8, so the line runs from (X - 0.8, Y - 0.8) to
            ' (X + 0.8, Y + 0.8), about 2.26 long at 45 degrees.
            Dim fLine As New Line(New Point3d(CDbl(X) - 0.32 * CDbl(SYS_D_TextH_SM), CDbl(Y) - 0.32 * CDbl(SYS_D_TextH_SM), 0), New Point3d(CDbl(X) + 0.32 * CDbl(SYS_D_TextH_SM), CDbl(Y) + 0.32 * CDbl(SYS_D_TextH_SM), 0))
            fLine.SetDatabaseDefaults()
            fLine.Layer = LA_KHAC()
            ' Colour index 256 means ByLayer, so the tick takes the colour of the LA_KHAC layer
            ' rather than a fixed colour.
            fLine.ColorIndex = 256
            cCurSpace.AppendEntity(fLine)
            myT.AddNewlyCreatedDBObject(fLine, True)
            myT.Commit()
        End Using
    End Sub
    '========================================================================================
    ' Nhom ham ve _DimX_
    '========================================================================================
    Public Sub Add_DimX(ByVal X1, ByVal X2, ByVal Y, ByVal DY)
        ' Adds a horizontal dimension measuring the distance between X1 and X2 at height Y. The
        ' parameters are untyped, so arithmetic and comparisons on them are late-bound.
        Dim fDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim cDB As Database = fDoc.Database
        ' Equal X values would give a zero measurement, so nothing is drawn and no transaction is
        ' started.
        If X1 = X2 Then Exit Sub
        ' Bat dau giao tac
        Using myT As Transaction = cDB.TransactionManager.StartTransaction
            Dim acBlkTbl As BlockTable = CType(myT.GetObject(cDB.BlockTableId, OpenMode.ForRead), BlockTable)
            Dim cCurSpace As BlockTableRecord = CType(myT.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)
            ' The dimension style table is opened only to resolve SYS_DIMSTYLE to an ObjectId;
            ' indexing it with a name that is not in the table throws.
            Dim cDimStyle As DimStyleTable = CType(myT.GetObject(cDB.DimStyleTableId, OpenMode.ForRead), DimStyleTable)

            Dim fDimension As New RotatedDimension
            fDimension.SetDatabaseDefaults()
            fDimension.XLine1Point = New Point3d(X1, Y, 0)
            fDimension.XLine2Point = New Point3d(X2, Y, 0)
            fDimension.Rotation = 0
            ' Rotation 0 makes the dimension measure along X. Both extension-line origins sit on Y
            ' and the dimension line is placed DY away from them, above for a positive DY and
            ' below for a negative one. Example: X1 = 0, X2 = 500, Y = 0, DY = -8 gives a 500
            ' dimension with its line at Y = -8.
            fDimension.DimLinePoint = New Point3d(X2, Y + DY, 0)
            fDimension.DimensionStyle = cDimStyle(SYS_DIMSTYLE)
            fDimension.Layer = LA_DIM()
            cCurSpace.AppendEntity(fDimension)
            myT.AddNewlyCreatedDBObject(fDimension, True)
            myT.Commit()
        End Using
    End Sub
    ''' <summary>
    ''' Identical to Add_DimX except that the style is SYS_DIMSTYLE_SUB, so secondary dimensions can
    ''' look different while following the same placement rules.
    ''' </summary>
    Public Sub Add_DimX_SUB(ByVal X1, ByVal X2, ByVal Y, ByVal DY)
        Dim fDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim cDB As Database = fDoc.Database
        If X1 = X2 Then Exit Sub
        ' Bat dau giao tac
        Using myT As Transaction = cDB.TransactionManager.StartTransaction
            Dim acBlkTbl As BlockTable = CType(myT.GetObject(cDB.BlockTableId, OpenMode.ForRead), BlockTable)
            Dim cCurSpace As BlockTableRecord = CType(myT.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)
            Dim cDimStyle As DimStyleTable = CType(myT.GetObject(cDB.DimStyleTableId, OpenMode.ForRead), DimStyleTable)

            Dim fDimension As New RotatedDimension
            fDimension.SetDatabaseDefaults()
            fDimension.XLine1Point = New Point3d(X1, Y, 0)
            fDimension.XLine2Point = New Point3d(X2, Y, 0)
            fDimension.Rotation = 0
            fDimension.DimLinePoint = New Point3d(X2, Y + DY, 0)
            fDimension.DimensionStyle = cDimStyle(SYS_DIMSTYLE_SUB)
            fDimension.Layer = LA_DIM()
            cCurSpace.AppendEntity(fDimension)
            myT.AddNewlyCreatedDBObject(fDimension, True)
            myT.Commit()
        End Using
    End Sub

    '========================================================================================
    ' Nhom ham ve _DimY_
    '========================================================================================
    Public Sub Add_DimY(ByVal X, ByVal Y1, ByVal Y2, ByVal DX)
        ' Adds a vertical dimension between Y1 and Y2 at X; equal Y values are skipped just as
        ' Add_DimX skips equal X values.
        Dim fDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim cDB As Database = fDoc.Database
        If Y1 = Y2 Then Exit Sub
        ' Bat dau giao tac
        Using myT As Transaction = cDB.TransactionManager.StartTransaction
            Dim acBlkTbl As BlockTable = CType(myT.GetObject(cDB.BlockTableId, OpenMode.ForRead), BlockTable)
            Dim cCurSpace As BlockTableRecord = CType(myT.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)
            Dim cDimStyle As DimStyleTable = CType(myT.GetObject(cDB.DimStyleTableId, OpenMode.ForRead), DimStyleTable)
            Dim fDimension As New RotatedDimension
            fDimension.SetDatabaseDefaults()
            fDimension.XLine1Point = New Point3d(X, Y1, 0)
            fDimension.XLine2Point = New Point3d(X, Y2, 0)
            ' A rotation of π/2 makes the dimension measure along Y, so the reported value is |Y2
            ' - Y1| even though both origins share X.
            fDimension.Rotation = Math.PI / 2
            ' The dimension line passes through X + DX, to the left for a negative DX. Example: X
            ' = 0, Y1 = 0, Y2 = 300, DX = -10 gives a 300 dimension drawn at X = -10.
            fDimension.DimLinePoint = New Point3d(X + DX, Y1, 0)
            fDimension.DimensionStyle = cDimStyle(SYS_DIMSTYLE)
            fDimension.Layer = LA_DIM()
            cCurSpace.AppendEntity(fDimension)
            myT.AddNewlyCreatedDBObject(fDimension, True)
            myT.Commit()
        End Using
    End Sub

    '========================================================================================
    ' Nhom ham ve _DimY_SUB
    '========================================================================================
    Public Sub Add_DimY_SUB(ByVal X, ByVal Y1, ByVal Y2, ByVal DX)
        ' Vertical counterpart of Add_DimX_SUB: the same geometry as Add_DimY, styled with
        ' SYS_DIMSTYLE_SUB.
        Dim fDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim cDB As Database = fDoc.Database
        If Y1 = Y2 Then Exit Sub
        ' Bat dau giao tac
        Using myT As Transaction = cDB.TransactionManager.StartTransaction
            Dim acBlkTbl As BlockTable = CType(myT.GetObject(cDB.BlockTableId, OpenMode.ForRead), BlockTable)
            Dim cCurSpace As BlockTableRecord = CType(myT.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)
            Dim cDimStyle As DimStyleTable = CType(myT.GetObject(cDB.DimStyleTableId, OpenMode.ForRead), DimStyleTable)
            Dim fDimension As New RotatedDimension
            fDimension.SetDatabaseDefaults()
            fDimension.XLine1Point = New Point3d(X, Y1, 0)
            fDimension.XLine2Point = New Point3d(X, Y2, 0)
            fDimension.Rotation = Math.PI / 2
            fDimension.DimLinePoint = New Point3d(X + DX, Y1, 0)
            fDimension.DimensionStyle = cDimStyle(SYS_DIMSTYLE_SUB)
            fDimension.Layer = LA_DIM()
            cCurSpace.AppendEntity(fDimension)
            myT.AddNewlyCreatedDBObject(fDimension, True)
            myT.Commit()
        End Using
    End Sub

    '========================================================================================
    ' Nhom ham ve Arc
    '========================================================================================
    Public Sub Add_Arc(ByVal X, ByVal Y, ByVal R, ByVal Angle1, ByVal Angle2, ByVal tLayer)
        ' Adds an arc centred at (X, Y) with radius R on layer tLayer, taking both angles in
        ' degrees.
        Dim fDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim cDB As Database = fDoc.Database
        Using myT As Transaction = cDB.TransactionManager.StartTransaction
            Dim acBlkTbl As BlockTable = CType(myT.GetObject(cDB.BlockTableId, OpenMode.ForRead), BlockTable)
            Dim cCurSpace As BlockTableRecord = CType(myT.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)
            ' Each angle is converted to radians as π × degrees / 180, and the arc runs
            ' counter-clockwise from start to end. Example: 0 and 90 draw the quarter from the +X
            ' axis to the +Y axis, while 90 and 0 draw the other three quarters.
            Dim fArc As New Arc(New Point3d(X, Y, 0), R, Math.PI * (Angle1) / 180, Math.PI * (Angle2) / 180)
            fArc.SetDatabaseDefaults()
            fArc.Layer = tLayer
            cCurSpace.AppendEntity(fArc)
            myT.AddNewlyCreatedDBObject(fArc, True)
            myT.Commit()
        End Using
    End Sub

    '========================================================================================
    ' Nhom ham ve Circle
    '========================================================================================
    Public Sub Add_Circle(ByVal X As Decimal, ByVal Y As Decimal, ByVal R As Decimal, ByVal tLayer As String)
        ' Adds a circle of radius R centred at (X, Y); the Decimal inputs are converted to Double
        ' with CDbl before assignment.
        Dim fDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim cDB As Database = fDoc.Database
        Using myT As Transaction = cDB.TransactionManager.StartTransaction
            Dim acBlkTbl As BlockTable = CType(myT.GetObject(cDB.BlockTableId, OpenMode.ForRead), BlockTable)
            Dim cCurSpace As BlockTableRecord = CType(myT.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)
            Dim fCircle As New Circle
            fCircle.SetDatabaseDefaults()
            fCircle.Center = New Point3d(CDbl(X), CDbl(Y), 0)
            fCircle.Radius = CDbl(R)
            fCircle.Layer = tLayer

            cCurSpace.AppendEntity(fCircle)
            myT.AddNewlyCreatedDBObject(fCircle, True)
            myT.Commit()
        End Using
    End Sub
    ''' <summary>
    ''' Draws the circle half of a bar-number bubble: the radius equals the small text height and
    ''' the layer is LA_KHAC, matching the number that Add_Text_ST centres on the same point.
    ''' Example: a small height of 2.5 gives a circle 5 across.
    ''' </summary>
    Public Sub Add_Circle_ST(ByVal X As Decimal, ByVal Y As Decimal)
        Dim fDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim cDB As Database = fDoc.Database
        Using myT As Transaction = cDB.TransactionManager.StartTransaction
            Dim acBlkTbl As BlockTable = CType(myT.GetObject(cDB.BlockTableId, OpenMode.ForRead), BlockTable)
            Dim cCurSpace As BlockTableRecord = CType(myT.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)
            Dim fCircle As New Circle
            fCircle.SetDatabaseDefaults()
            fCircle.Center = New Point3d(CDbl(X), CDbl(Y), 0)
            fCircle.Radius = CDbl(SYS_D_TextH_SM)
            fCircle.Layer = LA_KHAC()
            cCurSpace.AppendEntity(fCircle)
            myT.AddNewlyCreatedDBObject(fCircle, True)
            myT.Commit()
        End Using
    End Sub

    '========================================================================================
    ' Nhom ham ve PLine
    '========================================================================================
    Public Sub Add_PLine(ByVal pArray As ArrayList, ByVal tLayer As String)
        ' Builds an open lightweight polyline through the points of pArray in list order, with
        ' straight segments and zero width.
        Dim fDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim cDB As Database = fDoc.Database
        ' An empty list leaves the drawing untouched and opens no transaction.
        If pArray.Count = 0 Then Exit Sub
        Using myT As Transaction = cDB.TransactionManager.StartTransaction
            Dim acBlkTbl As BlockTable = CType(myT.GetObject(cDB.BlockTableId, OpenMode.ForRead), BlockTable)
            Dim cCurSpace As BlockTableRecord = CType(myT.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)
            Dim fPLine As New Polyline
            fPLine.SetDatabaseDefaults()
            Dim i As Integer
            For i = 0 To pArray.Count - 1
                ' Each element is unboxed as Point2d, so the list must hold Point2d values;
                ' Add_CONKE builds such a list, whereas Get_Point_Array returns Point3d values
                ' that have to be converted first.
                Dim temp = CType(pArray(i), Point2d)
                ' Using the loop counter as the vertex index appends each point at the end; bulge
                ' 0 and start and end widths 0 give straight hairline segments.
                fPLine.AddVertexAt(i, temp, 0, 0, 0)
            Next
            fPLine.Layer = tLayer
            cCurSpace.AppendEntity(fPLine)
            myT.AddNewlyCreatedDBObject(fPLine, True)
            myT.Commit()
        End Using
    End Sub


    ''' <summary>
    ''' Same as Add_PLine but also sets an explicit colour index, which overrides the layer colour
    ''' for this polyline only.
    ''' </summary>
    Public Sub Add_PLine_with_Layer_Color(ByVal pArray As ArrayList, ByVal tLayer As String, ByVal Color_ID As Integer)
        Dim fDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim cDB As Database = fDoc.Database
        If pArray.Count = 0 Then Exit Sub
        Using myT As Transaction = cDB.TransactionManager.StartTransaction
            Dim acBlkTbl As BlockTable = CType(myT.GetObject(cDB.BlockTableId, OpenMode.ForRead), BlockTable)
            Dim cCurSpace As BlockTableRecord = CType(myT.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)
            Dim fPLine As New Polyline
            fPLine.SetDatabaseDefaults()
            Dim i As Integer
            For i = 0 To pArray.Count - 1
                Dim temp = CType(pArray(i), Point2d)
                fPLine.AddVertexAt(i, temp, 0, 0, 0)
            Next
            fPLine.Layer = tLayer
            ' Color_ID is an AutoCAD colour index, where 256 would mean ByLayer and 0 ByBlock;
            ' Add_CONKE passes 5.
            fPLine.ColorIndex = Color_ID
            cCurSpace.AppendEntity(fPLine)
            myT.AddNewlyCreatedDBObject(fPLine, True)
            myT.Commit()
        End Using
    End Sub
    '========================================================================================
    ' Nhom ham ve PLINE_2
    '========================================================================================
    Public Sub Add_PLine2(ByVal X1 As Decimal, ByVal Y1 As Decimal, ByVal X2 As Decimal, ByVal Y2 As Decimal, ByVal X3 As Decimal, ByVal Y3 As Decimal, ByVal tLayer As String)
        ' Draws an open two-segment polyline through three given points, a fixed-size form of
        ' Add_PLine that needs no list.
        Dim fDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim cDB As Database = fDoc.Database
        Using myT As Transaction = cDB.TransactionManager.StartTransaction
            Dim acBlkTbl As BlockTable = CType(myT.GetObject(cDB.BlockTableId, OpenMode.ForRead), BlockTable)
            Dim cCurSpace As BlockTableRecord = CType(myT.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)
            Dim fPLine As New Polyline
            fPLine.SetDatabaseDefaults()
            fPLine.AddVertexAt(0, New Point2d(CDbl(X1), CDbl(Y1)), 0, 0, 0)
            fPLine.AddVertexAt(1, New Point2d(CDbl(X2), CDbl(Y2)), 0, 0, 0)
            fPLine.AddVertexAt(2, New Point2d(CDbl(X3), CDbl(Y3)), 0, 0, 0)

            fPLine.Layer = tLayer
            cCurSpace.AppendEntity(fPLine)
            myT.AddNewlyCreatedDBObject(fPLine, True)
            myT.Commit()
        End Using
    End Sub
    '========================================================================================
    ' Nhom ham ve Text
    '========================================================================================
    ' Cho text font SMALL_TEXT (0.3) theo Layer mac dinh
    Public Sub Add_Text_L_SMText_With_WF(ByVal X As Decimal, ByVal Y As Decimal, ByVal tText As String, Width_Factor As Decimal)
        ' Writes left-aligned small text with a caller-chosen width factor on the LA_TEXT layer.
        Dim fDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim cDB As Database = fDoc.Database
        Using myT As Transaction = cDB.TransactionManager.StartTransaction
            Dim acBlkTbl As BlockTable = CType(myT.GetObject(cDB.BlockTableId, OpenMode.ForRead), BlockTable)
            Dim cCurSpace As BlockTableRecord = CType(myT.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)
            Dim cTextStyleTable As TextStyleTable = CType(myT.GetObject(cDB.TextStyleTableId, OpenMode.ForRead), TextStyleTable)
            Dim fDBText As New DBText
            fDBText.SetDatabaseDefaults()
            ' With the default left alignment the text is anchored by Position, which is the left
            ' end of its baseline, here (X, Y).
            fDBText.Position = New Point3d(CDbl(X), CDbl(Y), 0)
            ' The STEXT record must exist in the text style table, since indexing by a missing
            ' name throws; its id is handed to SET_TEXT_STYLE together with the text object.
            SET_TEXT_STYLE(fDBText, cTextStyleTable("STEXT"))
            ' Height and width factor are assigned after SET_TEXT_STYLE, so these are the values
            ' the text ends up with. Example: a width factor of 0.8 narrows each character to 80
            ' percent of its normal width.
            fDBText.Height = SYS_D_TextH_SM
            fDBText.TextString = tText
            fDBText.WidthFactor = Width_Factor
            fDBText.Layer = LA_TEXT()
            cCurSpace.AppendEntity(fDBText)
            myT.AddNewlyCreatedDBObject(fDBText, True)
            myT.Commit()
        End Using
    End Sub
    ' Cho text font SMALL_TEXT (0.3) theo Layer mac dinh
    Public Sub Add_Text_L_SMText(ByVal X As Decimal, ByVal Y As Decimal, ByVal tText As String)
        ' Left-aligned small text on LA_TEXT, like Add_Text_L_SMText_With_WF but with the width
        ' factor fixed.
        Dim fDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim cDB As Database = fDoc.Database
        Using myT As Transaction = cDB.TransactionManager.StartTransaction
            Dim acBlkTbl As BlockTable = CType(myT.GetObject(cDB.BlockTableId, OpenMode.ForRead), BlockTable)
            Dim cCurSpace As BlockTableRecord = CType(myT.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)
            Dim cTextStyleTable As TextStyleTable = CType(myT.GetObject(cDB.TextStyleTableId, OpenMode.ForRead), TextStyleTable)
            Dim fDBText As New DBText
            fDBText.SetDatabaseDefaults()
            fDBText.Position = New Point3d(CDbl(X), CDbl(Y), 0)
            SET_TEXT_STYLE(fDBText, cTextStyleTable("STEXT"))
            fDBText.Height = SYS_D_TextH_SM
            fDBText.TextString = tText
            fDBText.WidthFactor = 0.75   ' fixed -0.75-
            fDBText.Layer = LA_TEXT()
            cCurSpace.AppendEntity(fDBText)
            myT.AddNewlyCreatedDBObject(fDBText, True)
            myT.Commit()
        End Using
    End Sub
    ' Cho text font SMALL_TEXT theo chieu cao va Layer cho truoc
    Public Sub Add_Text_L_SMText_3(ByVal X As Decimal, ByVal Y As Decimal, ByVal tText As String, ByVal tText_Height As Decimal, ByVal tText_Layer As String)
        ' Left-aligned STEXT text where both height and layer come from the caller, for labels
        ' that must not use the small-height setting.
        Dim fDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim cDB As Database = fDoc.Database
        Using myT As Transaction = cDB.TransactionManager.StartTransaction
            Dim acBlkTbl As BlockTable = CType(myT.GetObject(cDB.BlockTableId, OpenMode.ForRead), BlockTable)
            Dim cCurSpace As BlockTableRecord = CType(myT.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)
            Dim cTextStyleTable As TextStyleTable = CType(myT.GetObject(cDB.TextStyleTableId, OpenMode.ForRead), TextStyleTable)
            Dim fDBText As New DBText
            fDBText.SetDatabaseDefaults()
            fDBText.Position = New Point3d(CDbl(X), CDbl(Y), 0)
            SET_TEXT_STYLE(fDBText, cTextStyleTable("STEXT"))
            fDBText.Height = tText_Height
            fDBText.TextString = tText
            fDBText.WidthFactor = 0.75   ' fixed -0.75-
            fDBText.Layer = tText_Layer
            cCurSpace.AppendEntity(fDBText)
            myT.AddNewlyCreatedDBObject(fDBText, True)
            myT.Commit()
        End Using
    End Sub
    ' Viet Big_Text theo layer
    Public Sub Add_Text_L_BIGText_with_Layer(ByVal X As Decimal, ByVal Y As Decimal, ByVal tText As String, ByVal tLayer As String)
        ' Left-aligned text at the big text height on a caller-given layer, with colour index 4
        ' set explicitly so it does not follow the layer colour.
        Dim fDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim cDB As Database = fDoc.Database
        Using myT As Transaction = cDB.TransactionManager.StartTransaction
            Dim acBlkTbl As BlockTable = CType(myT.GetObject(cDB.BlockTableId, OpenMode.ForRead), BlockTable)
            Dim cCurSpace As BlockTableRecord = CType(myT.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)
            Dim cTextStyleTable As TextStyleTable = CType(myT.GetObject(cDB.TextStyleTableId, OpenMode.ForRead), TextStyleTable)
            Dim fDBText As New DBText
            fDBText.SetDatabaseDefaults()
            fDBText.Position = New Point3d(CDbl(X), CDbl(Y), 0)
            SET_TEXT_STYLE(fDBText, cTextStyleTable("STEXT"))
            fDBText.Height = SYS_D_TextH_BIG
            fDBText.TextString = tText
            fDBText.WidthFactor = 0.75   ' fixed -0.75-
            fDBText.Layer = tLayer
            fDBText.ColorIndex = 4
            cCurSpace.AppendEntity(fDBText)
            myT.AddNewlyCreatedDBObject(fDBText, True)
            myT.Commit()
        End Using
    End Sub
    ' Cho text font MID_TEXT (0.5) theo Layer mac dinh
    Public Sub Add_Text_MC_MIDText(ByVal X As Decimal, ByVal Y As Decimal, ByVal tText As String)
        ' In the center
        Dim fDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        ' Text centred both ways on (X, Y) at the mid text height, which is how Add_Axis_Bubble
        ' puts the axis label inside its circle.
        Dim cDB As Database = fDoc.Database
        Using myT As Transaction = cDB.TransactionManager.StartTransaction
            Dim acBlkTbl As BlockTable = CType(myT.GetObject(cDB.BlockTableId, OpenMode.ForRead), BlockTable)
            Dim cCurSpace As BlockTableRecord = CType(myT.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)
            Dim cTextStyleTable As TextStyleTable = CType(myT.GetObject(cDB.TextStyleTableId, OpenMode.ForRead), TextStyleTable)
            Dim fDBText As New DBText
            fDBText.SetDatabaseDefaults()
            fDBText.HorizontalMode = TextHorizontalMode.TextCenter
            fDBText.VerticalMode = TextVerticalMode.TextVerticalMid
            ' For any alignment other than left-baseline the text is anchored by AlignmentPoint
            ' rather than Position, so only the alignment point is set, and both modes are chosen
            ' first so the point is read as the middle-centre.
            fDBText.AlignmentPoint = New Point3d(CDbl(X), CDbl(Y), 0)
            SET_TEXT_STYLE(fDBText, cTextStyleTable("STEXT"))
            fDBText.Height = SYS_D_TextH_MID
            fDBText.TextString = tText
            fDBText.WidthFactor = 0.75
            fDBText.Layer = LA_TEXT()
            fDBText.ColorIndex = 4
            cCurSpace.AppendEntity(fDBText)
            myT.AddNewlyCreatedDBObject(fDBText, True)
            myT.Commit()
        End Using
    End Sub

    ' Cho text font SMALL_TEXT (0.3) theo Layer mac dinh
    Public Sub Add_Text_M_SMText(ByVal X As Decimal, ByVal Y As Decimal, ByVal tText As String)
        ' Small text centred horizontally on X with its baseline on Y, as used for the quantity
        ' and diameter above bar leaders.
        Dim fDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim cDB As Database = fDoc.Database
        Using myT As Transaction = cDB.TransactionManager.StartTransaction
            Dim acBlkTbl As BlockTable = CType(myT.GetObject(cDB.BlockTableId, OpenMode.ForRead), BlockTable)
            Dim cCurSpace As BlockTableRecord = CType(myT.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)
            Dim cTextStyleTable As TextStyleTable = CType(myT.GetObject(cDB.TextStyleTableId, OpenMode.ForRead), TextStyleTable)
            Dim fDBText As New DBText
            fDBText.SetDatabaseDefaults()
            fDBText.HorizontalMode = TextHorizontalMode.TextCenter
            ' Only the horizontal mode is changed, so the vertical mode stays at baseline and Y is
            ' the baseline height, unlike Add_Text_MC_MIDText where Y is the middle of the
            ' letters.
            fDBText.AlignmentPoint = New Point3d(CDbl(X), CDbl(Y), 0)
            SET_TEXT_STYLE(fDBText, cTextStyleTable("STEXT"))
            fDBText.Height = SYS_D_TextH_SM
            fDBText.TextString = tText
            fDBText.WidthFactor = 0.75
            fDBText.Layer = LA_TEXT()
            cCurSpace.AppendEntity(fDBText)
            myT.AddNewlyCreatedDBObject(fDBText, True)
            myT.Commit()
        End Using
    End Sub
    ' Cho text font SMALL_TEXT (0.3) theo Layer mac dinh
    Public Sub Add_Text_M_SMText_With_WF(ByVal X As Decimal, ByVal Y As Decimal, ByVal tText As String, ByVal Width_Factor As Decimal)
        ' The same centred-on-baseline small text as Add_Text_M_SMText, with the width factor
        ' supplied by the caller.
        Dim fDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim cDB As Database = fDoc.Database
        Using myT As Transaction = cDB.TransactionManager.StartTransaction
            Dim acBlkTbl As BlockTable = CType(myT.GetObject(cDB.BlockTableId, OpenMode.ForRead), BlockTable)
            Dim cCurSpace As BlockTableRecord = CType(myT.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)
            Dim cTextStyleTable As TextStyleTable = CType(myT.GetObject(cDB.TextStyleTableId, OpenMode.ForRead), TextStyleTable)
            Dim fDBText As New DBText
            fDBText.SetDatabaseDefaults()
            fDBText.HorizontalMode = TextHorizontalMode.TextCenter
            fDBText.AlignmentPoint = New Point3d(CDbl(X), CDbl(Y), 0)
            SET_TEXT_STYLE(fDBText, cTextStyleTable("STEXT"))
            fDBText.Height = SYS_D_TextH_SM
            fDBText.TextString = tText
            fDBText.WidthFactor = Width_Factor
            fDBText.Layer = LA_TEXT()
            cCurSpace.AppendEntity(fDBText)
            myT.AddNewlyCreatedDBObject(fDBText, True)
            myT.Commit()
        End Using
    End Sub

    ' Viet Big_Text theo layer
    Public Sub Add_Text_M_BIGText_With_Layer(ByVal X As Decimal, ByVal Y As Decimal, ByVal tText As String, ByVal tLayer As String)
        ' In the center
        Dim fDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        ' Big text centred horizontally on its baseline at (X, Y), on a caller-given layer and
        ' with colour index 4 fixed.
        Dim cDB As Database = fDoc.Database
        Using myT As Transaction = cDB.TransactionManager.StartTransaction
            Dim acBlkTbl As BlockTable = CType(myT.GetObject(cDB.BlockTableId, OpenMode.ForRead), BlockTable)
            Dim cCurSpace As BlockTableRecord = CType(myT.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)
            Dim cTextStyleTable As TextStyleTable = CType(myT.GetObject(cDB.TextStyleTableId, OpenMode.ForRead), TextStyleTable)
            Dim fDBText As New DBText
            fDBText.SetDatabaseDefaults()
            fDBText.HorizontalMode = TextHorizontalMode.TextCenter
            fDBText.AlignmentPoint = New Point3d(CDbl(X), CDbl(Y), 0)
            SET_TEXT_STYLE(fDBText, cTextStyleTable("STEXT"))
            fDBText.Height = SYS_D_TextH_BIG
            fDBText.TextString = tText
            fDBText.WidthFactor = 0.75
            fDBText.Layer = tLayer
            fDBText.ColorIndex = 4
            cCurSpace.AppendEntity(fDBText)
            myT.AddNewlyCreatedDBObject(fDBText, True)
            myT.Commit()
        End Using
    End Sub
    ' Viet Big_Text theo layer
    Public Sub Add_Text_M_BIGText_with_Layer_WFactor(ByVal X As Decimal, ByVal Y As Decimal, ByVal tText As String, ByVal tLayer As String, ByVal WFactor As Decimal)
        ' In the center
        Dim fDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        ' Variant of Add_Text_M_BIGText_With_Layer in which the caller sets the width factor
        ' instead of the fixed 0.75.
        Dim cDB As Database = fDoc.Database
        Using myT As Transaction = cDB.TransactionManager.StartTransaction
            Dim acBlkTbl As BlockTable = CType(myT.GetObject(cDB.BlockTableId, OpenMode.ForRead), BlockTable)
            Dim cCurSpace As BlockTableRecord = CType(myT.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)
            Dim cTextStyleTable As TextStyleTable = CType(myT.GetObject(cDB.TextStyleTableId, OpenMode.ForRead), TextStyleTable)
            Dim fDBText As New DBText
            fDBText.SetDatabaseDefaults()
            fDBText.HorizontalMode = TextHorizontalMode.TextCenter
            fDBText.AlignmentPoint = New Point3d(CDbl(X), CDbl(Y), 0)
            SET_TEXT_STYLE(fDBText, cTextStyleTable("STEXT"))
            fDBText.Height = SYS_D_TextH_BIG
            fDBText.TextString = tText
            fDBText.WidthFactor = WFactor
            fDBText.Layer = tLayer
            fDBText.ColorIndex = 4
            cCurSpace.AppendEntity(fDBText)
            myT.AddNewlyCreatedDBObject(fDBText, True)
            myT.Commit()
        End Using
    End Sub

    ' Cho text font MID_TEXT (0.5) theo layer
    Public Sub Add_Text_R_MIDText_2(ByVal X As Decimal, ByVal Y As Decimal, ByVal tText As String, ByVal tLayer As String)
        ' At Vertices
        Dim fDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        ' Mid-height text right-aligned on its baseline, so the string ends at X and grows to the
        ' left; the width factor is fixed at 0.6.
        Dim cDB As Database = fDoc.Database
        Using myT As Transaction = cDB.TransactionManager.StartTransaction
            Dim acBlkTbl As BlockTable = CType(myT.GetObject(cDB.BlockTableId, OpenMode.ForRead), BlockTable)
            Dim cCurSpace As BlockTableRecord = CType(myT.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)
            Dim cTextStyleTable As TextStyleTable = CType(myT.GetObject(cDB.TextStyleTableId, OpenMode.ForRead), TextStyleTable)
            Dim fDBText As New DBText
            fDBText.SetDatabaseDefaults()
            fDBText.HorizontalMode = TextHorizontalMode.TextRight
            fDBText.AlignmentPoint = New Point3d(CDbl(X), CDbl(Y), 0)
            SET_TEXT_STYLE(fDBText, cTextStyleTable("STEXT"))
            fDBText.Height = SYS_D_TextH_MID
            fDBText.TextString = tText
            fDBText.WidthFactor = 0.6
            fDBText.Layer = tLayer
            cCurSpace.AppendEntity(fDBText)
            myT.AddNewlyCreatedDBObject(fDBText, True)
            myT.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Draws the number inside a bar bubble: small text centred both ways on the point
    ''' Add_Circle_ST uses, so the digits sit in the middle of that circle.
    ''' </summary>
    Public Sub Add_Text_ST(ByVal X As Decimal, ByVal Y As Decimal, ByVal tText As String)
        ' In the center
        Dim fDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim cDB As Database = fDoc.Database
        Using myT As Transaction = cDB.TransactionManager.StartTransaction
            Dim acBlkTbl As BlockTable = CType(myT.GetObject(cDB.BlockTableId, OpenMode.ForRead), BlockTable)
            Dim cCurSpace As BlockTableRecord = CType(myT.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)
            Dim cTextStyleTable As TextStyleTable = CType(myT.GetObject(cDB.TextStyleTableId, OpenMode.ForRead), TextStyleTable)
            Dim fDBText As New DBText
            fDBText.SetDatabaseDefaults()
            fDBText.HorizontalMode = TextHorizontalMode.TextCenter
            fDBText.VerticalMode = TextVerticalMode.TextVerticalMid
            fDBText.AlignmentPoint = New Point3d(CDbl(X), CDbl(Y), 0)
            SET_TEXT_STYLE(fDBText, cTextStyleTable("STEXT"))
            fDBText.Height = SYS_D_TextH_SM
            fDBText.TextString = tText
            fDBText.Layer = LA_TEXT()
            fDBText.WidthFactor = 0.75
            cCurSpace.AppendEntity(fDBText)
            myT.AddNewlyCreatedDBObject(fDBText, True)
            myT.Commit()
        End Using
    End Sub

    '========================================================================================
    ' Nhom ham ve BreakLine
    '========================================================================================
    ' Ve Breakline X
    Public Sub Add_BreakLineX(ByVal tX1, ByVal tX2, ByVal Y)
        ' Bat dau giao tac 
        Dim fDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        ' Draws a horizontal break line from tX1 to tX2 at height Y: a straight run with a
        ' Z-shaped jog at the midpoint, built as one six-vertex polyline on LA_KHAC.
        Dim cDB As Database = fDoc.Database
        Using myT As Transaction = cDB.TransactionManager.StartTransaction
            Dim acBlkTbl As BlockTable = CType(myT.GetObject(cDB.BlockTableId, OpenMode.ForRead), BlockTable)
            Dim cCurSpace As BlockTableRecord = CType(myT.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)
            'Lenh ve Break_Line
            Dim __X1 = Math.Min(tX1, tX2)
            ' Sorting the ends with Min and Max makes the result independent of argument order, so
            ' (10, 0) and (0, 10) draw the same line.
            Dim __X2 = Math.Max(tX1, tX2)
            Dim __X_Center As Decimal = (__X1 + __X2) / 2
            Dim __Width_Break As Decimal = SYS_D_TextH_SM
            ' The jog is one small text height wide and its peaks rise and fall by a 2.5th of that
            ' height; the same amount also extends the line past each end.
            Dim __Height_Break As Decimal = SYS_D_TextH_SM / 2.5
            Dim fPline As New Polyline
            fPline.SetDatabaseDefaults()
            fPline.AddVertexAt(0, New Point2d(CDbl(__X1 - __Height_Break), CDbl(Y)), 0, 0, 0)
            fPline.AddVertexAt(1, New Point2d(CDbl(__X_Center - __Width_Break / 2), CDbl(Y)), 0, 0, 0)
            fPline.AddVertexAt(2, New Point2d(CDbl(__X_Center - __Width_Break / 2), CDbl(Y + __Height_Break)), 0, 0, 0)
            fPline.AddVertexAt(3, New Point2d(CDbl(__X_Center + __Width_Break / 2), CDbl(Y - __Height_Break)), 0, 0, 0)
            fPline.AddVertexAt(4, New Point2d(CDbl(__X_Center + __Width_Break / 2), CDbl(Y)), 0, 0, 0)
            ' Example with small height 2.5, tX1 = 0, tX2 = 10, Y = 0: height 1, width 2.5, centre
            ' 5, giving vertices (-1, 0), (3.75, 0), (3.75, 1), (6.25, -1), (6.25, 0), (11, 0).
            fPline.AddVertexAt(5, New Point2d(CDbl(__X2 + __Height_Break), CDbl(Y)), 0, 0, 0)
            fPline.Layer = LA_KHAC()
            cCurSpace.AppendEntity(fPline)
            myT.AddNewlyCreatedDBObject(fPline, True)
            myT.Commit()
        End Using
    End Sub
    ' Ve BreakLine_Y
    Public Sub Add_BreakLineY(ByVal X, ByVal tY1, ByVal tY2)
        ' Bat dau giao tac 
        Dim fDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        ' Vertical counterpart of Add_BreakLineX, running from tY1 to tY2 at X with the jog
        ' crossing the centre sideways.
        Dim cDB As Database = fDoc.Database
        Using myT As Transaction = cDB.TransactionManager.StartTransaction
            Dim acBlkTbl As BlockTable = CType(myT.GetObject(cDB.BlockTableId, OpenMode.ForRead), BlockTable)
            Dim cCurSpace As BlockTableRecord = CType(myT.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)
            Dim __Y1 = Math.Min(tY1, tY2)
            Dim __Y2 = Math.Max(tY1, tY2)
            Dim __Y_Center As Decimal = (__Y1 + __Y2) / 2
            Dim __Width_Break As Decimal = SYS_D_TextH_SM / 2.5
            ' Relative to the X version the roles are swapped: here __Width_Break, a 2.5th of the
            ' small height, is both the sideways jog and the overshoot past each end, and
            ' __Height_Break, one small height, is the length of the jog along Y.
            Dim __Height_Break As Decimal = SYS_D_TextH_SM
            Dim fPline As New Polyline
            fPline.SetDatabaseDefaults()
            fPline.AddVertexAt(0, New Point2d(CDbl(X), CDbl(__Y1 - __Width_Break)), 0, 0, 0)
            fPline.AddVertexAt(1, New Point2d(CDbl(X), CDbl(__Y_Center - __Height_Break / 2)), 0, 0, 0)
            fPline.AddVertexAt(2, New Point2d(CDbl(X - __Width_Break), CDbl(__Y_Center - __Height_Break / 2)), 0, 0, 0)
            fPline.AddVertexAt(3, New Point2d(CDbl(X + __Width_Break), CDbl(__Y_Center + __Height_Break / 2)), 0, 0, 0)
            fPline.AddVertexAt(4, New Point2d(CDbl(X), CDbl(__Y_Center + __Height_Break / 2)), 0, 0, 0)
            ' Example with small height 2.5, X = 0, tY1 = 0, tY2 = 10: vertices (0, -1), (0,
            ' 3.75), (-1, 3.75), (1, 6.25), (0, 6.25), (0, 11).
            fPline.AddVertexAt(5, New Point2d(CDbl(X), CDbl(__Y2 + __Width_Break)), 0, 0, 0)
            fPline.Layer = LA_KHAC()
            cCurSpace.AppendEntity(fPline)
            myT.AddNewlyCreatedDBObject(fPline, True)
            myT.Commit()
        End Using
    End Sub

    '========================================================================================
    ' Nhom ham ve label
    '========================================================================================
    Public Sub Add_Axis_Bubble(ByVal X As Decimal, ByVal Y As Decimal, ByVal tLabel As Axis_Label_Info, Have_Leg As Boolean)
        ' Nothing is drawn for a disabled label. Otherwise a circle with radius equal to the mid
        ' text height goes around (X, Y) and the trimmed label is centred inside it.
        If tLabel.B_Enable Then
            Add_Circle(X, Y, SYS_D_TextH_MID, LA_KHAC())
            Add_Text_MC_MIDText(X, Y, tLabel.A_Axis_Label.Trim)
            If Have_Leg Then
                ' The optional leg starts at the top of the circle and rises 0.64 small heights.
                ' Example: a mid height of 5 and a small height of 2.5 give a leg from Y + 5 to Y
                ' + 6.6.
                Add_Line(X, Y + SYS_D_TextH_MID, X, Y + SYS_D_TextH_MID + (SYS_D_TextH_SM * 0.64), LA_KHAC())
            End If

        End If
    End Sub

    ''' <summary>
    ''' Draws a single bar callout: a horizontal leader from (X, Y) to one side, a numbered bubble
    ''' beyond its end, and the quantity-and-diameter text above the leader's middle.
    ''' </summary>
    Public Sub Add_Bar_Label(ByVal X As Decimal, ByVal Y As Decimal, ByVal SH As Integer, ByVal Fi As Integer, ByVal Quantity As Integer, ByVal tLeft As Boolean)
        ' The leader is 3.2 small heights long. With a small height of 2.5 that is 8; the bubble
        ' centre is one more height out, 10.5 from X, so its circle of radius 2.5 just touches the
        ' leader end, and the text sits 4 from X and 0.8 above Y.
        Dim lengthLine As Decimal = 3.2 * SYS_D_TextH_SM
        If tLeft Then
            Add_Line(X, Y, X - lengthLine, Y, LA_KHAC())
            ' tLeft only mirrors the offsets; both branches draw the same three parts.
            Add_SoThep(X - lengthLine - SYS_D_TextH_SM, Y, SH.ToString.Trim)
            ' %%c is the AutoCAD control code for the diameter sign, so quantity 4 and diameter 16
            ' display as 4⌀16; both integers are concatenated without padding.
            Add_Text_M_SMText((X - lengthLine / 2), (Y + 0.32 * SYS_D_TextH_SM), Quantity & "%%c" & Fi)
        Else
            Add_Line(X, Y, X + lengthLine, Y, LA_KHAC())
            Add_SoThep(X + lengthLine + SYS_D_TextH_SM, Y, SH.ToString.Trim)
            Add_Text_M_SMText((X + lengthLine / 2), (Y + 0.32 * SYS_D_TextH_SM), Quantity & "%%c" & Fi)
        End If
    End Sub

    ''' <summary>
    ''' Two-bar version of Add_Bar_Label: one leader, two bubbles stacked above and below its far
    ''' end, a text line above the leader for the first bar and one below it for the second.
    ''' </summary>
    Public Sub Add_Bar_Label_2(ByVal X As Decimal, ByVal Y As Decimal, ByVal SH1 As Integer, ByVal Fi1 As Integer, ByVal Quantity1 As Integer, ByVal SH2 As Integer, ByVal Fi2 As Integer, ByVal Quantity2 As Integer, ByVal tLeft As Boolean)
        '  Ve nhung thanh duoc noi Start_Stop_ID voi so
        Dim Leng_Line_To_SoThep As Decimal = 3.2 * SYS_D_TextH_SM
        If tLeft Then
            ' Here the leader reaches all the way to the bubbles' centre line, one small height
            ' past the 3.2-height length, so it ends where the two stacked circles touch.
            Add_Line(X, Y, X - Leng_Line_To_SoThep - SYS_D_TextH_SM, Y, LA_KHAC())
            ' The bubbles are centred one small height above and below Y; with a radius equal to
            ' that height they meet exactly at the leader end.
            Add_SoThep(X - Leng_Line_To_SoThep - SYS_D_TextH_SM, Y + SYS_D_TextH_SM, SH1.ToString.Trim)
            Add_Text_M_SMText((X - Leng_Line_To_SoThep / 2), (Y + 0.32 * SYS_D_TextH_SM), Quantity1 & "%%c" & Fi1)

            Add_SoThep(X - Leng_Line_To_SoThep - SYS_D_TextH_SM, Y - SYS_D_TextH_SM, SH2.ToString.Trim)
            ' The second text has its baseline 1.32 small heights below Y, so its top falls about
            ' 0.32 heights under the leader, mirroring the gap of the first text above it.
            Add_Text_M_SMText((X - Leng_Line_To_SoThep / 2), (Y - 1.32 * SYS_D_TextH_SM), Quantity2 & "%%c" & Fi2)
        Else
            Add_Line(X, Y, X + Leng_Line_To_SoThep + SYS_D_TextH_SM, Y, LA_KHAC())
            Add_SoThep(X + Leng_Line_To_SoThep + SYS_D_TextH_SM, Y + SYS_D_TextH_SM, SH1.ToString.Trim)
            Add_Text_M_SMText((X + Leng_Line_To_SoThep / 2), (Y + 0.32 * SYS_D_TextH_SM), Quantity1 & "%%c" & Fi1)

            Add_SoThep(X + Leng_Line_To_SoThep + SYS_D_TextH_SM, Y - SYS_D_TextH_SM, SH2.ToString.Trim)
            Add_Text_M_SMText((X + Leng_Line_To_SoThep / 2), (Y - 1.32 * SYS_D_TextH_SM), Quantity2 & "%%c" & Fi2)
        End If
    End Sub

    ''' <summary>
    ''' Single-bar callout for a bar drawn between X1 and X2: the line covers the whole bar and then
    ''' continues 3.2 small heights beyond the chosen end toward the bubble.
    ''' </summary>
    Public Sub Add_Bar_Label_by_2_Point(ByVal X1 As Decimal, ByVal X2 As Decimal, ByVal Y As Decimal, ByVal SH As Integer, ByVal Fi As Integer, ByVal Quantity As Integer, ByVal tLeft As Boolean)
        '  Lable được gán theo 2 điểm
        Dim lengthLine As Decimal = 3.2 * SYS_D_TextH_SM
        If tLeft Then
            ' On the left side the leader starts beyond X1 and runs to X2, so X1 is expected to be
            ' the left end; the bubble and text are placed relative to X1 alone.
            Add_Line(X1 - lengthLine, Y, X2, Y, LA_KHAC())
            Add_SoThep(X1 - lengthLine - SYS_D_TextH_SM, Y, SH.ToString.Trim)
            Add_Text_M_SMText((X1 - lengthLine / 2), (Y + 0.32 * SYS_D_TextH_SM), Quantity & "%%c" & Fi)
        Else
            ' On the right side the layout is taken from X2: the line runs from X1 to X2 plus the
            ' leader length, and the bubble centre sits one small height past that end.
            Add_Line(X1, Y, X2 + lengthLine, Y, LA_KHAC())
            Add_SoThep(X2 + lengthLine + SYS_D_TextH_SM, Y, SH.ToString.Trim)
            Add_Text_M_SMText((X2 + lengthLine / 2), (Y + 0.32 * SYS_D_TextH_SM), Quantity & "%%c" & Fi)
        End If
    End Sub

    ''' <summary>
    ''' Two-bar callout spanning X1 to X2, combining the stacked bubbles of Add_Bar_Label_2 with the
    ''' full-length line of Add_Bar_Label_by_2_Point.
    ''' </summary>
    Public Sub Add_Bar_Label_by_2_Point_2(ByVal X1 As Decimal, ByVal X2 As Decimal, ByVal Y As Decimal, ByVal SH1 As Integer, ByVal Fi1 As Integer, ByVal Quantity1 As Integer, ByVal SH2 As Integer, ByVal Fi2 As Integer, ByVal Quantity2 As Integer, ByVal tLeft As Boolean)
        Dim Leng_Line_To_SoThep As Decimal = 3.2 * SYS_D_TextH_SM
        If tLeft Then
            Add_Line(X1 - Leng_Line_To_SoThep - SYS_D_TextH_SM, Y, X2, Y, LA_KHAC())

            Add_SoThep(X1 - Leng_Line_To_SoThep - SYS_D_TextH_SM, Y + SYS_D_TextH_SM, SH1.ToString.Trim)
            Add_Text_M_SMText((X1 - Leng_Line_To_SoThep / 2), (Y + 0.32 * SYS_D_TextH_SM), Quantity1 & "%%c" & Fi1)

            Add_SoThep(X1 - Leng_Line_To_SoThep - SYS_D_TextH_SM, Y - SYS_D_TextH_SM, SH2.ToString.Trim)
            ' The lower text sits 1.44 small heights below the line here, a little lower than the
            ' 1.32 used by Add_Bar_Label_2.
            Add_Text_M_SMText((X1 - Leng_Line_To_SoThep / 2), (Y - 1.44 * SYS_D_TextH_SM), Quantity2 & "%%c" & Fi2)
        Else
            Add_Line(X1, Y, X2 + Leng_Line_To_SoThep + SYS_D_TextH_SM, Y, LA_KHAC())

            Add_SoThep(X2 + Leng_Line_To_SoThep + SYS_D_TextH_SM, Y + SYS_D_TextH_SM, SH1.ToString.Trim)
            Add_Text_M_SMText((X2 + Leng_Line_To_SoThep / 2), (Y + 0.32 * SYS_D_TextH_SM), Quantity1 & "%%c" & Fi1)

            Add_SoThep(X2 + Leng_Line_To_SoThep + SYS_D_TextH_SM, Y - SYS_D_TextH_SM, SH2.ToString.Trim)
            Add_Text_M_SMText((X2 + Leng_Line_To_SoThep / 2), (Y - 1.44 * SYS_D_TextH_SM), Quantity2 & "%%c" & Fi2)
        End If
    End Sub
    '========================================================================================
    ' Nhom ham ve Cosd()
    '========================================================================================
    Public Sub Add_SoThep(ByVal X, ByVal Y, ByVal SoThep)
        ' A bar bubble is two entities drawn in two separate transactions: the circle first, then
        ' the number centred on it.
        Add_Circle_ST(X, Y)
        Add_Text_ST(X, Y, SoThep)
    End Sub

    ''' <summary>
    ''' Draws an elevation mark: the elevation block at (X, Y), a vertical tick, a horizontal
    ''' underline and the formatted elevation right-aligned above the underline, with all offsets
    ''' scaled by SYS_Draw_Scale.
    ''' </summary>
    Public Sub Add_CosCD(ByVal X As Decimal, ByVal Y As Decimal, ByVal EL As Decimal)
        Add_CosCD_Symbol(X, Y)
        Dim X_1 As Decimal = X + 3.5 * SYS_Draw_Scale
        Dim X_2 As Decimal = X + 3.5 * SYS_Draw_Scale - 3.0 * SYS_Draw_Scale
        ' With scale s the points are X_1 = X + 3.5s, X_2 = X + 0.5s and X_3 = X + 13.9s. Example:
        ' s = 1 and X = 0 put the tick at 3.5 and the underline from 0.5 to 13.9.
        Dim X_3 As Decimal = X + 3.5 * SYS_Draw_Scale - 3.0 * SYS_Draw_Scale + 13.4 * SYS_Draw_Scale
        Dim Y_1 As Decimal = Y
        Dim Y_2 As Decimal = Y + 10.0 * SYS_Draw_Scale
        Dim Y_Text As Decimal = Y + 4.6 * SYS_Draw_Scale
        ' The vertical tick runs from Y to Y + 10s at X_1, and the underline lies at Y + 4.6s.
        Add_Line(X_1, Y, X_1, Y_2, LA_KHAC())
        Add_Line(X_2, Y_Text, X_3, Y_Text, LA_KHAC())
        ' Rounding to three decimals happens before the text is built; the padding below looks for
        ' '.' as the decimal separator in the converted string.
        Dim __Text As String = Math.Round(EL, 3)
        ' Non-negative values get a leading '+' except zero. Examples: 12.5 becomes "12.5", then
        ' "+12.5", then "+12.500"; 7 becomes "+7" and then "+7.000"; 3.25 becomes "+3.25" and then
        ' "+3.250".
        If EL >= 0 Then
            If Microsoft.VisualBasic.Left(__Text, 1) = "." Then
                __Text = "+0" & __Text
            ElseIf EL > 0 Then
                __Text = "+" & __Text
            End If
            If Microsoft.VisualBasic.Left(Microsoft.VisualBasic.Right(__Text, 2), 1) = "." Then __Text = __Text & "00"
            If Microsoft.VisualBasic.Left(Microsoft.VisualBasic.Right(__Text, 3), 1) = "." Then __Text = __Text & "0"
            ' The three checks pad to three decimals: a '.' second from the end adds "00", a '.'
            ' third from the end adds "0", and if the fourth character from the end is still not
            ' '.', the value had no fraction and ".000" is appended.
            If Microsoft.VisualBasic.Left(Microsoft.VisualBasic.Right(__Text, 4), 1) <> "." Then __Text = __Text & ".000"
        Else
            ' Negative values keep the sign from the conversion; the "-." check only applies
            ' between -1 and 0 and restores a leading zero, and the same padding follows, so -2.5
            ' becomes "-2.500".
            If EL > -1 Then
                If Microsoft.VisualBasic.Left(__Text, 2) = "-." Then
                    __Text = "-0" & Microsoft.VisualBasic.Right(__Text, Len(__Text) - 1)
                End If
            End If
            If Microsoft.VisualBasic.Left(Microsoft.VisualBasic.Right(__Text, 2), 1) = "." Then __Text = __Text & "00"
            If Microsoft.VisualBasic.Left(Microsoft.VisualBasic.Right(__Text, 3), 1) = "." Then __Text = __Text & "0"
            If Microsoft.VisualBasic.Left(Microsoft.VisualBasic.Right(__Text, 4), 1) <> "." Then __Text = __Text & ".000"
        End If
        ' Zero gets the %%p control code, the plus-minus sign, so it reads ±0.000.
        If EL = 0 Then __Text = "%%p" & __Text
        ' The text ends at X_3 and its baseline sits SYS_D_TextFoot above the underline.
        Add_Text_R_CAODO(X_3, Y_Text + SYS_D_TextFoot, __Text)
    End Sub
    ''' <summary>
    ''' Inserts a reference to the BLOCK.COS definition at (X, Y) on LA_KHAC.
    ''' </summary>
    Public Sub Add_CosCD_Symbol(ByVal X As Decimal, ByVal Y As Decimal)
        Dim fDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim cDB As Database = fDoc.Database
        Using myT As Transaction = cDB.TransactionManager.StartTransaction
            Dim acBlkTbl As BlockTable = CType(myT.GetObject(cDB.BlockTableId, OpenMode.ForRead), BlockTable)
            Dim cCurSpace As BlockTableRecord = CType(myT.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)
            ' The block definition must already be in the drawing's block table; the indexer
            ' throws if the name is missing.
            Dim CosCD_ID As ObjectId = acBlkTbl("BLOCK.COS")
            Dim fRef As New BlockReference(New Point3d(CDbl(X), CDbl(Y), 0), CosCD_ID)
            fRef.Layer = LA_KHAC()
            ' The uniform scale is SYS_Draw_Scale / 25. Example: a drawing scale of 100 inserts
            ' the block at 4 times its defined size, and 25 inserts it at its defined size.
            fRef.ScaleFactors = New Scale3d((SYS_Draw_Scale / 25), (SYS_Draw_Scale / 25), (SYS_Draw_Scale / 25))
            cCurSpace.AppendEntity(fRef)
            myT.AddNewlyCreatedDBObject(fRef, True)
            myT.Commit()
        End Using
    End Sub

    '========================================================================================
    ' Nhom ham ve The_Hien_CD
    '========================================================================================
    Public Sub Add_Text_R_CAODO(ByVal X As Decimal, ByVal Y As Decimal, ByVal tText As String)
        ' At Vertices
        Dim fDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        ' Right-aligned small text for elevation values: it ends at (X, Y) and, with width factor
        ' 0.6, stays narrow as the string grows to the left.
        Dim cDB As Database = fDoc.Database
        Using myT As Transaction = cDB.TransactionManager.StartTransaction
            Dim acBlkTbl As BlockTable = CType(myT.GetObject(cDB.BlockTableId, OpenMode.ForRead), BlockTable)
            Dim cCurSpace As BlockTableRecord = CType(myT.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)
            Dim cTextStyleTable As TextStyleTable = CType(myT.GetObject(cDB.TextStyleTableId, OpenMode.ForRead), TextStyleTable)
            Dim fDBText As New DBText
            fDBText.SetDatabaseDefaults()
            fDBText.HorizontalMode = TextHorizontalMode.TextRight
            fDBText.AlignmentPoint = New Point3d(CDbl(X), CDbl(Y), 0)
            SET_TEXT_STYLE(fDBText, cTextStyleTable("STEXT"))
            fDBText.Height = SYS_D_TextH_SM
            fDBText.TextString = tText
            fDBText.WidthFactor = 0.6
            fDBText.Layer = LA_TEXT()
            cCurSpace.AppendEntity(fDBText)
            myT.AddNewlyCreatedDBObject(fDBText, True)
            myT.Commit()
        End Using
    End Sub

    '========================================================================================
    ' Nhom ham ve SNode, TC
    '========================================================================================
    ' Ve SNode by ID with Line
    Public Sub Add_SNode_by_ID_with_Line(ByVal X1 As Decimal, ByVal X2 As Decimal, ByVal Y As Decimal, ByVal DY As Decimal, ByVal ID As Integer, ByVal Bar_Num As Integer)
        ' Places the ID-th of Bar_Num evenly spaced node symbols between X1 and X2 together with
        ' its slanted leader, both calls using the same X formula.
        Add_SNode_by_ID(X1, X2, Y, ID, Bar_Num)
        Add_Line_SNode_by_ID(X1, X2, Y, DY, ID, Bar_Num)
    End Sub
    '================================================================================================
    Public Sub Add_SNode_by_ID(ByVal X1 As Decimal, ByVal X2 As Decimal, ByVal Y As Decimal, ByVal ID As Integer, ByVal Bar_Num As Integer)
        ' ID 1 falls on X1 and ID Bar_Num on X2. Example: X1 = 0, X2 = 300, Bar_Num = 4 gives a
        ' spacing of 100, so ID 3 lands at 200. Bar_Num must be at least 2, since 1 makes the
        ' Decimal division by zero throw.
        Dim X = (X2 - X1) / (Bar_Num - 1) * (ID - 1) + X1
        Add_SNode(X, Y)
    End Sub
    '================================================================================================
    Public Sub Add_SNode_with_Line(ByVal X1 As Decimal, ByVal Y As Decimal, ByVal DY As Decimal)
        ' Node symbol plus leader at a single known X, for callers that already have the position.
        Add_SNode(X1, Y)
        Add_Line_SNode(X1, Y, DY)
    End Sub
    '================================================================================================
    Public Sub Add_SNode(ByVal X As Decimal, ByVal Y As Decimal)
        Dim fDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim cDB As Database = fDoc.Database
        Using myT As Transaction = cDB.TransactionManager.StartTransaction
            Dim acBlkTbl As BlockTable = CType(myT.GetObject(cDB.BlockTableId, OpenMode.ForRead), BlockTable)
            Dim cCurSpace As BlockTableRecord = CType(myT.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)
            ' Inserts BLOCK.TC at (X, Y) on LA_TC; the block definition has to exist in the
            ' drawing.
            Dim SNode_ID As ObjectId = acBlkTbl("BLOCK.TC")
            Dim fRef As New BlockReference(New Point3d(CDbl(X), CDbl(Y), 0), SNode_ID)
            fRef.Layer = LA_TC()
            ' Same drawing-scale rule as the elevation symbol: factor SYS_Draw_Scale / 25 on all
            ' three axes.
            fRef.ScaleFactors = New Scale3d((SYS_Draw_Scale / 25), (SYS_Draw_Scale / 25), (SYS_Draw_Scale / 25))
            cCurSpace.AppendEntity(fRef)
            myT.AddNewlyCreatedDBObject(fRef, True)
            myT.Commit()
        End Using
    End Sub

    '========================================================================================
    ' Nhom ham ve CONKE
    '========================================================================================
    ' Line SNode by ID
    Public Sub Add_Line_SNode_by_ID(ByVal X1 As Decimal, ByVal X2 As Decimal, ByVal Y As Decimal, ByVal DY As Decimal, ByVal ID As Integer, ByVal Bar_Num As Integer)
        ' Computes the same evenly spaced X as Add_SNode_by_ID, so the leader starts exactly on
        ' the node it belongs to.
        Dim X = (X2 - X1) / (Bar_Num - 1) * (ID - 1) + X1
        Add_Line_SNode(X, Y, DY)
    End Sub
    Public Sub Add_Line_SNode(ByVal X As Decimal, ByVal Y As Decimal, ByVal DY As Decimal)
        ' The leader rises DY and leans left by half its height. Example: DY = 10 runs from (X, Y)
        ' to (X - 5, Y + 10), and a negative DY points down and left. DY = 0 gives a zero-length
        ' line, which Add_Line skips.
        Add_Line(X, Y, X - 0.5 * Math.Abs(DY), Y + DY, LA_KHAC())
    End Sub
    ' Khung CONKE
    Public Sub Add_CONKE(ByVal X1, ByVal Y1, ByVal X2, ByVal Y2)
        ' Draws a rectangle with corners (X1, Y1) and (X2, Y2); the first point is repeated at the
        ' end so the outline closes without the Closed flag being set.
        Dim __Pline_Array As New ArrayList
        __Pline_Array.Add(New Point2d(CDbl(X1), CDbl(Y1)))
        __Pline_Array.Add(New Point2d(CDbl(X1), CDbl(Y2)))
        __Pline_Array.Add(New Point2d(CDbl(X2), CDbl(Y2)))
        __Pline_Array.Add(New Point2d(CDbl(X2), CDbl(Y1)))
        __Pline_Array.Add(New Point2d(CDbl(X1), CDbl(Y1)))
        ' The rectangle goes on LA_TC with colour index 5 overriding the layer colour.
        Add_PLine_with_Layer_Color(__Pline_Array, LA_TC(), 5)
    End Sub
    ''' <summary>
    ''' Draws an open outline with rounded ends: a top edge from (X1, Y_Top) to (X2, Y_Top), two
    ''' bulged sides down to Y_Bot, and horizontal tails turning inward along Y_Bot.
    ''' </summary>
    Public Sub Add_CONKE_Moc(ByVal X1 As Decimal, ByVal Y_Top As Decimal, ByVal X2 As Decimal, ByVal Y_Bot As Decimal)
        ' The tail length equals the total height. Example: Y_Top = 50, Y_Bot = 0, X1 = 0, X2 =
        ' 400 give tails from (50, 0) to (0, 0) and from (400, 0) to (350, 0).
        Dim __Ota As Decimal = Y_Top - Y_Bot
        ' A negative bulge makes a bulged segment curve clockwise from its start vertex to the
        ' next; it is applied to the segments leaving vertex 1 and vertex 3.
        Dim c_bulge As Double = -1.0355
        Dim fDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim cDB As Database = fDoc.Database
        ' Bat dau giao tac
        Using myT As Transaction = cDB.TransactionManager.StartTransaction
            Dim acBlkTbl As BlockTable = CType(myT.GetObject(cDB.BlockTableId, OpenMode.ForRead), BlockTable)
            Dim cCurSpace As BlockTableRecord = CType(myT.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)
            Dim fPline As New Polyline
            fPline.SetDatabaseDefaults()
            fPline.AddVertexAt(0, New Point2d(CDbl(X1 + __Ota), CDbl(Y_Bot)), 0, 0, 0)
            fPline.AddVertexAt(1, New Point2d(CDbl(X1), CDbl(Y_Bot)), c_bulge, 0, 0)
            fPline.AddVertexAt(2, New Point2d(CDbl(X1), CDbl(Y_Top)), 0, 0, 0)
            ' The segments from vertex 1 to 2 and from vertex 3 to 4 are the two sides; because
            ' they carry the bulge they are drawn as arcs, while the tails and the top edge stay
            ' straight.
            fPline.AddVertexAt(3, New Point2d(CDbl(X2), CDbl(Y_Top)), c_bulge, 0, 0)
            fPline.AddVertexAt(4, New Point2d(CDbl(X2), CDbl(Y_Bot)), 0, 0, 0)
            fPline.AddVertexAt(5, New Point2d(CDbl(X2 - __Ota), CDbl(Y_Bot)), 0, 0, 0)
            fPline.Layer = LA_TD()
            ' Colour index 6 overrides the LA_TD layer colour for this outline.
            fPline.ColorIndex = 6
            ' Closed is set to False explicitly, so no segment joins the last tail back to the
            ' first.
            fPline.Closed = False
            cCurSpace.AppendEntity(fPline)
            myT.AddNewlyCreatedDBObject(fPline, True)
            myT.Commit()
        End Using
    End Sub

    '========================================================================================
    '  Nhom ham ve Mirror
    '========================================================================================
    ' Mirror Symbol
    Public Sub Add_Mirror_Symbol(ByVal X As Decimal, ByVal Y As Decimal)
        ' Inserts the BLOCK.MR symbol at (X, Y) on LA_KHAC at the block's own size, since unlike
        ' the node and elevation blocks no scale factors are set.
        Dim fDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim cDB As Database = fDoc.Database
        ' Bat dau giao tac
        Using myT As Transaction = cDB.TransactionManager.StartTransaction
            Dim acBlkTbl As BlockTable = CType(myT.GetObject(cDB.BlockTableId, OpenMode.ForRead), BlockTable)
            Dim cCurSpace As BlockTableRecord = CType(myT.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)

            'Lenh ve Mirror
            Dim Mirror_ID As ObjectId = acBlkTbl("BLOCK.MR")
            Dim fRef As New BlockReference(New Point3d(CDbl(X), CDbl(Y), 0), Mirror_ID)
            fRef.Layer = LA_KHAC()
            cCurSpace.AppendEntity(fRef)
            myT.AddNewlyCreatedDBObject(fRef, True)
            myT.Commit()
        End Using
    End Sub
    '========================================================================================
    '  Nhom ham ve Return_Value
    '========================================================================================
    Public Function Return_Selected_Text_Content() As String
        ' Khai norlazo bien de sau nay the hien noi dung du lieu
        SYS_GET_OUT = False
        ' Lets the user select objects through a filter that keeps only single-line TEXT, and
        ' returns the string of a selected text shaped like a dimension label; an empty string
        ' means none was found or the prompt was abandoned.
        Dim DSToBeTraced As String = ""

        Dim acEd As Editor = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor  'thiet lap doi tuong doc ban ve hien tai
        Dim aTypes(0) As Autodesk.AutoCAD.DatabaseServices.TypedValue
        ' DxfCode.Start with "TEXT" limits the selection to DBText entities, which is why the cast
        ' to DBText below can rely on the entity type.
        aTypes.SetValue(New Autodesk.AutoCAD.DatabaseServices.TypedValue(DxfCode.Start, "TEXT"), 0)
        '********************************************************************************
        Dim acSelFilter As SelectionFilter = New SelectionFilter(aTypes)
        ' GetSelection lets the user pick or window objects, and anything not matching the filter
        ' is left out of the set.
        Dim acSSPrompt As PromptSelectionResult = acEd.GetSelection(acSelFilter)
        '********************************************************************************
        If acSSPrompt.Status = PromptStatus.Cancel Then
            ' Cancel raises SYS_GET_OUT and returns the empty string before any transaction is
            ' started.
            SYS_GET_OUT = True
            Return DSToBeTraced
        End If
        '********************************************************************************
        Dim acSSet As SelectionSet = acSSPrompt.Value
        ' A selection result without a set is treated the same way as Cancel, abandoning the
        ' command.
        If acSSet Is Nothing Then
            SYS_GET_OUT = True
            Return DSToBeTraced
        End If
        Dim oCad As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim oDb As Database = oCad.Database
        Using tr As Transaction = oDb.TransactionManager.StartTransaction
            For Each acSSObj As SelectedObject In acSSet
                'UserSelected erased obj so ignore and continue
                If IsDBNull(acSSObj) Then Continue For
                ' Objects are opened only for read, so the commit after the loop changes nothing
                ' in the drawing.
                Dim acEnt As Entity = CType(tr.GetObject(acSSObj.ObjectId, OpenMode.ForRead), Entity)
                Dim _Text As DBText = CType(acEnt, DBText)
                ' A text qualifies when it contains "(", ")" and a lowercase "x" anywhere, for
                ' example "2(200x400)". When several qualify the loop keeps overwriting the
                ' result, so the one visited last in the selection set wins.
                Dim _Ds As String = _Text.TextString
                ' Kiem tra xem gia tri cua TEXT co phai la Dim hay khong
                If _Ds.IndexOf("(") >= 0 And _Ds.IndexOf(")") >= 0 And _Ds.IndexOf("x") >= 0 Then
                    DSToBeTraced = _Ds
                End If
            Next
            tr.Commit()
        End Using
        Return DSToBeTraced
    End Function

    ''' <summary>
    ''' Draws the closed outline of a main stirrup around a B × H section whose top-left corner is
    ''' (Xo, Yo) and which extends right and down. The outline lies SYS_Bar_Ao2 outside the section
    ''' and its four corners are rounded with radius SYS_Bar_Ao1.
    ''' </summary>
    Public Sub Add_Stirrup_Main(ByVal Xo As Decimal, ByVal Yo As Decimal, ByVal B As Decimal, ByVal H As Decimal, ByVal Full_Mode As Boolean)
        Dim fDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim cDB As Database = fDoc.Database
        Using myT As Transaction = cDB.TransactionManager.StartTransaction
            Dim acBlkTbl As BlockTable = CType(myT.GetObject(cDB.BlockTableId, OpenMode.ForRead), BlockTable)
            Dim cCurSpace As BlockTableRecord = CType(myT.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)
            Dim fPline As New Polyline
            fPline.SetDatabaseDefaults()
            ' The path starts on the left side just below the top corner, runs down, along the
            ' bottom, up the right side and back along the top, which is counter-clockwise, and
            ' vertex 8 repeats vertex 0 to close it.
            fPline.AddVertexAt(0, New Point2d(CDbl(Xo - SYS_Bar_Ao2), CDbl(Yo + SYS_Bar_Ao2 - SYS_Bar_Ao1)), 0, 0, 0)
            fPline.AddVertexAt(1, New Point2d(CDbl(Xo - SYS_Bar_Ao2), CDbl(Yo - H - SYS_Bar_Ao2 + SYS_Bar_Ao1)), 0, 0, 0)
            fPline.AddVertexAt(2, New Point2d(CDbl(Xo - SYS_Bar_Ao2 + SYS_Bar_Ao1), CDbl(Yo - H - SYS_Bar_Ao2)), 0, 0, 0)
            fPline.AddVertexAt(3, New Point2d(CDbl(Xo + B + SYS_Bar_Ao2 - SYS_Bar_Ao1), CDbl(Yo - H - SYS_Bar_Ao2)), 0, 0, 0)
            fPline.AddVertexAt(4, New Point2d(CDbl(Xo + B + SYS_Bar_Ao2), CDbl(Yo - H - SYS_Bar_Ao2 + SYS_Bar_Ao1)), 0, 0, 0)
            fPline.AddVertexAt(5, New Point2d(CDbl(Xo + B + SYS_Bar_Ao2), CDbl(Yo + SYS_Bar_Ao2 - SYS_Bar_Ao1)), 0, 0, 0)
            fPline.AddVertexAt(6, New Point2d(CDbl(Xo + B + SYS_Bar_Ao2 - SYS_Bar_Ao1), CDbl(Yo + SYS_Bar_Ao2)), 0, 0, 0)
            fPline.AddVertexAt(7, New Point2d(CDbl(Xo - SYS_Bar_Ao2 + SYS_Bar_Ao1), CDbl(Yo + SYS_Bar_Ao2)), 0, 0, 0)
            fPline.AddVertexAt(8, New Point2d(CDbl(Xo - SYS_Bar_Ao2), CDbl(Yo + SYS_Bar_Ao2 - SYS_Bar_Ao1)), 0, 0, 0)
            ' A bulge is tan(angle / 4), so 0.41421… (tan 22.5°) turns each corner segment into a
            ' 90° arc, and being positive on a counter-clockwise path the arcs bow outward.
            ' Example: with SYS_Bar_Ao1 = 10 the corner from (Xo - a2, Yo - H - a2 + 10) to (Xo -
            ' a2 + 10, Yo - H - a2) is a quarter circle of radius 10.
            fPline.SetBulgeAt(1, 0.41421356237309515)
            fPline.SetBulgeAt(3, 0.41421356237309515)
            fPline.SetBulgeAt(5, 0.41421356237309515)
            fPline.SetBulgeAt(7, 0.41421356237309515)
            fPline.Layer = LA_TD()
            cCurSpace.AppendEntity(fPline)
            myT.AddNewlyCreatedDBObject(fPline, True)
            myT.Commit()
        End Using
    End Sub
    ''' <summary>
    ''' Draws an open U-shaped stirrup over a B × H section with top-left corner (Xo, Yo): two legs
    ''' SYS_Bar_Ao2 outside the section sides, a bottom run SYS_Bar_Ao2 below it, and a hook at the
    ''' top of each leg.
    ''' </summary>
    Public Sub Add_Stirrup_Sub_U(ByVal Xo As Decimal, ByVal Yo As Decimal, ByVal B As Decimal, ByVal H As Decimal)
        Dim fDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim cDB As Database = fDoc.Database
        Using myT As Transaction = cDB.TransactionManager.StartTransaction
            Dim acBlkTbl As BlockTable = CType(myT.GetObject(cDB.BlockTableId, OpenMode.ForRead), BlockTable)
            Dim cCurSpace As BlockTableRecord = CType(myT.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)
            Dim fPline As New Polyline
            fPline.SetDatabaseDefaults()
            ' Vertices 0 to 2 form the left hook, a short drop of SYS_Bar_Ao2 inside the leg
            ' followed by a half circle over the top back to the outer leg; vertices 7 to 9 mirror
            ' this on the right.
            fPline.AddVertexAt(0, New Point2d(CDbl(Xo + SYS_Bar_Ao2), CDbl(Yo - SYS_Bar_Ao2)), 0, 0, 0)
            fPline.AddVertexAt(1, New Point2d(CDbl(Xo + SYS_Bar_Ao2), CDbl(Yo)), 0, 0, 0)
            fPline.AddVertexAt(2, New Point2d(CDbl(Xo - SYS_Bar_Ao2), CDbl(Yo)), 0, 0, 0)
            fPline.AddVertexAt(3, New Point2d(CDbl(Xo - SYS_Bar_Ao2), CDbl(Yo - H)), 0, 0, 0)
            fPline.AddVertexAt(4, New Point2d(CDbl(Xo), CDbl(Yo - H - SYS_Bar_Ao2)), 0, 0, 0)
            fPline.AddVertexAt(5, New Point2d(CDbl(Xo + B), CDbl(Yo - H - SYS_Bar_Ao2)), 0, 0, 0)
            fPline.AddVertexAt(6, New Point2d(CDbl(Xo + B + SYS_Bar_Ao2), CDbl(Yo - H)), 0, 0, 0)
            fPline.AddVertexAt(7, New Point2d(CDbl(Xo + B + SYS_Bar_Ao2), CDbl(Yo)), 0, 0, 0)
            fPline.AddVertexAt(8, New Point2d(CDbl(Xo + B - SYS_Bar_Ao2), CDbl(Yo)), 0, 0, 0)
            fPline.AddVertexAt(9, New Point2d(CDbl(Xo + B - SYS_Bar_Ao2), CDbl(Yo - SYS_Bar_Ao2)), 0, 0, 0)
            ' Bulge 1 is tan(45°), a half circle: the segment from (Xo + a2, Yo) to (Xo - a2, Yo)
            ' becomes a semicircle of radius SYS_Bar_Ao2 centred on (Xo, Yo) and bowing upward.
            ' The bottom corners at vertices 3 and 5 use the 90° bulge with the same radius.
            fPline.SetBulgeAt(1, 1)
            fPline.SetBulgeAt(3, 0.41421356237309515)
            fPline.SetBulgeAt(5, 0.41421356237309515)
            fPline.SetBulgeAt(7, 1)
            fPline.Layer = LA_TD()
            cCurSpace.AppendEntity(fPline)
            myT.AddNewlyCreatedDBObject(fPline, True)
            myT.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Draws a C-shaped tie of height H at Xo with hooks at top and bottom; Left_Site chooses
    ''' whether the open side faces right (True) or left (False).
    ''' </summary>
    Public Sub Add_Stirrup_Sub_C(ByVal Xo As Decimal, ByVal Yo As Decimal, ByVal H As Decimal, ByVal Left_Site As Boolean)
        Dim fDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim cDB As Database = fDoc.Database
        Using myT As Transaction = cDB.TransactionManager.StartTransaction
            Dim acBlkTbl As BlockTable = CType(myT.GetObject(cDB.BlockTableId, OpenMode.ForRead), BlockTable)
            Dim cCurSpace As BlockTableRecord = CType(myT.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)
            Dim fPline As New Polyline
            fPline.SetDatabaseDefaults()
            ' In the left case the positive half-circle bulges at vertices 1 and 3 curve the hooks
            ' over the top and under the bottom, with the straight back at Xo - SYS_Bar_Ao2.
            If Left_Site Then
                fPline.AddVertexAt(0, New Point2d(CDbl(Xo + SYS_Bar_Ao2), CDbl(Yo - SYS_Bar_Ao2)), 0, 0, 0)
                fPline.AddVertexAt(1, New Point2d(CDbl(Xo + SYS_Bar_Ao2), CDbl(Yo)), 0, 0, 0)
                fPline.AddVertexAt(2, New Point2d(CDbl(Xo - SYS_Bar_Ao2), CDbl(Yo)), 0, 0, 0)
                fPline.AddVertexAt(3, New Point2d(CDbl(Xo - SYS_Bar_Ao2), CDbl(Yo - H)), 0, 0, 0)
                fPline.AddVertexAt(4, New Point2d(CDbl(Xo + SYS_Bar_Ao2), CDbl(Yo - H)), 0, 0, 0)
                fPline.AddVertexAt(5, New Point2d(CDbl(Xo + SYS_Bar_Ao2), CDbl(Yo - H + SYS_Bar_Ao2)), 0, 0, 0)
                fPline.SetBulgeAt(1, 1)
                fPline.SetBulgeAt(3, 1)
            Else
                ' Only the right-hand case adds a separate straight line at Xo + SYS_Bar_Ao2 from
                ' Yo down to Yo - H. It is drawn by Add_Line while this transaction is open, so it
                ' runs as a nested transaction and is kept only when this one commits.
                Add_Line(Xo + SYS_Bar_Ao2, Yo, Xo + SYS_Bar_Ao2, Yo - H, LA_TD())
                fPline.AddVertexAt(0, New Point2d(CDbl(Xo - SYS_Bar_Ao2), CDbl(Yo - SYS_Bar_Ao2)), 0, 0, 0)
                fPline.AddVertexAt(1, New Point2d(CDbl(Xo - SYS_Bar_Ao2), CDbl(Yo)), 0, 0, 0)
                fPline.AddVertexAt(2, New Point2d(CDbl(Xo + SYS_Bar_Ao2), CDbl(Yo)), 0, 0, 0)
                fPline.AddVertexAt(3, New Point2d(CDbl(Xo + SYS_Bar_Ao2), CDbl(Yo - H)), 0, 0, 0)
                fPline.AddVertexAt(4, New Point2d(CDbl(Xo - SYS_Bar_Ao2), CDbl(Yo - H)), 0, 0, 0)
                fPline.AddVertexAt(5, New Point2d(CDbl(Xo - SYS_Bar_Ao2), CDbl(Yo - H + SYS_Bar_Ao2)), 0, 0, 0)
                ' Negative bulges reverse the arc direction, so the mirrored hooks still curve
                ' over the top and under the bottom.
                fPline.SetBulgeAt(1, -1)
                fPline.SetBulgeAt(3, -1)
            End If

            fPline.Layer = LA_TD()
            cCurSpace.AppendEntity(fPline)
            myT.AddNewlyCreatedDBObject(fPline, True)
            myT.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Draws a straight tie of length B along Yo with a half-circle hook at each end, each hook
    ''' finishing in a short return of SYS_Bar_Ao2 toward the middle.
    ''' </summary>
    Public Sub Add_Stirrup_Typical(ByVal Xo As Decimal, ByVal Yo As Decimal, ByVal B As Decimal)
        Dim fDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim cDB As Database = fDoc.Database
        Using myT As Transaction = cDB.TransactionManager.StartTransaction
            Dim acBlkTbl As BlockTable = CType(myT.GetObject(cDB.BlockTableId, OpenMode.ForRead), BlockTable)
            Dim cCurSpace As BlockTableRecord = CType(myT.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)
            Dim fPline As New Polyline
            fPline.SetDatabaseDefaults()
            ' The path starts inside the left hook at Yo - SYS_Bar_Ao2, loops up around Xo to the
            ' top run at Yo + SYS_Bar_Ao2, crosses to Xo + B, loops down and returns inward.
            fPline.AddVertexAt(0, New Point2d(CDbl(Xo + SYS_Bar_Ao2), CDbl(Yo - SYS_Bar_Ao2)), 0, 0, 0)
            fPline.AddVertexAt(1, New Point2d(CDbl(Xo), CDbl(Yo - SYS_Bar_Ao2)), 0, 0, 0)
            fPline.AddVertexAt(2, New Point2d(CDbl(Xo), CDbl(Yo + SYS_Bar_Ao2)), 0, 0, 0)
            fPline.AddVertexAt(3, New Point2d(CDbl(Xo + B), CDbl(Yo + SYS_Bar_Ao2)), 0, 0, 0)
            fPline.AddVertexAt(4, New Point2d(CDbl(Xo + B), CDbl(Yo - SYS_Bar_Ao2)), 0, 0, 0)
            fPline.AddVertexAt(5, New Point2d(CDbl(Xo + B - SYS_Bar_Ao2), CDbl(Yo - SYS_Bar_Ao2)), 0, 0, 0)
            ' Bulge -1 makes both semicircles run clockwise, so the left one bows out to the left
            ' of Xo and the right one to the right of Xo + B, each with radius SYS_Bar_Ao2.
            ' Example: with SYS_Bar_Ao2 = 5 the left hook reaches X = Xo - 5.
            fPline.SetBulgeAt(1, -1)
            fPline.SetBulgeAt(3, -1)
            fPline.Layer = LA_TD()
            cCurSpace.AppendEntity(fPline)
            myT.AddNewlyCreatedDBObject(fPline, True)
            myT.Commit()
        End Using
    End Sub

End Module
