' Draws an axis-grid plan into the active AutoCAD drawing from two ListViews, reading axis offsets
' from each row's third column. Drawing_MBLUOI_dbs first makes sure a dimension style exists for
' the drawing scale. For each row it then draws a Center-linetype axis line, chain dimensions
' between neighbouring axes, exploded label blocks and the axis names, and it finishes with
' overall dimensions and a title. Each drawing helper opens and commits its own transaction and
' returns a copy that is not resident in the database, and the caller collects these copies.
' Increase1 produces successive axis names.
Imports System.Text
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.LayerManager
Imports Application = Autodesk.AutoCAD.ApplicationServices.Core.Application

Module mdl_MatBangLuoi
    ''' <summary>
    ''' Creates the dimension style named SYS_DIMSTYLE followed by the scale only when it is
    ''' missing, then makes it current either way. Sizes scale linearly: at Draw_Scale 100 the text
    ''' height is 250, the arrow size, baseline spacing, extension and dimension-line extensions are
    ''' 125, and the text gap is 62.5. AddDim_MBM later looks the style up by this same name.
    ''' </summary>
    Public Sub Khoi_Tao_Dim_Style_MBL(Draw_Scale As Integer)
        Call [mdl_setup_sxcad].Khoi_Tao_layer()
        ' Zero or negative scales fall back to 50, so the style is then named with 50 rather than
        ' with the value the caller passed.
        If Draw_Scale <= 0 Then Draw_Scale = 50
        Dim Draw_ScaleF As Double = 1.0#
        ' The document lock is needed because the method writes to the dimension style table and
        ' to database header variables.
        Using (Curs.Document.LockDocument)
            Dim doc As Document = Application.DocumentManager.MdiActiveDocument
            Dim db As Database = doc.Database
            Using tr As Transaction = db.TransactionManager.StartTransaction()
                Dim dst As DimStyleTable = CType(tr.GetObject(db.DimStyleTableId, OpenMode.ForWrite), DimStyleTable)
                Dim tst As TextStyleTable = CType(tr.GetObject(db.TextStyleTableId, OpenMode.ForRead), TextStyleTable)
                Dim bt As BlockTable = CType(tr.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
                Dim dimStyleName As String = SYS_DIMSTYLE & Draw_Scale
                Dim dimstyleId As ObjectId = ObjectId.Null
                ' Tạo mới DimStyle
                If Not dst.Has(dimStyleName) Then
                    Dim dstr As New DimStyleTableRecord
                    dstr.Name = dimStyleName
                    With dstr
                        .Dimtxsty = tst(SYS_TEXTSTYLE_SXC)
                        Dim lt As LayerTable = CType(tr.GetObject(db.LayerTableId, OpenMode.ForRead), LayerTable)
                        ' Text and line colours are copied from the text and dimension layers only
                        ' when those layers exist; otherwise the new style keeps its default
                        ' colours.
                        If lt.Has(LA_TEXT()) Then
                            Dim layerRecNetCL As LayerTableRecord = CType(tr.GetObject(lt(LA_TEXT()), OpenMode.ForRead), LayerTableRecord)
                            dstr.Dimclrt = layerRecNetCL.Color
                        End If
                        .Dimtxt = 2.5 * Draw_Scale
                        .Dimlfac = 1 / Draw_ScaleF
                        .Dimasz = 2.5 * Draw_Scale / 2
                        .Dimdli = 2.5 * Draw_Scale / 2
                        .Dimexe = 2.5 * Draw_Scale / 2
                        .Dimdle = 2.5 * Draw_Scale / 2
                        .Dimgap = 2.5 * Draw_Scale / 4
                        If lt.Has(LA_DIM()) Then
                            Dim layerRecN As LayerTableRecord = CType(tr.GetObject(lt(LA_DIM()), OpenMode.ForRead), LayerTableRecord)
                            dstr.Dimclre = layerRecN.Color
                            dstr.Dimclrd = layerRecN.Color
                        End If
                        .Dimtofl = True : .Dimtix = True : .Dimtmove = 2
                        .Dimtad = 1 : .Dimtih = False : .Dimtoh = False
                        .Dimtzin = 13 : .Dimzin = 13 : .Dimdec = 0
                        ' The arrow and leader blocks are assigned only when those block
                        ' definitions are already present in the drawing.
                        If bt.Has("_ArchTick") Then .Dimblk = bt("_ArchTick")
                        If bt.Has("_Dot") Then .Dimldrblk = bt("_Dot")
                    End With
                    dst.Add(dstr)
                    tr.AddNewlyCreatedDBObject(dstr, True)
                    dimstyleId = dstr.ObjectId
                Else
                    dimstyleId = dst(dimStyleName)
                End If
                db.Dimstyle = dimstyleId
                ' Assigning db.Dimstyle alone does not refresh the current dimension variables, so
                ' the style record's values are also pushed into the header.
                db.SetDimstyleData(CType(tr.GetObject(dimstyleId, OpenMode.ForRead), DimStyleTableRecord))
                tr.Commit()
            End Using
        End Using
    End Sub
    ''' <summary>
    ''' Returns copies of everything it draws; the drawn originals are already committed to model
    ''' space or the current space by the helpers. Both ListViews must be non-empty, because the
    ''' last row supplies the grid extent, and column 2 of every row must parse as a number.
    ''' </summary>
    Public Function Drawing_MBLUOI_dbs(Liv_X As ListView, Liv_Y As ListView, tbxname As String, tbyname As String, tylebv As Double, Optional tenbv As String = "%%UMẶT BẰNG LƯỚI TRỤC") As DBObjectCollection
        Call Khoi_Tao_Dim_Style_MBL(CInt(tylebv))
        Dim kytusbxname As String = If(String.IsNullOrEmpty(tbxname), "", tbxname)
        Dim kytusbyname As String = If(String.IsNullOrEmpty(tbyname), "", tbyname)
        ' cscdim is the label text height and TL is the scale factor for the label blocks. At
        ' tylebv 100, cscdim is 250, TL is about 0.833, kcX and kcY are 833, kcA is 1666 and kcB
        ' is 2500. These values set how far the dimension lines and axis bubbles sit outside the
        ' grid.
        Dim cscdim As Double = tylebv * 2.5
        Dim TL As Double = cscdim / 300
        Dim lstKetQua As New DBObjectCollection()
        ' The grid extents come from the last row only; CInt rounds the parsed value to the
        ' nearest whole number, with halves going to even.
        Dim dcx As Integer = CInt(Double.Parse(Liv_X.Items(Liv_X.Items.Count - 1).SubItems(2).Text.ToString))
        Dim dcy As Integer = CInt(Double.Parse(Liv_Y.Items(Liv_Y.Items.Count - 1).SubItems(2).Text.ToString))
        Dim kcX As Integer = CInt(1000 * TL)
        Dim kcY As Integer = CInt(1000 * TL)
        Dim kcA As Integer = CInt(1000 * TL + kcY)
        Dim kcB As Integer = CInt(1000 * TL + 1000 * TL + kcY)
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Dim obj As DBObject
        Dim lstBlock As New DBObjectCollection
        ' The application name must be registered before any Grid xdata is attached to the lines.
        Call Xdatas.AddRegApp("sxCAD.MBKC.Grid")
        Using tr As Transaction = db.TransactionManager.StartTransaction()
            ' Truc doc
            For i As Integer = 0 To Liv_Y.Items.Count - 1
                ' Without a starting name, ToABCD supplies one per index. With a starting name, it
                ' is used as is and then bumped with characteronly set, so "A" gives "B" and "A1"
                ' gives "A2".
                Dim tenTruc As String = If(String.IsNullOrEmpty(kytusbyname), ToABCD(i, True), kytusbyname)
                If Not String.IsNullOrEmpty(kytusbyname) Then kytusbyname = Increase1(kytusbyname, 1, True)
                Dim yTruc As Integer = CInt(Liv_Y.Items(i).SubItems(2).Text)
                obj = AddlineDut_MBL(-kcX, yTruc, dcx + kcX, yTruc, 30, pt.X, pt.Y)
                If obj IsNot Nothing Then
                    Call Xdatas.AddXdata(obj, "sxCAD.MBKC.Grid", {tenTruc, 0, Point3d.Origin})
                    lstKetQua.Add(obj)
                End If
                ' Chain dimensions exist only between consecutive rows, so n rows give n-1
                ' segments on each side. AddDim_MBM takes absolute points, which is why pt is
                ' added here but not in the line and block helpers.
                If i < Liv_Y.Items.Count - 1 Then
                    Dim a As Decimal = CDec(Liv_Y.Items(i).SubItems(2).Text)
                    Dim b As Decimal = CDec(Liv_Y.Items(i + 1).SubItems(2).Text)
                    obj = AddDim_MBM(pt.X - kcY, pt.Y + a, pt.X - kcY,
                                pt.Y + b, pt.X - kcA, pt.Y, 90, tylebv)
                    If obj IsNot Nothing Then lstKetQua.Add(obj)
                    obj = AddDim_MBM(pt.X + kcY + dcx, pt.Y + a,
                     pt.X + kcY + dcx, pt.Y + b, pt.X + kcA + dcx, pt.Y, 90, tylebv)
                    If obj IsNot Nothing Then lstKetQua.Add(obj)
                End If
                ' The label block is exploded and each piece is scaled by TL, so the bubble grows
                ' with the drawing scale. The left block sits kcB plus kcY outside the grid and
                ' the right block sits kcB beyond dcx.
                lstBlock = Insert_Block_MBL(-kcB - kcY, yTruc, "SXC_TRUCX", pt.X, pt.Y)
                For Each entt As Entity In lstBlock
                    lstKetQua.Add(entt)
                    ScaleEntity(entt, -kcB - kcY, yTruc, TL)
                Next
                lstBlock = Insert_Block_MBL(kcB + dcx, yTruc, "SXC_TRUCX", pt.X, pt.Y)
                For Each entt As Entity In lstBlock
                    lstKetQua.Add(entt)
                    ScaleEntity(entt, kcB + dcx, yTruc, TL)
                Next
                ' Each name is placed half of kcY to the right of its block's insertion point, on
                ' both the left and the right side.
                obj = AddtextMidCenter_MBL(pt.X - kcB - kcY + kcY * 0.5, pt.Y + yTruc, cscdim, tenTruc, 0.7)
                If obj IsNot Nothing Then lstKetQua.Add(obj)
                obj = AddtextMidCenter_MBL(pt.X + kcB + dcx + kcY - kcY * 0.5, pt.Y + yTruc, cscdim, tenTruc, 0.7)
                If obj IsNot Nothing Then lstKetQua.Add(obj)
            Next
            ' The overall dimension spans 0 to dcy and sits further out, at kcB, than the chain
            ' dimensions at kcA.
            obj = AddDim_MBM(pt.X - kcY, pt.Y, pt.X - kcY, pt.Y + dcy, pt.X - kcB, pt.Y, 90, tylebv)
            If obj IsNot Nothing Then lstKetQua.Add(obj)
            obj = AddDim_MBM(pt.X + kcY + dcx, pt.Y, pt.X + kcY + dcx, pt.Y + dcy, pt.X + kcB + dcx, pt.Y, 90, tylebv)
            If obj IsNot Nothing Then lstKetQua.Add(obj)
            ' Truc ngang
            Dim kc As Integer = CInt(1000 * TL)
            Dim kcXX As Integer = CInt(1000 * TL + kc)
            Dim kcYY As Integer = CInt(1000 * TL + 1000 * TL + kc)
            For j As Integer = 0 To Liv_X.Items.Count - 1
                Dim tenTruc As String = If(String.IsNullOrEmpty(kytusbxname), (j + 1).ToString, kytusbxname)
                If Not String.IsNullOrEmpty(kytusbxname) Then kytusbxname = Increase1(kytusbxname, 1, True)
                Dim xTruc As Integer = CInt(Liv_X.Items(j).SubItems(2).Text)
                Dim lineH As Line = AddlineDut_MBL(xTruc, -kcX, xTruc, dcy + kcX, 30, pt.X, pt.Y)
                If lineH IsNot Nothing Then
                    lstKetQua.Add(lineH)
                    Call Xdatas.AddXdata(lineH, "sxCAD.MBKC.Grid", {tenTruc, 0, Point3d.Origin})
                End If
                If j < Liv_X.Items.Count - 1 Then
                    Dim a As Decimal = CDec(Liv_X.Items(j).SubItems(2).Text)
                    Dim b As Decimal = CDec(Liv_X.Items(j + 1).SubItems(2).Text)
                    obj = AddDim_MBM(pt.X + a, pt.Y - kc, pt.X + b, pt.Y - kc, pt.X, pt.Y - kcXX, 0, tylebv)
                    If obj IsNot Nothing Then lstKetQua.Add(obj)
                    obj = AddDim_MBM(pt.X + a, pt.Y + dcy + kc, pt.X + b, pt.Y + dcy + kc, pt.X, pt.Y + dcy + kcXX, 0, tylebv)
                    If obj IsNot Nothing Then lstKetQua.Add(obj)
                End If
                lstBlock = Insert_Block_MBL(xTruc, -kcYY, "SXC_TRUCY", pt.X, pt.Y)
                For Each entt As Entity In lstBlock
                    lstKetQua.Add(entt)
                    ScaleEntity(entt, xTruc, -kcYY, TL)
                Next
                ' The top block is placed kc further out than the mirror of the bottom block, and
                ' each name is placed half of kc below its block's insertion point.
                lstBlock = Insert_Block_MBL(xTruc, kc + dcy + kcYY, "SXC_TRUCY", pt.X, pt.Y)
                For Each entt As Entity In lstBlock
                    lstKetQua.Add(entt)
                    ScaleEntity(entt, xTruc, kc + dcy + kcYY, TL)
                Next
                obj = AddtextMidCenter_MBL(pt.X + xTruc, pt.Y - kcYY - kc * 0.5, cscdim, tenTruc, 0.7)
                If obj IsNot Nothing Then lstKetQua.Add(obj)
                obj = AddtextMidCenter_MBL(pt.X + xTruc, pt.Y + dcy + kcYY + kc * 0.5, cscdim, tenTruc, 0.7)
                If obj IsNot Nothing Then lstKetQua.Add(obj)
            Next
            obj = AddDim_MBM(pt.X, pt.Y - kc, pt.X + dcx, pt.Y - kc, pt.X, pt.Y - kcYY, 0, tylebv)
            If obj IsNot Nothing Then lstKetQua.Add(obj)
            obj = AddDim_MBM(pt.X, pt.Y + dcy + kc, pt.X + dcx, pt.Y + dcy + kc, pt.X, pt.Y + dcy + kcYY, 0, tylebv)
            If obj IsNot Nothing Then lstKetQua.Add(obj)
            '-------------------Ten bo vr chinh
            obj = AddtextMidCenter_MBL(pt.X + dcx / 2, pt.Y - kcYY - 10 * cscdim, cscdim * 1.5, tenbv, 1)
            If obj IsNot Nothing Then lstKetQua.Add(obj)
            ' The outer transaction is never written to, because every entity was added and
            ' committed inside the helpers' own transactions.
            tr.Dispose()
        End Using
        Return lstKetQua
    End Function
    ''' <summary>
    ''' Inserts the block at (x1+x0, y1+y0), explodes it into model space through
    ''' ExplodeToOwnerSpace, then erases the reference. The returned collection holds the separate,
    ''' non-resident pieces from Explode. Any exception, such as a block name missing from the block
    ''' table, leaves nothing committed and returns an empty collection.
    ''' </summary>
    Public Function Insert_Block_MBL(x1 As Double, y1 As Double, Block_Name As String, x0 As Double, y0 As Double) As DBObjectCollection
        Dim lstblock As New DBObjectCollection()
        Try
            Dim doc As Document = Application.DocumentManager.MdiActiveDocument
            Dim db As Database = doc.Database
            Using tr As Transaction = db.TransactionManager.StartTransaction()
                ' get block table from the Database
                Dim bt As BlockTable = CType(tr.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
                ' insert the block into model space
                Dim btr As BlockTableRecord = CType(tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)
                Dim blkID As ObjectId = bt(Block_Name)
                Dim bkr As BlockReference = New BlockReference(New Point3d(x1 + x0, y1 + y0, 0), blkID)
                btr.AppendEntity(bkr)
                tr.AddNewlyCreatedDBObject(bkr, True)
                bkr.Explode(lstblock)
                bkr.ExplodeToOwnerSpace()
                bkr.Erase()
                tr.Commit()
            End Using
        Catch ex As Exception
        End Try
        Return lstblock
    End Function
    ''' <summary>
    ''' Uses the working database rather than the active document. With centre and middle alignment,
    ''' AutoCAD positions the text from AlignmentPoint, so that point must be set as well as
    ''' Position. Returns Nothing on any failure.
    ''' </summary>
    Public Function AddtextMidCenter_MBL(ByVal x1 As Double, ByVal y1 As Double, ByVal Height As Double, ByVal NameText As String, ByVal WidthF As Double) As DBObject
        Dim doitg As DBObject = Nothing
        Try
            Using tr As Transaction = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction
                Dim bt As BlockTable = CType(tr.GetObject(HostApplicationServices.WorkingDatabase.BlockTableId, OpenMode.ForRead), BlockTable)
                Dim btr As BlockTableRecord = CType(tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)
                Dim tst As TextStyleTable = CType(tr.GetObject(HostApplicationServices.WorkingDatabase.TextStyleTableId, OpenMode.ForRead), TextStyleTable)
                Dim dbText As New DBText
                With dbText
                    .SetDatabaseDefaults()
                    .Position = New Point3d(x1, y1, 0)
                    Call [mdl_ve].SET_TEXT_STYLE(dbText, tst(SYS_TEXTSTYLE_SXC))
                    .Height = Height
                    .TextString = NameText
                    .Layer = LA_TEXT()
                    .WidthFactor = WidthF
                    .HorizontalMode = TextHorizontalMode.TextCenter
                    .VerticalMode = TextVerticalMode.TextVerticalMid
                    .AlignmentPoint = New Point3d(x1, y1, 0)
                End With
                ' The clone is taken before the text is appended, so the caller receives a
                ' detached copy rather than the entity in model space.
                doitg = CType(dbText.Clone(), DBObject)
                btr.AppendEntity(dbText)
                tr.AddNewlyCreatedDBObject(dbText, True)
                tr.Commit()
            End Using
        Catch ex As Exception
        End Try
        Return doitg
    End Function
    ''' <summary>
    ''' Goc is in degrees and is converted to radians, so 90 gives a vertical dimension and 0 a
    ''' horizontal one. For a rotated dimension only the coordinate across the measuring direction
    ''' of DimLinePoint sets where the line sits.
    ''' </summary>
    Public Function AddDim_MBM(ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double,
                          ByVal kcX As Double, ByVal kcY As Double, ByVal Goc As Double, ByVal Tylebv As Double) As DBObject
        Dim doitg As DBObject = Nothing
        Try
            Dim doc As Document = Application.DocumentManager.MdiActiveDocument
            Dim db As Database = doc.Database
            Using tr As Transaction = db.TransactionManager.StartTransaction
                Dim bt As BlockTable = CType(tr.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
                Dim btr As BlockTableRecord = CType(tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)
                Dim dst As DimStyleTable = CType(tr.GetObject(db.DimStyleTableId, OpenMode.ForRead), DimStyleTable)
                Dim dimm As New RotatedDimension
                With dimm
                    .SetDatabaseDefaults()
                    .XLine1Point = New Point3d(x1, y1, 0)
                    .XLine2Point = New Point3d(x2, y2, 0)
                    .DimLinePoint = New Point3d(kcX, kcY, 0)
                    .Rotation = (Math.PI / 180) * Goc
                    .DimensionStyle = db.Dimstyle
                    ' This overrides the previous assignment. The name built from Tylebv must
                    ' match one created by Khoi_Tao_Dim_Style_MBL, otherwise the lookup throws
                    ' inside the Try and the method returns Nothing.
                    .DimensionStyle = dst(SYS_DIMSTYLE & Tylebv)
                    .Layer = LA_DIM()
                End With
                doitg = CType(dimm.Clone(), DBObject)
                btr.AppendEntity(dimm)
                tr.AddNewlyCreatedDBObject(dimm, True)
                tr.Commit()
            End Using
        Catch ex As Exception
        End Try
        Return doitg
    End Function
    ''' <summary>
    ''' Adds the line to the current space, unlike the other helpers, which write to model space,
    ''' and offsets both ends by (x0, y0). Loading the Center linetype is the only failure that is
    ''' caught. It prints a message and returns Nothing, while other errors propagate to the caller.
    ''' </summary>
    Public Function AddlineDut_MBL(ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double, ByVal LtypeScale As Double, x0 As Double, y0 As Double) As Line
        Dim cdb As Database = HostApplicationServices.WorkingDatabase
        ' LTSCALE is read from the working database even though the line is drawn in the active
        ' document's database.
        Dim oldScale As Double = cdb.Ltscale
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Dim doitg As Line = Nothing
        Using tr As Transaction = db.TransactionManager.StartTransaction
            Dim btr As BlockTableRecord = CType(tr.GetObject(db.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
            Dim lt As LinetypeTable = CType(tr.GetObject(db.LinetypeTableId, OpenMode.ForRead), LinetypeTable)
            If Not lt.Has("Center") Then
                Try
                    db.LoadLineTypeFile("Center", "acad.lin")
                Catch ex As System.Exception
                    Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage("Không thể tải Linetype 'Center'. Hãy kiểm tra tệp 'acad.lin'." & vbCrLf)
                    Return Nothing
                End Try
            End If
            If Not lt.Has("Center") Then
                ' Bạn có thể thông báo lỗi hoặc chỉ đơn giản bỏ qua nếu không tìm thấy kiểu nét
                Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage("Kiểu nét 'Center' không tồn tại và không thể tải." & vbCrLf)
                Return Nothing
            End If
            Dim dLine As New Line(New Point3d(x1 + x0, y1 + y0, 0), New Point3d(x2 + x0, y2 + y0, 0))
            With dLine
                .SetDatabaseDefaults()
                SetLayer(dLine, LA_TRUC())
                ' Kiểm tra và thiết lập kiểu nét
                .Linetype = "Center" ' Tên kiểu nét phải chính xác
                ' The displayed dash size is the entity scale multiplied by LTSCALE, so dividing
                ' by oldScale makes the result equal LtypeScale. For example, 30 divided by an
                ' LTSCALE of 10 gives 3, which displays at 30.
                .LinetypeScale = LtypeScale / oldScale ' Đặt tỷ lệ kiểu nét (tuỳ chọn)
            End With
            btr.AppendEntity(dLine)
            tr.AddNewlyCreatedDBObject(dLine, True)
            doitg = CType(dLine.Clone(), Line)
            tr.Commit()
        End Using
        Return doitg
    End Function
    ''' <summary>
    ''' Without digits, the text either gets "1" appended, so "A" becomes "A1", or, with
    ''' characteronly, its last character code is raised by one, so "A" becomes "B". Empty text with
    ''' characteronly makes text.Last throw.
    ''' </summary>
    Public Function Increase1(ByVal text As String, Optional increment As Integer = 1, Optional characteronly As Boolean = False) As String
        Dim s As String = text
        If s.Where(Function(n As Char) Char.IsNumber(n)).Count = 0 Then
            If characteronly = False Then Return text & "1"
            Dim asccii As Integer = Asc(text.Last)
            Return text.Substring(0, text.Count - 1) & Chr(asccii + 1)
        Else
            If increment = 0 Then Return text
            ' The last run of digits is found by working on the reversed string. text2 is the
            ' reversed suffix after the digits, number is the digit run in forward order, number0
            ' holds its leading zeros, and text3 is the reversed prefix.
            Dim reverseString As String = New String(text.Reverse.ToArray)
            Dim text2 As String = New String(reverseString.TakeWhile(Function(n As Char) Char.IsNumber(n) = False).ToArray)
            Dim number As String = New String(reverseString.Skip(text2.Length).TakeWhile(Function(n As Char) Char.IsNumber(n)).Reverse.ToArray)
            ' The run's final digit is excluded, so a run of all zeros such as "00" keeps only one
            ' padding zero beside the parsed value.
            Dim number0 As String = New String(number.Take(number.Length - 1).TakeWhile(Function(n As Char) n.Equals("0"c)).ToArray)
            Dim text3 As String = reverseString.Substring(text2.Length + number.Length)
            ' Integer.Parse throws OverflowException when the digit run exceeds Integer range.
            Dim val As Integer = Integer.Parse(number)
            Dim ival As Integer = val + increment
            If ival < 0 Then ival = 0
            number = ival.ToString
            Dim strBuilder As New StringBuilder
            strBuilder.Append(text2)
            strBuilder.Append(New String(number.Reverse.ToArray))
            ' Padding keeps the field width. Take "A09": 9 becomes 10, the length grows by 1 and
            ' one zero is dropped, giving "A10". Going the other way, "A10" with increment -1 adds
            ' a zero and gives "A09".
            Dim lengthDiff As Integer = number.Length - val.ToString.Length
            If lengthDiff > 0 Then
                If number0.Length > 0 Then number0 = number0.Remove(0, Math.Min(number0.Length, lengthDiff))
            ElseIf lengthDiff < 0 Then
                Dim addCount As Integer = val.ToString.Length - ival.ToString.Length - 1
                For intads As Integer = 0 To addCount
                    number0 &= "0"
                Next
            End If
            strBuilder.Append(number0)
            strBuilder.Append(text3)
            ' The builder was filled in reversed order, so reversing it once restores the prefix,
            ' padded number and suffix.
            Return New String(strBuilder.ToString.Reverse.ToArray)
        End If
    End Function
    ''' <summary>
    ''' Parses using the current culture. Unparsable text returns def, and a Nothing argument throws
    ''' inside the Try, which also leaves def as the result.
    ''' </summary>
    Public Function ToDouble(obj As String, Optional def As Double = 0) As Double
        Dim result As Double = def
        Try
            If Not Double.TryParse(obj.ToString, result) Then result = def
        Catch
        End Try
        Return result
    End Function
End Module
