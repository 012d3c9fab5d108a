Imports System.Math

Module molDraw_ORG
    ''' <summary>
    ''' Registered-application name written as the first item of every XData buffer attached here;
    ''' AddRegAppTableRecord registers it in the drawing before a buffer is assigned, because XData
    ''' can only name an application that is present in the RegAppTable.
    ''' </summary>
    Public Const SYS_XData_App As String = "ALTARIX.COM"
    ''' <summary>
    ''' Copies selected block definitions from Data\Template.dwg, located beside the running
    ''' assembly, into the active drawing and then calls NewProject. If the template is missing it
    ''' shows an error, sets SYS_GET_OUT to True and returns without touching the active drawing; on
    ''' success SYS_GET_OUT ends False. The template is read into a side database rather than opened
    ''' as a document, so nothing new appears on screen.
    ''' </summary>
    Public Sub Khoi_Tao_Moi_Truong_Do_Hoa()
        Dim acCurDb As Autodesk.AutoCAD.DatabaseServices.Database
        Dim acDoc As Autodesk.AutoCAD.ApplicationServices.DocumentCollection
        Dim acCurDb_Temp As Autodesk.AutoCAD.DatabaseServices.Database
        acDoc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager
        Dim acEd As Autodesk.AutoCAD.EditorInput.Editor = acDoc.MdiActiveDocument.Editor
        ' acCurDb is the drawing in the active window; the template's blocks are cloned into its
        ' block table and NewProject runs afterwards.
        acCurDb = acDoc.MdiActiveDocument.Database
        ' The side database is built without default objects and without a document (arguments
        ' False, True), since ReadDwgFile fills it entirely from the template file.
        acCurDb_Temp = New Autodesk.AutoCAD.DatabaseServices.Database(False, True)
        Dim DllAssemPath As String = System.Reflection.Assembly.GetExecutingAssembly.Location
        Dim DllPath As String = System.IO.Directory.GetParent(DllAssemPath).ToString
        ' GetParent normally returns the folder without a trailing backslash, so one is added
        ' before the relative template path is appended; without it the folder name and "Data"
        ' would run together.
        If Right(DllPath, 1) <> "\" Then DllPath += "\"
        Dim Template_Path As String = DllPath & "Data\Template.dwg"
        If System.IO.File.Exists(Template_Path) = False Then
            MsgBox("Không tìm thấy file 'Template.dwg'!" & Template_Path, MsgBoxStyle.Critical, "Lỗi:")
            acCurDb_Temp.Dispose()
            ' Setting the flag before returning tells the caller that setup stopped; the side
            ' database is disposed first so the unused object is not left open.
            SYS_GET_OUT = True
            Return
        End If
        ' The file is opened with FileShare.Read so other readers are not blocked, code-page
        ' conversion is allowed, and an empty password is passed.
        acCurDb_Temp.ReadDwgFile(Template_Path, IO.FileShare.Read, True, "")
        Dim ObjID_Col_In As New Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection
        Dim acTrans As Autodesk.AutoCAD.DatabaseServices.TransactionManager = acCurDb_Temp.TransactionManager
        ' The transaction only reads the template's block table to collect ids, so it ends without
        ' Commit; nothing in the template is modified.
        Using acTrans.StartTransaction()
            Dim BT_Data As Autodesk.AutoCAD.DatabaseServices.BlockTable = acTrans.GetObject(acCurDb_Temp.BlockTableId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead, False)
            ' Each block record is tested against three rules: the exact names TIEUDE.BTKD and
            ' BLOCK.XDIT, and any name beginning with "TH.". The rules cannot both match one name,
            ' so no id is added twice, and model space and layout records match none of them and
            ' stay behind.
            For Each BT_ID As Autodesk.AutoCAD.DatabaseServices.ObjectId In BT_Data
                Dim BT_Record As Autodesk.AutoCAD.DatabaseServices.BlockTableRecord
                BT_Record = acTrans.GetObject(BT_ID, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead, False)
                If BT_Record.Name = "TIEUDE.BTKD" Then ObjID_Col_In.Add(BT_ID)
                If Left(BT_Record.Name, 3) = "TH." Then ObjID_Col_In.Add(BT_ID)
                If BT_Record.Name = "BLOCK.XDIT" Then ObjID_Col_In.Add(BT_ID)
            Next
        End Using
        Dim ObjID_Col_IdMapping As New Autodesk.AutoCAD.DatabaseServices.IdMapping
        ' WblockCloneObjects copies the collected definitions, with the objects they depend on
        ' such as layers and text styles, into the active drawing's block table.
        ' DuplicateRecordCloning.Replace overwrites a same-named definition already in the drawing
        ' with the template's version, so running the setup again refreshes these blocks instead
        ' of keeping stale ones.
        acCurDb_Temp.WblockCloneObjects(ObjID_Col_In, acCurDb.BlockTableId, ObjID_Col_IdMapping, Autodesk.AutoCAD.DatabaseServices.DuplicateRecordCloning.Replace, False)
        ' The side database is disposed only after cloning has finished, because cloning reads
        ' from it.
        acCurDb_Temp.Dispose()
        SYS_GET_OUT = False
        ' NewProject is reached only on the success path, after the blocks are in place, and
        ' receives BLOCK.XDIT, one of the names just imported, together with the template's
        ' relative path.
        Call NewProject("BLOCK.XDIT", "Data\Template.dwg")
    End Sub
    ''' <summary>
    ''' Adds a dimension style named "S.DIM" followed by Draw_Scale, sized in multiples of
    ''' Draw_Scale, unless a style of that name already exists; an existing style is left with its
    ''' old settings even if they differ. For Draw_Scale 25 it creates "S.DIM25" with text height
    ''' 62.5, arrow size 25, extension lines reaching 30 past the dimension line, and dimension line
    ''' extension, baseline spacing and text gap of 25 each.
    ''' </summary>
    Public Sub Create_Dim_Style(ByVal Draw_Scale As Integer)
        Dim DimStyle_Name As String = "S.DIM" & Draw_Scale
        Dim acDoc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Autodesk.AutoCAD.DatabaseServices.Database = acDoc.Database
        Using acTrans As Autodesk.AutoCAD.DatabaseServices.Transaction = acCurDb.TransactionManager.StartTransaction()
            With acTrans
                Dim acBlkTbl As Autodesk.AutoCAD.DatabaseServices.BlockTable = DirectCast(.GetObject(acCurDb.BlockTableId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead), Autodesk.AutoCAD.DatabaseServices.BlockTable)
                ' acBlkTbl is needed for the "_ArchTick" arrow lookups below; the model-space
                ' record opened here is only read.
                Dim acBlkTblRcd As Autodesk.AutoCAD.DatabaseServices.BlockTableRecord = DirectCast(.GetObject(acBlkTbl(Autodesk.AutoCAD.DatabaseServices.BlockTableRecord.ModelSpace), Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead), Autodesk.AutoCAD.DatabaseServices.BlockTableRecord)
                Dim dimStyleTable As Autodesk.AutoCAD.DatabaseServices.DimStyleTable
                dimStyleTable = .GetObject(acCurDb.DimStyleTableId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
                ' The name check makes repeated calls with the same scale add nothing, so callers
                ' may run it before every drawing session.
                If dimStyleTable.Has(DimStyle_Name) = False Then
                    Dim TextStyleTb As Autodesk.AutoCAD.DatabaseServices.TextStyleTable
                    TextStyleTb = .GetObject(acCurDb.TextStyleTableId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
                    ' The table was opened for read; UpgradeOpen switches it to write before Add,
                    ' and is skipped when it is already writable.
                    If dimStyleTable.IsWriteEnabled = False Then dimStyleTable.UpgradeOpen()
                    ' The record exists only in memory until it is added to the table below; all
                    ' settings are applied to it first.
                    Dim Dim_Style_Add As New Autodesk.AutoCAD.DatabaseServices.DimStyleTableRecord
                    Dim_Style_Add.Name = DimStyle_Name
                    With Dim_Style_Add
                        ' The lookup needs a text style named S.STEXT in the drawing; a missing
                        ' name makes the indexer throw, the transaction is disposed without Commit
                        ' and no style is added.
                        .Dimtxsty = TextStyleTb("S.STEXT")
                        .Dimclrt = Autodesk.AutoCAD.Colors.Color.FromColorIndex(Autodesk.AutoCAD.Colors.ColorMethod.ByColor, 60)
                        ' Text height is 2.5 times Draw_Scale, e.g. 125 for scale 50; arrow size,
                        ' gap and offsets below use Draw_Scale directly, so they keep a fixed
                        ' proportion to the text at every scale.
                        .Dimtxt = Draw_Scale * 2.5
                        .Dimaltd = 0
                        .Dimalttd = 0
                        .Dimalttz = 13
                        .Dimaltz = 13
                        ' Both arrowheads use the block named "_ArchTick", which must be present
                        ' in the block table for this lookup to succeed.
                        .Dimblk = acBlkTbl("_ArchTick")
                        .Dimblk1 = acBlkTbl("_ArchTick")
                        .Dimasz = Draw_Scale
                        .Dimcen = 0
                        .Dimclrd = Autodesk.AutoCAD.Colors.Color.FromColorIndex(Autodesk.AutoCAD.Colors.ColorMethod.ByColor, 251)
                        .Dimdle = Draw_Scale
                        .Dimtofl = True
                        .Dimdli = Draw_Scale
                        .Dimclre = Autodesk.AutoCAD.Colors.Color.FromColorIndex(Autodesk.AutoCAD.Colors.ColorMethod.ByColor, 251)
                        .Dimexe = Draw_Scale * 1.2
                        ' Dimexo 0 starts the extension lines exactly at the measured points, and
                        ' Dimdec 0 shows primary lengths with no decimals, so a measured 1234.6 is
                        ' labelled 1235.
                        .Dimexo = 0
                        .Dimtmove = 2
                        .Dimdec = 0
                        ' Dimtix and Dimtofl keep text and dimension line between the extension
                        ' lines even for short spans, Dimtad 1 places the text above the dimension
                        ' line, Dimtih and Dimtoh False align the text with the dimension line
                        ' instead of keeping it horizontal, and Dimtmove 2 lets the text be moved
                        ' without a leader.
                        .Dimtix = True
                        .Dimtih = False
                        .Dimgap = Draw_Scale
                        .Dimtoh = False
                        .Dimtad = 1
                        .Dimtdec = 0
                        .Dimtzin = 13
                        .Dimzin = 13
                    End With
                    ' Add places the record in the table and gives it an id, and
                    ' AddNewlyCreatedDBObject hands it to the transaction; both are needed before
                    ' Commit so the style is saved with the drawing.
                    dimStyleTable.Add(Dim_Style_Add)
                    .AddNewlyCreatedDBObject(Dim_Style_Add, True)
                End If
            End With
            ' Commit also runs when the style already existed; then nothing was changed and it
            ' just ends the read access to the tables.
            acTrans.Commit()
        End Using
    End Sub
    ''' <summary>
    ''' Builds the same settings as Create_Dim_Style, but the name comes from SYS_DIMSTYLE_SUB,
    ''' sizes from SYS_Draw_Scale, and a linear scale factor makes labels report lengths at a
    ''' different ratio. Add_DimX_SUB and Add_DimY_SUB look up the style by that same name, so this
    ''' must run before them when the style is absent.
    ''' </summary>
    Public Sub Create_Dim_Style_Sub()
        Dim acDoc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Autodesk.AutoCAD.DatabaseServices.Database = acDoc.Database
        Using acTrans As Autodesk.AutoCAD.DatabaseServices.Transaction = acCurDb.TransactionManager.StartTransaction()
            With acTrans
                Dim acBlkTbl As Autodesk.AutoCAD.DatabaseServices.BlockTable = DirectCast(.GetObject(acCurDb.BlockTableId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead), Autodesk.AutoCAD.DatabaseServices.BlockTable)
                Dim acBlkTblRcd As Autodesk.AutoCAD.DatabaseServices.BlockTableRecord = DirectCast(.GetObject(acBlkTbl(Autodesk.AutoCAD.DatabaseServices.BlockTableRecord.ModelSpace), Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead), Autodesk.AutoCAD.DatabaseServices.BlockTableRecord)
                Dim dimStyleTable As Autodesk.AutoCAD.DatabaseServices.DimStyleTable
                dimStyleTable = .GetObject(acCurDb.DimStyleTableId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
                If dimStyleTable.Has(SYS_DIMSTYLE_SUB) = False Then
                    Dim acTextStyleTb As Autodesk.AutoCAD.DatabaseServices.TextStyleTable
                    acTextStyleTb = .GetObject(acCurDb.TextStyleTableId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
                    If dimStyleTable.IsWriteEnabled = False Then dimStyleTable.UpgradeOpen()
                    Dim Dim_Style_Add As New Autodesk.AutoCAD.DatabaseServices.DimStyleTableRecord
                    Dim_Style_Add.Name = SYS_DIMSTYLE_SUB
                    With Dim_Style_Add
                        .Dimtxsty = acTextStyleTb("S.STEXT")
                        .Dimclrt = Autodesk.AutoCAD.Colors.Color.FromColorIndex(Autodesk.AutoCAD.Colors.ColorMethod.ByColor, 60)
                        .Dimtxt = SYS_Draw_Scale * 2.5
                        ' Dimlfac multiplies each measured length before it is displayed:
                        ' SYS_Draw_Scale 50 gives 0.5, so a span of 1000 drawing units is labelled
                        ' 500, while scale 25 gives 1 and lengths are shown unchanged.
                        .Dimlfac = 25 / SYS_Draw_Scale 'Để nguyên tỷ lệ Text, khi Scale sẽ co giãn theo tỷ lệ 
                        .Dimaltd = 0
                        .Dimalttd = 0
                        .Dimalttz = 13
                        .Dimaltz = 13
                        .Dimblk = acBlkTbl("_ArchTick")
                        .Dimblk1 = acBlkTbl("_ArchTick")
                        .Dimasz = SYS_Draw_Scale
                        .Dimcen = 0
                        .Dimclrd = Autodesk.AutoCAD.Colors.Color.FromColorIndex(Autodesk.AutoCAD.Colors.ColorMethod.ByColor, 251)
                        .Dimdle = SYS_Draw_Scale
                        .Dimtofl = True
                        .Dimdli = SYS_Draw_Scale
                        .Dimclre = Autodesk.AutoCAD.Colors.Color.FromColorIndex(Autodesk.AutoCAD.Colors.ColorMethod.ByColor, 251)
                        .Dimexe = SYS_Draw_Scale * 1.2
                        .Dimexo = 0
                        .Dimtmove = 2
                        .Dimdec = 0
                        .Dimtix = True
                        .Dimtih = False
                        .Dimgap = SYS_Draw_Scale
                        .Dimtoh = False
                        .Dimtad = 1
                        .Dimtdec = 0
                        .Dimtzin = 13
                        .Dimzin = 13
                    End With
                    dimStyleTable.Add(Dim_Style_Add)
                    .AddNewlyCreatedDBObject(Dim_Style_Add, True)
                End If
            End With
            acTrans.Commit()
        End Using
    End Sub
    ''' <summary>
    ''' Same settings as Create_Dim_Style_Sub, except the caller supplies the style name, so styles
    ''' made at different SYS_Draw_Scale values can sit side by side under different names; an
    ''' existing style of that name is still kept unchanged.
    ''' </summary>
    Public Sub Create_Dim_Style_OK(ByVal NameDim As String)
        Dim acDoc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Autodesk.AutoCAD.DatabaseServices.Database = acDoc.Database
        Using acTrans As Autodesk.AutoCAD.DatabaseServices.Transaction = acCurDb.TransactionManager.StartTransaction()
            With acTrans
                Dim acBlkTbl As Autodesk.AutoCAD.DatabaseServices.BlockTable = DirectCast(.GetObject(acCurDb.BlockTableId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead), Autodesk.AutoCAD.DatabaseServices.BlockTable)
                Dim acBlkTblRcd As Autodesk.AutoCAD.DatabaseServices.BlockTableRecord = DirectCast(.GetObject(acBlkTbl(Autodesk.AutoCAD.DatabaseServices.BlockTableRecord.ModelSpace), Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead), Autodesk.AutoCAD.DatabaseServices.BlockTableRecord)
                Dim dimStyleTable As Autodesk.AutoCAD.DatabaseServices.DimStyleTable
                dimStyleTable = .GetObject(acCurDb.DimStyleTableId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
                If dimStyleTable.Has(NameDim) = False Then
                    Dim acTextStyleTb As Autodesk.AutoCAD.DatabaseServices.TextStyleTable
                    acTextStyleTb = .GetObject(acCurDb.TextStyleTableId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
                    If dimStyleTable.IsWriteEnabled = False Then dimStyleTable.UpgradeOpen()
                    Dim Dim_Style_Add As New Autodesk.AutoCAD.DatabaseServices.DimStyleTableRecord
                    Dim_Style_Add.Name = NameDim
                    With Dim_Style_Add
                        .Dimtxsty = acTextStyleTb("S.STEXT")
                        .Dimclrt = Autodesk.AutoCAD.Colors.Color.FromColorIndex(Autodesk.AutoCAD.Colors.ColorMethod.ByColor, 60)
                        .Dimtxt = SYS_Draw_Scale * 2.5
                        ' With SYS_Draw_Scale 100 the factor is 0.25, so a measured 400 is
                        ' labelled 100; the text height set above is 250 at that scale.
                        .Dimlfac = 25 / SYS_Draw_Scale 'Để nguyên tỷ lệ Text, khi Scale sẽ co giãn theo tỷ lệ 
                        .Dimaltd = 0
                        .Dimalttd = 0
                        .Dimalttz = 13
                        .Dimaltz = 13
                        .Dimblk = acBlkTbl("_ArchTick")
                        .Dimblk1 = acBlkTbl("_ArchTick")
                        .Dimasz = SYS_Draw_Scale
                        .Dimcen = 0
                        .Dimclrd = Autodesk.AutoCAD.Colors.Color.FromColorIndex(Autodesk.AutoCAD.Colors.ColorMethod.ByColor, 251)
                        .Dimdle = SYS_Draw_Scale
                        .Dimtofl = True
                        .Dimdli = SYS_Draw_Scale
                        .Dimclre = Autodesk.AutoCAD.Colors.Color.FromColorIndex(Autodesk.AutoCAD.Colors.ColorMethod.ByColor, 251)
                        .Dimexe = SYS_Draw_Scale * 1.2
                        .Dimexo = 0
                        .Dimtmove = 2
                        .Dimdec = 0
                        .Dimtix = True
                        .Dimtih = False
                        .Dimgap = SYS_Draw_Scale
                        .Dimtoh = False
                        .Dimtad = 1
                        .Dimtdec = 0
                        .Dimtzin = 13
                        .Dimzin = 13
                    End With
                    dimStyleTable.Add(Dim_Style_Add)
                    .AddNewlyCreatedDBObject(Dim_Style_Add, True)
                End If
            End With
            acTrans.Commit()
        End Using
    End Sub
    ''' <summary>
    ''' Assigns a text style id to a text object through late binding, so the same call works
    ''' whether the object exposes a TextStyle or a TextStyleId property. The first assignment is
    ''' tried and, if it throws, the second is used; an exception from the second reaches the
    ''' caller. Each text method below passes its DBText through here.
    ''' </summary>
    Public Sub SET_TEXT_STYLE(ByVal acText As Object, ByVal TextTypeTable As Object)
        Try
            acText.TextStyle = TextTypeTable
        Catch ex As Exception
            acText.TextStyleID = TextTypeTable
        End Try
    End Sub
    ''' <summary>
    ''' Prompts for one point, showing tText on a new line. On Cancel it sets SYS_GET_OUT to True
    ''' and returns Nothing, which for the Point3d structure is the origin (0,0,0), so callers must
    ''' test SYS_GET_OUT rather than the returned point. Every other status clears the flag and
    ''' returns the result value.
    ''' </summary>
    Public Function Get_Point(ByVal tText As Object) As Autodesk.AutoCAD.Geometry.Point3d
        Dim acDoc As Autodesk.AutoCAD.ApplicationServices.Document = _
        Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim PointResult As Autodesk.AutoCAD.EditorInput.PromptPointResult
        Dim PointOptions As New Autodesk.AutoCAD.EditorInput.PromptPointOptions("")
        PointOptions.Message = vbLf & tText
        PointResult = acDoc.Editor.GetPoint(PointOptions)
        ' The value is read before the status test; on Cancel it is discarded and never returned.
        Dim ptnStart As Autodesk.AutoCAD.Geometry.Point3d = PointResult.Value
        If PointResult.Status = Autodesk.AutoCAD.EditorInput.PromptStatus.Cancel Then
            SYS_GET_OUT = True
            Return Nothing
        Else
            SYS_GET_OUT = False
            Return ptnStart
        End If
    End Function
    ''' <summary>
    ''' Collects picked points until the user presses Enter, which AllowNone reports as status None
    ''' instead of re-prompting. The ArrayList holds boxed Point3d values in pick order; pressing
    ''' Enter at once returns an empty list with SYS_GET_OUT False. Add_PLine casts its items to
    ''' Point2d, so these points need converting before being passed there.
    ''' </summary>
    Public Function Get_Point_Array(ByVal tText As String) As ArrayList
        Dim List_pArray As New ArrayList
        Dim acDoc As Autodesk.AutoCAD.ApplicationServices.Document = _
        Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim PointResult As Autodesk.AutoCAD.EditorInput.PromptPointResult
        Dim PointOptions As New Autodesk.AutoCAD.EditorInput.PromptPointOptions("")
        PointOptions.Message = vbLf & tText
        PointOptions.AllowNone = True
        PointResult = acDoc.Editor.GetPoint(PointOptions)
        While PointResult.Status <> Autodesk.AutoCAD.EditorInput.PromptStatus.None
            Dim ptnStart As Autodesk.AutoCAD.Geometry.Point3d = PointResult.Value
            ' On Cancel the points picked so far are returned, and SYS_GET_OUT is True.
            If PointResult.Status = Autodesk.AutoCAD.EditorInput.PromptStatus.Cancel Then
                SYS_GET_OUT = True
                Return List_pArray
            End If
            List_pArray.Add(ptnStart)
            ' The same options are reused, so every further pick shows the same message.
            PointResult = acDoc.Editor.GetPoint(PointOptions)
        End While
        SYS_GET_OUT = False
        Return List_pArray
    End Function

    ''' <summary>
    ''' Returns two opposite corners through the ByRef arguments: the first from Get_Point, the
    ''' second from GetCorner, which draws a rubber-band rectangle anchored at the first point. If
    ''' the first prompt is cancelled it returns at once with SYS_GET_OUT True and tPoint2
    ''' unchanged; otherwise the flag reflects only whether the corner prompt was cancelled.
    ''' </summary>
    Public Sub Get_Window(ByRef tPoint1 As Autodesk.AutoCAD.Geometry.Point3d, ByRef tPoint2 As Autodesk.AutoCAD.Geometry.Point3d)
        tPoint1 = Get_Point("Điểm thứ 1: ")
        If SYS_GET_OUT = True Then Exit Sub
        Dim acDoc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim pr As Autodesk.AutoCAD.EditorInput.PromptPointResult
        Dim pPtOptions2 As New Autodesk.AutoCAD.EditorInput.PromptCornerOptions(vbLf & "Điểm thứ 2: ", tPoint1)
        pr = acDoc.Editor.GetCorner(pPtOptions2)
        tPoint2 = pr.Value
        If pr.Status = Autodesk.AutoCAD.EditorInput.PromptStatus.Cancel Then
            SYS_GET_OUT = True
        Else
            SYS_GET_OUT = False
        End If
    End Sub
    ''' <summary>
    ''' Prompts for a whole number; AllowZero and AllowNegative set to False make the editor reject
    ''' 0 and negative entries and ask again. On Cancel it sets SYS_GET_OUT to True and returns
    ''' whatever the result holds; on success the flag is left untouched, so afterwards it reads
    ''' True if this or any earlier prompt set it.
    ''' </summary>
    Public Function Get_Integer(ByVal tText As String) As Integer
        Dim acDoc As Autodesk.AutoCAD.ApplicationServices.Document = _
            Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim intOpts As New Autodesk.AutoCAD.EditorInput.PromptIntegerOptions("")
        intOpts.Message = vbLf & tText
        intOpts.AllowZero = False : intOpts.AllowNegative = False
        Dim intRes As Autodesk.AutoCAD.EditorInput.PromptIntegerResult = acDoc.Editor.GetInteger(intOpts)
        Dim Int_Return As Integer = intRes.Value
        If intRes.Status = Autodesk.AutoCAD.EditorInput.PromptStatus.Cancel Then
            SYS_GET_OUT = True
        End If
        Return Int_Return
    End Function
    ''' <summary>
    ''' Draws one line at Z 0 on layer tLayer in model space. Coincident end points return before a
    ''' transaction is opened, e.g. (5,5) to (5,5) adds nothing. The layer must exist, since
    ''' assigning an unknown layer name throws and the transaction then ends without Commit.
    ''' </summary>
    Public Sub Add_Line(ByVal X1 As Decimal, ByVal Y1 As Decimal, ByVal X2 As Decimal, _
    ByVal Y2 As Decimal, ByVal tLayer As String)
        If X1 = X2 And Y1 = Y2 Then Exit Sub
        Dim acDoc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Autodesk.AutoCAD.DatabaseServices.Database = acDoc.Database
        Using acTrans As Autodesk.AutoCAD.DatabaseServices.Transaction = acCurDb.TransactionManager.StartTransaction()
            With acTrans
                Dim acBlkTbl As Autodesk.AutoCAD.DatabaseServices.BlockTable
                acBlkTbl = DirectCast(.GetObject(acCurDb.BlockTableId, _
                Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead), Autodesk.AutoCAD.DatabaseServices.BlockTable)
                Dim acBlkTblRcd As Autodesk.AutoCAD.DatabaseServices.BlockTableRecord
                acBlkTblRcd = DirectCast(.GetObject(acBlkTbl(Autodesk.AutoCAD.DatabaseServices.BlockTableRecord.ModelSpace), _
                Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite), Autodesk.AutoCAD.DatabaseServices.BlockTableRecord)
                Dim acLine As New Autodesk.AutoCAD.DatabaseServices.Line( _
                New Autodesk.AutoCAD.Geometry.Point3d(X1, Y1, 0), _
                New Autodesk.AutoCAD.Geometry.Point3d(X2, Y2, 0))
                ' SetDatabaseDefaults applies the drawing's current color, linetype and other
                ' defaults first, so properties not set afterwards follow the drawing settings and
                ' only the layer is overridden.
                acLine.SetDatabaseDefaults()
                acLine.Layer = tLayer
                ' AppendEntity gives the line its owner and id, and AddNewlyCreatedDBObject
                ' registers it with the transaction so Commit saves it; each entity method in this
                ' module uses this same two-step append.
                acBlkTblRcd.AppendEntity(acLine)
                .AddNewlyCreatedDBObject(acLine, True)
            End With
            acTrans.Commit()
        End Using
    End Sub
    ''' <summary>
    ''' Registers regAppName in the drawing's RegAppTable if it is not there yet. It opens its own
    ''' transaction on the document, so when called while another transaction is open, as the XData
    ''' line methods do, it runs nested inside that one and its record survives only if the outer
    ''' transaction also commits. It commits only when a record was added; an existing name leaves
    ''' the transaction disposed with no changes.
    ''' </summary>
    Public Sub AddRegAppTableRecord(ByVal regAppName As String)
        Dim acDoc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim acEd As Autodesk.AutoCAD.EditorInput.Editor = acDoc.Editor
        Dim acCurDb As Autodesk.AutoCAD.DatabaseServices.Database = acDoc.Database
        Dim acTrans As Autodesk.AutoCAD.DatabaseServices.Transaction = acDoc.TransactionManager.StartTransaction()
        Using acTrans
            Dim acRegAppTbl As Autodesk.AutoCAD.DatabaseServices.RegAppTable
            acRegAppTbl = acTrans.GetObject(acCurDb.RegAppTableId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead, False)
            If acRegAppTbl.Has(regAppName) = False Then
                ' The table was opened for read above; adding a record requires write access,
                ' hence the upgrade inside the branch.
                acRegAppTbl.UpgradeOpen()
                Dim acRegAppTblRec As New Autodesk.AutoCAD.DatabaseServices.RegAppTableRecord
                acRegAppTblRec.Name = regAppName
                acRegAppTbl.Add(acRegAppTblRec)
                acTrans.AddNewlyCreatedDBObject(acRegAppTblRec, True)
                acTrans.Commit()
            End If
        End Using
    End Sub
    ''' <summary>
    ''' Draws a line like Add_Line and tags it with XData: a group headed by the application name in
    ''' SYS_XData_App followed by one real value, tXData. The name must come first, since XData
    ''' groups are keyed by their registered application name.
    ''' </summary>
    Public Sub Add_Line_With_XData_Real(ByVal X1 As Decimal, ByVal Y1 As Decimal, ByVal X2 As Decimal, _
    ByVal Y2 As Decimal, ByVal tLayer As String, ByVal tXData As Decimal)
        If X1 = X2 And Y1 = Y2 Then Exit Sub
        Dim acDoc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Autodesk.AutoCAD.DatabaseServices.Database = acDoc.Database
        Using acTrans As Autodesk.AutoCAD.DatabaseServices.Transaction = acCurDb.TransactionManager.StartTransaction()
            With acTrans
                Dim acBlkTbl As Autodesk.AutoCAD.DatabaseServices.BlockTable
                acBlkTbl = DirectCast(.GetObject(acCurDb.BlockTableId, _
                Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead), Autodesk.AutoCAD.DatabaseServices.BlockTable)
                Dim acBlkTblRcd As Autodesk.AutoCAD.DatabaseServices.BlockTableRecord
                acBlkTblRcd = DirectCast(.GetObject(acBlkTbl(Autodesk.AutoCAD.DatabaseServices.BlockTableRecord.ModelSpace), _
                Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite), Autodesk.AutoCAD.DatabaseServices.BlockTableRecord)
                Dim acLine As New Autodesk.AutoCAD.DatabaseServices.Line( _
                New Autodesk.AutoCAD.Geometry.Point3d(X1, Y1, 0), _
                New Autodesk.AutoCAD.Geometry.Point3d(X2, Y2, 0))
                acLine.SetDatabaseDefaults()
                acLine.Layer = tLayer
                ' Registration has to precede the XData assignment below, because a buffer naming
                ' an unregistered application is rejected when assigned.
                Call AddRegAppTableRecord(SYS_XData_App)
                Dim acResBuf As Autodesk.AutoCAD.DatabaseServices.ResultBuffer = _
                New Autodesk.AutoCAD.DatabaseServices.ResultBuffer( _
                New Autodesk.AutoCAD.DatabaseServices.TypedValue(Autodesk.AutoCAD.DatabaseServices.DxfCode.ExtendedDataRegAppName, SYS_XData_App), _
                New Autodesk.AutoCAD.DatabaseServices.TypedValue(Autodesk.AutoCAD.DatabaseServices.DxfCode.ExtendedDataReal, tXData))
                ' Assigning XData before AppendEntity is allowed; the data travels with the entity
                ' when it is added to model space.
                acLine.XData = acResBuf
                acBlkTblRcd.AppendEntity(acLine)
                .AddNewlyCreatedDBObject(acLine, True)
            End With
            acTrans.Commit()
        End Using
    End Sub
    ''' <summary>
    ''' Same as the real-valued variant, but the group after the application name holds a string and
    ''' then an integer key. The key is written under the 16-bit integer code, which holds only
    ''' values from -32768 to 32767, although the parameter is a 32-bit Integer.
    ''' </summary>
    Public Sub Add_Line_With_XData_And_Key(ByVal X1 As Decimal, ByVal Y1 As Decimal, ByVal X2 As Decimal, ByVal Y2 As Decimal, ByVal tLayer As String, ByVal tXData As String, ByVal tXData_Key As Integer)
        If X1 = X2 And Y1 = Y2 Then Exit Sub
        Dim acDoc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Autodesk.AutoCAD.DatabaseServices.Database = acDoc.Database
        Using acTrans As Autodesk.AutoCAD.DatabaseServices.Transaction = acCurDb.TransactionManager.StartTransaction()
            With acTrans
                Dim acBlkTbl As Autodesk.AutoCAD.DatabaseServices.BlockTable
                acBlkTbl = DirectCast(.GetObject(acCurDb.BlockTableId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead), Autodesk.AutoCAD.DatabaseServices.BlockTable)
                Dim acBlkTblRcd As Autodesk.AutoCAD.DatabaseServices.BlockTableRecord
                acBlkTblRcd = DirectCast(.GetObject(acBlkTbl(Autodesk.AutoCAD.DatabaseServices.BlockTableRecord.ModelSpace), Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite), Autodesk.AutoCAD.DatabaseServices.BlockTableRecord)
                Dim acLine As New Autodesk.AutoCAD.DatabaseServices.Line( _
                New Autodesk.AutoCAD.Geometry.Point3d(X1, Y1, 0), _
                New Autodesk.AutoCAD.Geometry.Point3d(X2, Y2, 0))
                acLine.SetDatabaseDefaults()
                acLine.Layer = tLayer
                Call AddRegAppTableRecord(SYS_XData_App)
                Dim acResBuf As Autodesk.AutoCAD.DatabaseServices.ResultBuffer = _
                New Autodesk.AutoCAD.DatabaseServices.ResultBuffer( _
                New Autodesk.AutoCAD.DatabaseServices.TypedValue(Autodesk.AutoCAD.DatabaseServices.DxfCode.ExtendedDataRegAppName, SYS_XData_App), _
                New Autodesk.AutoCAD.DatabaseServices.TypedValue(Autodesk.AutoCAD.DatabaseServices.DxfCode.ExtendedDataAsciiString, tXData), _
                New Autodesk.AutoCAD.DatabaseServices.TypedValue(Autodesk.AutoCAD.DatabaseServices.DxfCode.ExtendedDataInteger16, tXData_Key))
                acLine.XData = acResBuf
                acBlkTblRcd.AppendEntity(acLine)
                .AddNewlyCreatedDBObject(acLine, True)
            End With
            acTrans.Commit()
        End Using
    End Sub
    ''' <summary>
    ''' Draws a short 45-degree tick through (X,Y) reaching 0.32 times SYS_D_TextH_SM along each
    ''' axis in both directions; with SYS_D_TextH_SM 2.5 it runs from (X-0.8,Y-0.8) to
    ''' (X+0.8,Y+0.8), about 2.26 long. It goes on LA.KHAC, with color index 3 set on the entity so
    ''' it overrides the layer color.
    ''' </summary>
    Public Sub Add_Stick(ByVal X As Decimal, ByVal Y As Decimal)
        Dim acDoc As Autodesk.AutoCAD.ApplicationServices.Document = _
            Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Autodesk.AutoCAD.DatabaseServices.Database = acDoc.Database

        Using acTrans As Autodesk.AutoCAD.DatabaseServices.Transaction = acCurDb.TransactionManager.StartTransaction()
            With acTrans
                Dim acBlkTbl As Autodesk.AutoCAD.DatabaseServices.BlockTable
                acBlkTbl = DirectCast(.GetObject(acCurDb.BlockTableId, _
                Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead), Autodesk.AutoCAD.DatabaseServices.BlockTable)

                Dim acBlkTblRcd As Autodesk.AutoCAD.DatabaseServices.BlockTableRecord
                acBlkTblRcd = DirectCast(.GetObject(acBlkTbl(Autodesk.AutoCAD.DatabaseServices.BlockTableRecord.ModelSpace), _
                Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite), Autodesk.AutoCAD.DatabaseServices.BlockTableRecord)

                Dim acLine As New Autodesk.AutoCAD.DatabaseServices.Line( _
                New Autodesk.AutoCAD.Geometry.Point3d(X - 0.32 * SYS_D_TextH_SM, Y - 0.32 * SYS_D_TextH_SM, 0), _
                New Autodesk.AutoCAD.Geometry.Point3d(X + 0.32 * SYS_D_TextH_SM, Y + 0.32 * SYS_D_TextH_SM, 0))
                acLine.SetDatabaseDefaults()
                acLine.Layer = "LA.KHAC"
                acLine.ColorIndex = 3
                acBlkTblRcd.AppendEntity(acLine)
                .AddNewlyCreatedDBObject(acLine, True)
            End With
            acTrans.Commit()
        End Using
    End Sub
    ''' <summary>
    ''' Adds a horizontal rotated dimension measuring X1 to X2 at height Y, with the dimension line
    ''' DY above (a negative DY puts it below). The arguments are Object and combined through late
    ''' binding, so numeric types may be mixed; equal X values return early because there is nothing
    ''' to measure. The style named by SYS_DIMSTYLE must already exist, otherwise the lookup throws
    ''' and nothing is drawn.
    ''' </summary>
    Public Sub Add_DimX(ByVal X1 As Object, ByVal X2 As Object, ByVal Y As Object, ByVal DY As Object)
        Dim acDoc As Autodesk.AutoCAD.ApplicationServices.Document = _
       Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Autodesk.AutoCAD.DatabaseServices.Database = acDoc.Database
        If X1 = X2 Then Exit Sub
        Using acTrans As Autodesk.AutoCAD.DatabaseServices.Transaction = acCurDb.TransactionManager.StartTransaction()

            With acTrans
                Dim acBlkTbl As Autodesk.AutoCAD.DatabaseServices.BlockTable
                acBlkTbl = DirectCast(.GetObject(acCurDb.BlockTableId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead), Autodesk.AutoCAD.DatabaseServices.BlockTable)

                Dim acBlkTblRcd As Autodesk.AutoCAD.DatabaseServices.BlockTableRecord
                acBlkTblRcd = DirectCast(.GetObject(acBlkTbl(Autodesk.AutoCAD.DatabaseServices.BlockTableRecord.ModelSpace), Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite), Autodesk.AutoCAD.DatabaseServices.BlockTableRecord)

                Dim dimStyleTable As Autodesk.AutoCAD.DatabaseServices.DimStyleTable
                dimStyleTable = .GetObject(acCurDb.DimStyleTableId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
                Dim acDimRot As New Autodesk.AutoCAD.DatabaseServices.RotatedDimension
                acDimRot.SetDatabaseDefaults()

                acDimRot.XLine1Point = New Autodesk.AutoCAD.Geometry.Point3d(X1, Y, 0)
                acDimRot.XLine2Point = New Autodesk.AutoCAD.Geometry.Point3d(X2, Y, 0)
                ' Rotation 0 measures along X only, so the result is the horizontal distance
                ' between the two points.
                acDimRot.Rotation = 0
                ' The dimension line passes through this point, so Y + DY sets its height; e.g. Y
                ' 0 and DY 500 put the line at 500.
                acDimRot.DimLinePoint = New Autodesk.AutoCAD.Geometry.Point3d(X2, Y + DY, 0)
                acDimRot.DimensionStyle = dimStyleTable(SYS_DIMSTYLE)
                acDimRot.Layer = "LA.DIM"

                acBlkTblRcd.AppendEntity(acDimRot)
                .AddNewlyCreatedDBObject(acDimRot, True)
            End With

            acTrans.Commit()
        End Using
    End Sub
    ''' <summary>
    ''' Identical to Add_DimX except that it uses the SYS_DIMSTYLE_SUB style; as built by
    ''' Create_Dim_Style_Sub, that style scales labels by 25 / SYS_Draw_Scale.
    ''' </summary>
    Public Sub Add_DimX_SUB(ByVal X1 As Object, ByVal X2 As Object, ByVal Y As Object, ByVal DY As Object)
        Dim acDoc As Autodesk.AutoCAD.ApplicationServices.Document = _
       Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Autodesk.AutoCAD.DatabaseServices.Database = acDoc.Database
        If X1 = X2 Then Exit Sub
        Using acTrans As Autodesk.AutoCAD.DatabaseServices.Transaction = acCurDb.TransactionManager.StartTransaction()

            With acTrans
                Dim acBlkTbl As Autodesk.AutoCAD.DatabaseServices.BlockTable
                acBlkTbl = DirectCast(.GetObject(acCurDb.BlockTableId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead), Autodesk.AutoCAD.DatabaseServices.BlockTable)

                Dim acBlkTblRcd As Autodesk.AutoCAD.DatabaseServices.BlockTableRecord
                acBlkTblRcd = DirectCast(.GetObject(acBlkTbl(Autodesk.AutoCAD.DatabaseServices.BlockTableRecord.ModelSpace), Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite), Autodesk.AutoCAD.DatabaseServices.BlockTableRecord)

                Dim dimStyleTable As Autodesk.AutoCAD.DatabaseServices.DimStyleTable
                dimStyleTable = .GetObject(acCurDb.DimStyleTableId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
                Dim acDimRot As New Autodesk.AutoCAD.DatabaseServices.RotatedDimension
                acDimRot.SetDatabaseDefaults()

                acDimRot.XLine1Point = New Autodesk.AutoCAD.Geometry.Point3d(X1, Y, 0)
                acDimRot.XLine2Point = New Autodesk.AutoCAD.Geometry.Point3d(X2, Y, 0)
                acDimRot.Rotation = 0
                acDimRot.DimLinePoint = New Autodesk.AutoCAD.Geometry.Point3d(X2, Y + DY, 0)
                acDimRot.DimensionStyle = dimStyleTable(SYS_DIMSTYLE_SUB)
                acDimRot.Layer = "LA.DIM"

                acBlkTblRcd.AppendEntity(acDimRot)
                .AddNewlyCreatedDBObject(acDimRot, True)
            End With

            acTrans.Commit()
        End Using
    End Sub
    ''' <summary>
    ''' Vertical counterpart of Add_DimX: measures Y1 to Y2 at X, with the dimension line DX to the
    ''' right (a negative DX puts it to the left). Equal Y values return early, and the style named
    ''' by SYS_DIMSTYLE must exist.
    ''' </summary>
    Public Sub Add_DimY(ByVal X As Object, ByVal Y1 As Object, ByVal Y2 As Object, ByVal DX As Object)
        Dim acDoc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Autodesk.AutoCAD.DatabaseServices.Database = acDoc.Database
        If Y1 = Y2 Then Exit Sub
        Using acTrans As Autodesk.AutoCAD.DatabaseServices.Transaction = acCurDb.TransactionManager.StartTransaction()
            With acTrans
                Dim acBlkTbl As Autodesk.AutoCAD.DatabaseServices.BlockTable
                acBlkTbl = DirectCast(.GetObject(acCurDb.BlockTableId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead), Autodesk.AutoCAD.DatabaseServices.BlockTable)
                Dim acBlkTblRcd As Autodesk.AutoCAD.DatabaseServices.BlockTableRecord
                acBlkTblRcd = DirectCast(.GetObject(acBlkTbl(Autodesk.AutoCAD.DatabaseServices.BlockTableRecord.ModelSpace), Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite), Autodesk.AutoCAD.DatabaseServices.BlockTableRecord)
                Dim dimStyleTable As Autodesk.AutoCAD.DatabaseServices.DimStyleTable
                dimStyleTable = .GetObject(acCurDb.DimStyleTableId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
                Dim acDimRot As New Autodesk.AutoCAD.DatabaseServices.RotatedDimension
                acDimRot.SetDatabaseDefaults()
                acDimRot.XLine1Point = New Autodesk.AutoCAD.Geometry.Point3d(X, Y1, 0)
                acDimRot.XLine2Point = New Autodesk.AutoCAD.Geometry.Point3d(X, Y2, 0)
                ' A rotation of PI/2 radians, 90 degrees, makes the dimension measure the vertical
                ' distance between the two points.
                acDimRot.Rotation = PI / 2
                acDimRot.DimLinePoint = New Autodesk.AutoCAD.Geometry.Point3d(X + DX, Y1, 0)
                acDimRot.DimensionStyle = dimStyleTable(SYS_DIMSTYLE)
                acDimRot.Layer = "LA.DIM"

                acBlkTblRcd.AppendEntity(acDimRot)
                .AddNewlyCreatedDBObject(acDimRot, True)
            End With

            acTrans.Commit()
        End Using
    End Sub
    ''' <summary>
    ''' Vertical dimension using the SYS_DIMSTYLE_SUB style, so its label is scaled the same way as
    ''' in Add_DimX_SUB.
    ''' </summary>
    Public Sub Add_DimY_SUB(ByVal X As Object, ByVal Y1 As Object, ByVal Y2 As Object, ByVal DX As Object)
        Dim acDoc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Autodesk.AutoCAD.DatabaseServices.Database = acDoc.Database
        If Y1 = Y2 Then Exit Sub
        Using acTrans As Autodesk.AutoCAD.DatabaseServices.Transaction = acCurDb.TransactionManager.StartTransaction()
            With acTrans
                Dim acBlkTbl As Autodesk.AutoCAD.DatabaseServices.BlockTable
                acBlkTbl = DirectCast(.GetObject(acCurDb.BlockTableId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead), Autodesk.AutoCAD.DatabaseServices.BlockTable)
                Dim acBlkTblRcd As Autodesk.AutoCAD.DatabaseServices.BlockTableRecord
                acBlkTblRcd = DirectCast(.GetObject(acBlkTbl(Autodesk.AutoCAD.DatabaseServices.BlockTableRecord.ModelSpace), Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite), Autodesk.AutoCAD.DatabaseServices.BlockTableRecord)
                Dim dimStyleTable As Autodesk.AutoCAD.DatabaseServices.DimStyleTable
                dimStyleTable = .GetObject(acCurDb.DimStyleTableId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
                Dim acDimRot As New Autodesk.AutoCAD.DatabaseServices.RotatedDimension
                acDimRot.SetDatabaseDefaults()
                acDimRot.XLine1Point = New Autodesk.AutoCAD.Geometry.Point3d(X, Y1, 0)
                acDimRot.XLine2Point = New Autodesk.AutoCAD.Geometry.Point3d(X, Y2, 0)
                acDimRot.Rotation = PI / 2
                acDimRot.DimLinePoint = New Autodesk.AutoCAD.Geometry.Point3d(X + DX, Y1, 0)
                acDimRot.DimensionStyle = dimStyleTable(SYS_DIMSTYLE_SUB)
                acDimRot.Layer = "LA.DIM"

                acBlkTblRcd.AppendEntity(acDimRot)
                .AddNewlyCreatedDBObject(acDimRot, True)
            End With

            acTrans.Commit()
        End Using
    End Sub
    ''' <summary>
    ''' Draws an arc centred at (X,Y) with radius R, taking the angles in degrees and converting
    ''' them to radians; e.g. 0 and 90 become 0 and PI/2, a quarter arc. Arcs run counterclockwise
    ''' from start to end angle, so passing 90 and 0 draws the other three quarters instead.
    ''' </summary>
    Public Sub Add_Arc(ByVal X As Object, ByVal Y As Object, ByVal R As Object, ByVal Angle1 As Object, ByVal Angle2 As Object, ByVal tLayer As Object)
        Dim acDoc As Autodesk.AutoCAD.ApplicationServices.Document = _
            Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Autodesk.AutoCAD.DatabaseServices.Database = acDoc.Database
        Using acTrans As Autodesk.AutoCAD.DatabaseServices.Transaction = acCurDb.TransactionManager.StartTransaction()
            With acTrans
                Dim acBlkTbl As Autodesk.AutoCAD.DatabaseServices.BlockTable
                acBlkTbl = DirectCast(.GetObject(acCurDb.BlockTableId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead), _
                Autodesk.AutoCAD.DatabaseServices.BlockTable)
                Dim acBlkTblRcd As Autodesk.AutoCAD.DatabaseServices.BlockTableRecord
                acBlkTblRcd = DirectCast(.GetObject(acBlkTbl(Autodesk.AutoCAD.DatabaseServices.BlockTableRecord.ModelSpace), _
                Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite), Autodesk.AutoCAD.DatabaseServices.BlockTableRecord)
                Dim acArc As New Autodesk.AutoCAD.DatabaseServices.Arc( _
                New Autodesk.AutoCAD.Geometry.Point3d(X, Y, 0), _
                R, (PI * Angle1) / 180, (PI * Angle2) / 180)
                acArc.SetDatabaseDefaults()
                acArc.Layer = tLayer
                acBlkTblRcd.AppendEntity(acArc)
                .AddNewlyCreatedDBObject(acArc, True)
            End With
            acTrans.Commit()
        End Using
    End Sub
    ''' <summary>
    ''' Draws a circle of radius R centred at (X,Y), Z 0, on layer tLayer; Add_Axis_Bubble uses it
    ''' for the outline of the axis marker.
    ''' </summary>
    Public Sub Add_Circle(ByVal X As Decimal, ByVal Y As Decimal, ByVal R As Decimal, ByVal tLayer As String)
        Dim acDoc As Autodesk.AutoCAD.ApplicationServices.Document = _
        Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Autodesk.AutoCAD.DatabaseServices.Database = acDoc.Database
        Using acTrans As Autodesk.AutoCAD.DatabaseServices.Transaction = acCurDb.TransactionManager.StartTransaction()
            With acTrans
                Dim acBlkTbl As Autodesk.AutoCAD.DatabaseServices.BlockTable
                acBlkTbl = DirectCast(.GetObject(acCurDb.BlockTableId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead), Autodesk.AutoCAD.DatabaseServices.BlockTable)
                Dim acBlkTblRcd As Autodesk.AutoCAD.DatabaseServices.BlockTableRecord
                acBlkTblRcd = DirectCast(.GetObject(acBlkTbl(Autodesk.AutoCAD.DatabaseServices.BlockTableRecord.ModelSpace), Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite), Autodesk.AutoCAD.DatabaseServices.BlockTableRecord)
                Dim acCircle As New Autodesk.AutoCAD.DatabaseServices.Circle()
                acCircle.SetDatabaseDefaults()
                acCircle.Center = New Autodesk.AutoCAD.Geometry.Point3d(X, Y, 0)
                acCircle.Radius = R
                acCircle.Layer = tLayer
                acBlkTblRcd.AppendEntity(acCircle)
                .AddNewlyCreatedDBObject(acCircle, True)
            End With
            acTrans.Commit()
        End Using
    End Sub
    ''' <summary>
    ''' Draws the bubble that surrounds a bar number: a circle of radius SYS_D_TextH_SM on LA.KHAC,
    ''' so its diameter is twice the small text height and the number Add_Text_ST writes at the same
    ''' centre fits inside.
    ''' </summary>
    Public Sub Add_Circle_ST(ByVal X As Decimal, ByVal Y As Decimal)
        Dim acDoc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Autodesk.AutoCAD.DatabaseServices.Database = acDoc.Database

        Using acTrans As Autodesk.AutoCAD.DatabaseServices.Transaction = acCurDb.TransactionManager.StartTransaction()

            With acTrans
                Dim acBlkTbl As Autodesk.AutoCAD.DatabaseServices.BlockTable
                acBlkTbl = DirectCast(.GetObject(acCurDb.BlockTableId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead), Autodesk.AutoCAD.DatabaseServices.BlockTable)

                Dim acBlkTblRcd As Autodesk.AutoCAD.DatabaseServices.BlockTableRecord
                acBlkTblRcd = DirectCast(.GetObject(acBlkTbl(Autodesk.AutoCAD.DatabaseServices.BlockTableRecord.ModelSpace), Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite), Autodesk.AutoCAD.DatabaseServices.BlockTableRecord)
                Dim acCircle As New Autodesk.AutoCAD.DatabaseServices.Circle()
                acCircle.SetDatabaseDefaults()
                acCircle.Center = New Autodesk.AutoCAD.Geometry.Point3d(X, Y, 0)
                acCircle.Radius = SYS_D_TextH_SM
                acCircle.Layer = "LA.KHAC"
                acBlkTblRcd.AppendEntity(acCircle)
                .AddNewlyCreatedDBObject(acCircle, True)
            End With
            acTrans.Commit()
        End Using
    End Sub
    ''' <summary>
    ''' Builds an open lightweight polyline through the points in pArray, in list order, with no
    ''' bulges or widths. Each item must be a boxed Point2d; an empty list returns before a
    ''' transaction is opened, and a closed shape needs its first point repeated at the end, as
    ''' Add_CONKE does.
    ''' </summary>
    Public Sub Add_PLine(ByVal pArray As ArrayList, ByVal tLayer As String)
        Dim acDoc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Autodesk.AutoCAD.DatabaseServices.Database = acDoc.Database
        If pArray.Count = 0 Then Exit Sub
        Using acTrans As Autodesk.AutoCAD.DatabaseServices.Transaction = acCurDb.TransactionManager.StartTransaction()
            With acTrans
                Dim acBlkTbl As Autodesk.AutoCAD.DatabaseServices.BlockTable
                acBlkTbl = DirectCast(.GetObject(acCurDb.BlockTableId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead), Autodesk.AutoCAD.DatabaseServices.BlockTable)
                Dim acBlkTblRcd As Autodesk.AutoCAD.DatabaseServices.BlockTableRecord
                acBlkTblRcd = DirectCast(.GetObject(acBlkTbl(Autodesk.AutoCAD.DatabaseServices.BlockTableRecord.ModelSpace), Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite), Autodesk.AutoCAD.DatabaseServices.BlockTableRecord)
                Dim acPoly As New Autodesk.AutoCAD.DatabaseServices.Polyline()
                acPoly.SetDatabaseDefaults()
                Dim i As Integer
                ' Because i grows from 0, each vertex is inserted after the previous one, keeping
                ' the list order.
                For i = 0 To pArray.Count - 1
                    Dim tPoint As Autodesk.AutoCAD.Geometry.Point2d = pArray(i)
                    acPoly.AddVertexAt(i, tPoint, 0, 0, 0)
                Next
                acPoly.Layer = tLayer
                acBlkTblRcd.AppendEntity(acPoly)
                .AddNewlyCreatedDBObject(acPoly, True)
            End With
            acTrans.Commit()
        End Using
    End Sub
    ''' <summary>
    ''' Same as Add_PLine, but also sets a color index on the entity that overrides the layer color;
    ''' Add_CONKE passes 5.
    ''' </summary>
    Public Sub Add_PLine_with_Layer_Color(ByVal pArray As ArrayList, ByVal tLayer As String, ByVal Color_ID As Integer)
        Dim acDoc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Autodesk.AutoCAD.DatabaseServices.Database = acDoc.Database
        If pArray.Count = 0 Then Exit Sub
        Using acTrans As Autodesk.AutoCAD.DatabaseServices.Transaction = acCurDb.TransactionManager.StartTransaction()
            With acTrans
                Dim acBlkTbl As Autodesk.AutoCAD.DatabaseServices.BlockTable
                acBlkTbl = DirectCast(.GetObject(acCurDb.BlockTableId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead), Autodesk.AutoCAD.DatabaseServices.BlockTable)
                Dim acBlkTblRcd As Autodesk.AutoCAD.DatabaseServices.BlockTableRecord
                acBlkTblRcd = DirectCast(.GetObject(acBlkTbl(Autodesk.AutoCAD.DatabaseServices.BlockTableRecord.ModelSpace), Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite), Autodesk.AutoCAD.DatabaseServices.BlockTableRecord)
                Dim acPoly As New Autodesk.AutoCAD.DatabaseServices.Polyline()
                acPoly.SetDatabaseDefaults()
                Dim i As Integer
                For i = 0 To pArray.Count - 1
                    Dim tPoint As Autodesk.AutoCAD.Geometry.Point2d = pArray(i)
                    acPoly.AddVertexAt(i, tPoint, 0, 0, 0)
                Next
                acPoly.Layer = tLayer
                acPoly.ColorIndex = Color_ID
                acBlkTblRcd.AppendEntity(acPoly)
                .AddNewlyCreatedDBObject(acPoly, True)
            End With
            acTrans.Commit()
        End Using
    End Sub
    ''' <summary>
    ''' Draws a two-segment polyline through three given points in order, e.g. for a bent leg.
    ''' </summary>
    Public Sub Add_PLine2(ByVal X1 As Decimal, ByVal Y1 As Decimal, ByVal X2 As Decimal, ByVal Y2 As Decimal, ByVal X3 As Decimal, ByVal Y3 As Decimal, ByVal tLayer As String)
        Dim acDoc As Autodesk.AutoCAD.ApplicationServices.Document = _
        Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Autodesk.AutoCAD.DatabaseServices.Database = acDoc.Database
        Using acTrans As Autodesk.AutoCAD.DatabaseServices.Transaction = acCurDb.TransactionManager.StartTransaction()
            With acTrans
                Dim acBlkTbl As Autodesk.AutoCAD.DatabaseServices.BlockTable
                acBlkTbl = DirectCast(.GetObject(acCurDb.BlockTableId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead), Autodesk.AutoCAD.DatabaseServices.BlockTable)
                Dim acBlkTblRcd As Autodesk.AutoCAD.DatabaseServices.BlockTableRecord
                acBlkTblRcd = DirectCast(.GetObject(acBlkTbl(Autodesk.AutoCAD.DatabaseServices.BlockTableRecord.ModelSpace), Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite), Autodesk.AutoCAD.DatabaseServices.BlockTableRecord)
                Dim acPoly As New Autodesk.AutoCAD.DatabaseServices.Polyline()
                acPoly.SetDatabaseDefaults()
                acPoly.AddVertexAt(0, New Autodesk.AutoCAD.Geometry.Point2d(X1, Y1), 0, 0, 0)
                acPoly.AddVertexAt(1, New Autodesk.AutoCAD.Geometry.Point2d(X2, Y2), 0, 0, 0)
                acPoly.AddVertexAt(2, New Autodesk.AutoCAD.Geometry.Point2d(X3, Y3), 0, 0, 0)
                acPoly.Layer = tLayer
                acBlkTblRcd.AppendEntity(acPoly)
                .AddNewlyCreatedDBObject(acPoly, True)
            End With
            acTrans.Commit()
        End Using
    End Sub
    ''' <summary>
    ''' Writes left-justified small text in style S.STEXT at height SYS_D_TextH_SM on layer LA.TEXT,
    ''' with the caller's width factor. The style lookup requires S.STEXT to exist; with a missing
    ''' name the transaction ends without Commit and no text is added.
    ''' </summary>
    Public Sub Add_Text_L_SMText_With_WF(ByVal X As Decimal, ByVal Y As Decimal, ByVal tText As String, ByVal Width_Factor As Decimal)
        Dim acDoc As Autodesk.AutoCAD.ApplicationServices.Document = _
        Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Autodesk.AutoCAD.DatabaseServices.Database = acDoc.Database
        Using acTrans As Autodesk.AutoCAD.DatabaseServices.Transaction = acCurDb.TransactionManager.StartTransaction()
            With acTrans
                Dim acBlkTbl As Autodesk.AutoCAD.DatabaseServices.BlockTable
                acBlkTbl = DirectCast(.GetObject(acCurDb.BlockTableId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead), Autodesk.AutoCAD.DatabaseServices.BlockTable)
                Dim acBlkTblRcd As Autodesk.AutoCAD.DatabaseServices.BlockTableRecord
                acBlkTblRcd = DirectCast(.GetObject(acBlkTbl(Autodesk.AutoCAD.DatabaseServices.BlockTableRecord.ModelSpace), _
                Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite), Autodesk.AutoCAD.DatabaseServices.BlockTableRecord)
                Dim TextStyle_Table As Autodesk.AutoCAD.DatabaseServices.TextStyleTable
                TextStyle_Table = .GetObject(acCurDb.TextStyleTableId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
                Dim acText As New Autodesk.AutoCAD.DatabaseServices.DBText()
                acText.SetDatabaseDefaults()
                ' With the default left justification, Position is the left end of the text
                ' baseline, so (X,Y) is the lower-left point of the first character.
                acText.Position = New Autodesk.AutoCAD.Geometry.Point3d(X, Y, 0)
                Call SET_TEXT_STYLE(acText, TextStyle_Table("S.STEXT"))
                acText.Height = SYS_D_TextH_SM
                acText.TextString = tText
                acText.WidthFactor = Width_Factor
                acText.Layer = "LA.TEXT"
                acBlkTblRcd.AppendEntity(acText)
                .AddNewlyCreatedDBObject(acText, True)
            End With
            acTrans.Commit()
        End Using
    End Sub
    ''' <summary>
    ''' Same as Add_Text_L_SMText_With_WF with the width fixed at 0.75, so characters are three
    ''' quarters of the style's normal width.
    ''' </summary>
    Public Sub Add_Text_L_SMText(ByVal X As Decimal, ByVal Y As Decimal, ByVal tText As String)
        Dim acDoc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Autodesk.AutoCAD.DatabaseServices.Database = acDoc.Database

        Using acTrans As Autodesk.AutoCAD.DatabaseServices.Transaction = acCurDb.TransactionManager.StartTransaction()

            With acTrans
                Dim acBlkTbl As Autodesk.AutoCAD.DatabaseServices.BlockTable
                acBlkTbl = DirectCast(.GetObject(acCurDb.BlockTableId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead), Autodesk.AutoCAD.DatabaseServices.BlockTable)
                Dim acBlkTblRcd As Autodesk.AutoCAD.DatabaseServices.BlockTableRecord
                acBlkTblRcd = DirectCast(.GetObject(acBlkTbl(Autodesk.AutoCAD.DatabaseServices.BlockTableRecord.ModelSpace), Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite), Autodesk.AutoCAD.DatabaseServices.BlockTableRecord)

                Dim TextStyle_Table As Autodesk.AutoCAD.DatabaseServices.TextStyleTable
                TextStyle_Table = .GetObject(acCurDb.TextStyleTableId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
                Dim acText As New Autodesk.AutoCAD.DatabaseServices.DBText()
                acText.SetDatabaseDefaults()
                acText.Position = New Autodesk.AutoCAD.Geometry.Point3d(X, Y, 0)
                Call SET_TEXT_STYLE(acText, TextStyle_Table("S.STEXT"))
                acText.Height = SYS_D_TextH_SM
                acText.TextString = tText
                acText.WidthFactor = 0.75
                acText.Layer = "LA.TEXT"
                acBlkTblRcd.AppendEntity(acText)
                .AddNewlyCreatedDBObject(acText, True)
            End With
            acTrans.Commit()
        End Using
    End Sub
    ''' <summary>
    ''' Left-justified S.STEXT text with the caller's height and layer and width factor 0.75, for
    ''' sizes other than the shared globals.
    ''' </summary>
    Public Sub Add_Text_L_SMText_3(ByVal X As Decimal, ByVal Y As Decimal, ByVal tText As String, ByVal tText_Height As Decimal, ByVal tText_Layer As String)
        Dim acDoc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Autodesk.AutoCAD.DatabaseServices.Database = acDoc.Database

        Using acTrans As Autodesk.AutoCAD.DatabaseServices.Transaction = acCurDb.TransactionManager.StartTransaction()

            With acTrans
                Dim acBlkTbl As Autodesk.AutoCAD.DatabaseServices.BlockTable
                acBlkTbl = DirectCast(.GetObject(acCurDb.BlockTableId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead), Autodesk.AutoCAD.DatabaseServices.BlockTable)

                Dim acBlkTblRcd As Autodesk.AutoCAD.DatabaseServices.BlockTableRecord
                acBlkTblRcd = DirectCast(.GetObject(acBlkTbl(Autodesk.AutoCAD.DatabaseServices.BlockTableRecord.ModelSpace), Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite), Autodesk.AutoCAD.DatabaseServices.BlockTableRecord)

                Dim TextStyle_Table As Autodesk.AutoCAD.DatabaseServices.TextStyleTable
                TextStyle_Table = .GetObject(acCurDb.TextStyleTableId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
                Dim acText As New Autodesk.AutoCAD.DatabaseServices.DBText()
                acText.SetDatabaseDefaults()
                acText.Position = New Autodesk.AutoCAD.Geometry.Point3d(X, Y, 0)
                Call SET_TEXT_STYLE(acText, TextStyle_Table("S.STEXT"))
                acText.Height = tText_Height
                acText.TextString = tText
                acText.WidthFactor = 0.75
                acText.Layer = tText_Layer
                acBlkTblRcd.AppendEntity(acText)
                .AddNewlyCreatedDBObject(acText, True)
            End With
            acTrans.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Left-justified text in style S.BTEXT at SYS_D_TextH_BIG on the given layer; color index 4 is
    ''' set on the entity, so it shows in that color whatever the layer's color.
    ''' </summary>
    Public Sub Add_Text_L_BIGText_with_Layer(ByVal X As Decimal, ByVal Y As Decimal, ByVal tText As String, ByVal tLayer As String)
        Dim acDoc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Autodesk.AutoCAD.DatabaseServices.Database = acDoc.Database
        Using acTrans As Autodesk.AutoCAD.DatabaseServices.Transaction = acCurDb.TransactionManager.StartTransaction()

            With acTrans
                Dim acBlkTbl As Autodesk.AutoCAD.DatabaseServices.BlockTable
                acBlkTbl = DirectCast(.GetObject(acCurDb.BlockTableId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead), Autodesk.AutoCAD.DatabaseServices.BlockTable)

                Dim acBlkTblRcd As Autodesk.AutoCAD.DatabaseServices.BlockTableRecord
                acBlkTblRcd = DirectCast(.GetObject(acBlkTbl(Autodesk.AutoCAD.DatabaseServices.BlockTableRecord.ModelSpace), Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite), Autodesk.AutoCAD.DatabaseServices.BlockTableRecord)

                Dim TextStyle_Table As Autodesk.AutoCAD.DatabaseServices.TextStyleTable
                TextStyle_Table = .GetObject(acCurDb.TextStyleTableId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
                Dim acText As New Autodesk.AutoCAD.DatabaseServices.DBText()
                acText.SetDatabaseDefaults()
                acText.Position = New Autodesk.AutoCAD.Geometry.Point3d(X, Y, 0)
                Call SET_TEXT_STYLE(acText, TextStyle_Table("S.BTEXT"))
                acText.Height = SYS_D_TextH_BIG
                acText.TextString = tText
                acText.WidthFactor = 0.75
                acText.Layer = tLayer
                acText.ColorIndex = 4
                acBlkTblRcd.AppendEntity(acText)
                .AddNewlyCreatedDBObject(acText, True)
            End With
            acTrans.Commit()
        End Using
    End Sub
    ''' <summary>
    ''' Writes text centred both ways on (X,Y) in S.BTEXT at SYS_D_TextH_MID, color index 4, on
    ''' LA.TEXT. Add_Axis_Bubble places it at a circle's centre so the label sits in the middle of
    ''' the marker.
    ''' </summary>
    Public Sub Add_Text_MC_MIDText(ByVal X As Decimal, ByVal Y As Decimal, ByVal tText As String)
        Dim acDoc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Autodesk.AutoCAD.DatabaseServices.Database = acDoc.Database
        Using acTrans As Autodesk.AutoCAD.DatabaseServices.Transaction = acCurDb.TransactionManager.StartTransaction()
            With acTrans
                Dim acBlkTbl As Autodesk.AutoCAD.DatabaseServices.BlockTable
                acBlkTbl = DirectCast(.GetObject(acCurDb.BlockTableId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead), Autodesk.AutoCAD.DatabaseServices.BlockTable)

                Dim acBlkTblRcd As Autodesk.AutoCAD.DatabaseServices.BlockTableRecord
                acBlkTblRcd = DirectCast(.GetObject(acBlkTbl(Autodesk.AutoCAD.DatabaseServices.BlockTableRecord.ModelSpace), Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite), Autodesk.AutoCAD.DatabaseServices.BlockTableRecord)

                Dim TextStyle_Table As Autodesk.AutoCAD.DatabaseServices.TextStyleTable
                TextStyle_Table = .GetObject(acCurDb.TextStyleTableId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
                Dim acText As New Autodesk.AutoCAD.DatabaseServices.DBText()
                acText.SetDatabaseDefaults()
                ' With any justification other than left, AlignmentPoint rather than Position
                ' anchors the text, so both modes are set first and the point is then assigned to
                ' AlignmentPoint.
                acText.HorizontalMode = Autodesk.AutoCAD.DatabaseServices.TextHorizontalMode.TextCenter
                acText.VerticalMode = Autodesk.AutoCAD.DatabaseServices.TextVerticalMode.TextVerticalMid
                acText.AlignmentPoint = New Autodesk.AutoCAD.Geometry.Point3d(X, Y, 0)
                Call SET_TEXT_STYLE(acText, TextStyle_Table("S.BTEXT"))
                acText.Height = SYS_D_TextH_MID
                acText.TextString = tText
                acText.WidthFactor = 0.75
                acText.Layer = "LA.TEXT"
                acText.ColorIndex = 4
                acBlkTblRcd.AppendEntity(acText)
                .AddNewlyCreatedDBObject(acText, True)
            End With
            acTrans.Commit()
        End Using
    End Sub
    ''' <summary>
    ''' Small S.STEXT text centred on X with its baseline at Y, since only the horizontal mode
    ''' changes and the vertical reference stays the baseline. The bar label methods place it just
    ''' above and below their leader lines.
    ''' </summary>
    Public Sub Add_Text_M_SMText(ByVal X As Decimal, ByVal Y As Decimal, ByVal tText As String)
        Dim acDoc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Autodesk.AutoCAD.DatabaseServices.Database = acDoc.Database

        Using acTrans As Autodesk.AutoCAD.DatabaseServices.Transaction = acCurDb.TransactionManager.StartTransaction()

            With acTrans
                Dim acBlkTbl As Autodesk.AutoCAD.DatabaseServices.BlockTable
                acBlkTbl = DirectCast(.GetObject(acCurDb.BlockTableId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead), Autodesk.AutoCAD.DatabaseServices.BlockTable)

                Dim acBlkTblRcd As Autodesk.AutoCAD.DatabaseServices.BlockTableRecord
                acBlkTblRcd = DirectCast(.GetObject(acBlkTbl(Autodesk.AutoCAD.DatabaseServices.BlockTableRecord.ModelSpace), Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite), Autodesk.AutoCAD.DatabaseServices.BlockTableRecord)

                Dim TextStyle_Table As Autodesk.AutoCAD.DatabaseServices.TextStyleTable
                TextStyle_Table = .GetObject(acCurDb.TextStyleTableId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
                Dim acText As New Autodesk.AutoCAD.DatabaseServices.DBText()
                acText.SetDatabaseDefaults()
                acText.HorizontalMode = Autodesk.AutoCAD.DatabaseServices.TextHorizontalMode.TextCenter
                acText.AlignmentPoint = New Autodesk.AutoCAD.Geometry.Point3d(X, Y, 0)
                Call SET_TEXT_STYLE(acText, TextStyle_Table("S.STEXT"))
                acText.Height = SYS_D_TextH_SM
                acText.TextString = tText
                acText.WidthFactor = 0.75
                acText.Layer = "LA.TEXT"
                acBlkTblRcd.AppendEntity(acText)
                .AddNewlyCreatedDBObject(acText, True)
            End With
            acTrans.Commit()
        End Using
    End Sub
    ''' <summary>
    ''' Same as Add_Text_M_SMText with a width factor chosen by the caller, e.g. to squeeze a long
    ''' label into a fixed span.
    ''' </summary>
    Public Sub Add_Text_M_SMText_With_WF(ByVal X As Decimal, ByVal Y As Decimal, ByVal tText As String, ByVal Width_Factor As Decimal)
        Dim acDoc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Autodesk.AutoCAD.DatabaseServices.Database = acDoc.Database

        Using acTrans As Autodesk.AutoCAD.DatabaseServices.Transaction = acCurDb.TransactionManager.StartTransaction()

            With acTrans
                Dim acBlkTbl As Autodesk.AutoCAD.DatabaseServices.BlockTable
                acBlkTbl = DirectCast(.GetObject(acCurDb.BlockTableId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead), Autodesk.AutoCAD.DatabaseServices.BlockTable)

                Dim acBlkTblRcd As Autodesk.AutoCAD.DatabaseServices.BlockTableRecord
                acBlkTblRcd = DirectCast(.GetObject(acBlkTbl(Autodesk.AutoCAD.DatabaseServices.BlockTableRecord.ModelSpace), Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite), Autodesk.AutoCAD.DatabaseServices.BlockTableRecord)

                Dim TextStyle_Table As Autodesk.AutoCAD.DatabaseServices.TextStyleTable
                TextStyle_Table = .GetObject(acCurDb.TextStyleTableId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
                Dim acText As New Autodesk.AutoCAD.DatabaseServices.DBText()
                acText.SetDatabaseDefaults()
                acText.HorizontalMode = Autodesk.AutoCAD.DatabaseServices.TextHorizontalMode.TextCenter
                acText.AlignmentPoint = New Autodesk.AutoCAD.Geometry.Point3d(X, Y, 0)
                Call SET_TEXT_STYLE(acText, TextStyle_Table("S.STEXT"))
                acText.Height = SYS_D_TextH_SM
                acText.TextString = tText
                acText.WidthFactor = Width_Factor
                acText.Layer = "LA.TEXT"
                acBlkTblRcd.AppendEntity(acText)
                .AddNewlyCreatedDBObject(acText, True)
            End With
            acTrans.Commit()
        End Using
    End Sub
    ''' <summary>
    ''' Baseline-centred text at SYS_D_TextH_BIG on the given layer, color index 4, using the
    ''' S.STEXT style with the big height.
    ''' </summary>
    Public Sub Add_Text_M_BIGText_With_Layer(ByVal X As Decimal, ByVal Y As Decimal, ByVal tText As String, ByVal tLayer As String)
        Dim acDoc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Autodesk.AutoCAD.DatabaseServices.Database = acDoc.Database

        Using acTrans As Autodesk.AutoCAD.DatabaseServices.Transaction = acCurDb.TransactionManager.StartTransaction()

            With acTrans
                Dim acBlkTbl As Autodesk.AutoCAD.DatabaseServices.BlockTable
                acBlkTbl = DirectCast(.GetObject(acCurDb.BlockTableId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead), Autodesk.AutoCAD.DatabaseServices.BlockTable)

                Dim acBlkTblRcd As Autodesk.AutoCAD.DatabaseServices.BlockTableRecord
                acBlkTblRcd = DirectCast(.GetObject(acBlkTbl(Autodesk.AutoCAD.DatabaseServices.BlockTableRecord.ModelSpace), Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite), Autodesk.AutoCAD.DatabaseServices.BlockTableRecord)

                Dim TextStyle_Table As Autodesk.AutoCAD.DatabaseServices.TextStyleTable
                TextStyle_Table = .GetObject(acCurDb.TextStyleTableId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
                Dim acText As New Autodesk.AutoCAD.DatabaseServices.DBText()
                acText.SetDatabaseDefaults()
                acText.HorizontalMode = Autodesk.AutoCAD.DatabaseServices.TextHorizontalMode.TextCenter
                acText.AlignmentPoint = New Autodesk.AutoCAD.Geometry.Point3d(X, Y, 0)
                Call SET_TEXT_STYLE(acText, TextStyle_Table("S.STEXT"))
                acText.Height = SYS_D_TextH_BIG
                acText.TextString = tText
                acText.WidthFactor = 0.75
                acText.Layer = tLayer
                acText.ColorIndex = 4
                acBlkTblRcd.AppendEntity(acText)
                .AddNewlyCreatedDBObject(acText, True)
            End With
            acTrans.Commit()
        End Using
    End Sub
    ''' <summary>
    ''' Same as Add_Text_M_BIGText_With_Layer with the width factor supplied by the caller.
    ''' </summary>
    Public Sub Add_Text_M_BIGText_with_Layer_WFactor(ByVal X As Decimal, ByVal Y As Decimal, ByVal tText As String, ByVal tLayer As String, ByVal WFactor As Decimal)
        Dim acDoc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Autodesk.AutoCAD.DatabaseServices.Database = acDoc.Database

        Using acTrans As Autodesk.AutoCAD.DatabaseServices.Transaction = acCurDb.TransactionManager.StartTransaction()

            With acTrans
                Dim acBlkTbl As Autodesk.AutoCAD.DatabaseServices.BlockTable
                acBlkTbl = DirectCast(.GetObject(acCurDb.BlockTableId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead), Autodesk.AutoCAD.DatabaseServices.BlockTable)

                Dim acBlkTblRcd As Autodesk.AutoCAD.DatabaseServices.BlockTableRecord
                acBlkTblRcd = DirectCast(.GetObject(acBlkTbl(Autodesk.AutoCAD.DatabaseServices.BlockTableRecord.ModelSpace), Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite), Autodesk.AutoCAD.DatabaseServices.BlockTableRecord)

                Dim TextStyle_Table As Autodesk.AutoCAD.DatabaseServices.TextStyleTable
                TextStyle_Table = .GetObject(acCurDb.TextStyleTableId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
                Dim acText As New Autodesk.AutoCAD.DatabaseServices.DBText()
                acText.SetDatabaseDefaults()
                acText.HorizontalMode = Autodesk.AutoCAD.DatabaseServices.TextHorizontalMode.TextCenter
                acText.AlignmentPoint = New Autodesk.AutoCAD.Geometry.Point3d(X, Y, 0)
                Call SET_TEXT_STYLE(acText, TextStyle_Table("S.STEXT"))
                acText.Height = SYS_D_TextH_BIG
                acText.TextString = tText
                acText.WidthFactor = WFactor
                acText.Layer = tLayer
                acText.ColorIndex = 4
                acBlkTblRcd.AppendEntity(acText)
                .AddNewlyCreatedDBObject(acText, True)
            End With
            acTrans.Commit()
        End Using
    End Sub
    ''' <summary>
    ''' Right-justified S.BTEXT text at SYS_D_TextH_MID whose baseline ends at (X,Y), with the
    ''' narrower width factor 0.6, on the given layer.
    ''' </summary>
    Public Sub Add_Text_R_MIDText_2(ByVal X As Decimal, ByVal Y As Decimal, ByVal tText As String, ByVal tLayer As String)
        Dim acDoc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Autodesk.AutoCAD.DatabaseServices.Database = acDoc.Database
        Using acTrans As Autodesk.AutoCAD.DatabaseServices.Transaction = acCurDb.TransactionManager.StartTransaction()
            With acTrans
                Dim acBlkTbl As Autodesk.AutoCAD.DatabaseServices.BlockTable
                acBlkTbl = DirectCast(.GetObject(acCurDb.BlockTableId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead), Autodesk.AutoCAD.DatabaseServices.BlockTable)

                Dim acBlkTblRcd As Autodesk.AutoCAD.DatabaseServices.BlockTableRecord
                acBlkTblRcd = DirectCast(.GetObject(acBlkTbl(Autodesk.AutoCAD.DatabaseServices.BlockTableRecord.ModelSpace), Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite), Autodesk.AutoCAD.DatabaseServices.BlockTableRecord)

                Dim TextStyle_Table As Autodesk.AutoCAD.DatabaseServices.TextStyleTable
                TextStyle_Table = .GetObject(acCurDb.TextStyleTableId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
                Dim acText As New Autodesk.AutoCAD.DatabaseServices.DBText()
                acText.SetDatabaseDefaults()
                acText.HorizontalMode = Autodesk.AutoCAD.DatabaseServices.TextHorizontalMode.TextRight
                acText.AlignmentPoint = New Autodesk.AutoCAD.Geometry.Point3d(X, Y, 0)
                Call SET_TEXT_STYLE(acText, TextStyle_Table("S.BTEXT"))
                acText.Height = SYS_D_TextH_MID
                acText.TextString = tText
                acText.WidthFactor = 0.6
                acText.Layer = tLayer
                acBlkTblRcd.AppendEntity(acText)
                .AddNewlyCreatedDBObject(acText, True)
            End With
            acTrans.Commit()
        End Using
    End Sub
    ''' <summary>
    ''' Writes a bar number centred both ways on (X,Y) at SYS_D_TextH_SM; with Add_Circle_ST at the
    ''' same point it forms the numbered bubble drawn by Add_SoThep.
    ''' </summary>
    Public Sub Add_Text_ST(ByVal X As Decimal, ByVal Y As Decimal, ByVal tText As String)
        Dim acDoc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Autodesk.AutoCAD.DatabaseServices.Database = acDoc.Database

        Using acTrans As Autodesk.AutoCAD.DatabaseServices.Transaction = acCurDb.TransactionManager.StartTransaction()

            With acTrans
                Dim acBlkTbl As Autodesk.AutoCAD.DatabaseServices.BlockTable
                acBlkTbl = DirectCast(.GetObject(acCurDb.BlockTableId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead), Autodesk.AutoCAD.DatabaseServices.BlockTable)

                Dim acBlkTblRcd As Autodesk.AutoCAD.DatabaseServices.BlockTableRecord
                acBlkTblRcd = DirectCast(.GetObject(acBlkTbl(Autodesk.AutoCAD.DatabaseServices.BlockTableRecord.ModelSpace), Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite), Autodesk.AutoCAD.DatabaseServices.BlockTableRecord)

                Dim TextStyle_Table As Autodesk.AutoCAD.DatabaseServices.TextStyleTable
                TextStyle_Table = .GetObject(acCurDb.TextStyleTableId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
                Dim acText As New Autodesk.AutoCAD.DatabaseServices.DBText()
                acText.SetDatabaseDefaults()
                acText.HorizontalMode = Autodesk.AutoCAD.DatabaseServices.TextHorizontalMode.TextCenter
                acText.VerticalMode = Autodesk.AutoCAD.DatabaseServices.TextVerticalMode.TextVerticalMid
                acText.AlignmentPoint = New Autodesk.AutoCAD.Geometry.Point3d(X, Y, 0)
                Call SET_TEXT_STYLE(acText, TextStyle_Table("S.STEXT"))
                acText.Height = SYS_D_TextH_SM
                acText.TextString = tText
                acText.Layer = "LA.TEXT"
                acText.WidthFactor = 0.75
                acBlkTblRcd.AppendEntity(acText)
                .AddNewlyCreatedDBObject(acText, True)
            End With
            acTrans.Commit()
        End Using
    End Sub
    ''' <summary>
    ''' Draws a horizontal break line at height Y over tX1 to tX2 in either order, overhanging both
    ''' ends by hLen, with a zigzag at the midpoint. With tX1 100, tX2 0, Y 0 and SYS_D_TextH_SM
    ''' 2.5: X1 0, X2 100, hLen 1, tLen 2.5 and Xcenter 50, giving vertices (-1,0), (48.75,0),
    ''' (48.75,1), (51.25,-1), (51.25,0), (101,0).
    ''' </summary>
    Public Sub Add_BreakLineX(ByVal tX1 As Object, ByVal tX2 As Object, ByVal Y As Object)
        Dim acDoc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Autodesk.AutoCAD.DatabaseServices.Database = acDoc.Database

        Using acTrans As Autodesk.AutoCAD.DatabaseServices.Transaction = acCurDb.TransactionManager.StartTransaction()
            Dim acBlkTbl As Autodesk.AutoCAD.DatabaseServices.BlockTable
            acBlkTbl = DirectCast(acTrans.GetObject(acCurDb.BlockTableId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead), Autodesk.AutoCAD.DatabaseServices.BlockTable)
            Dim acBlkTblRcd As Autodesk.AutoCAD.DatabaseServices.BlockTableRecord
            acBlkTblRcd = DirectCast(acTrans.GetObject(acBlkTbl(Autodesk.AutoCAD.DatabaseServices.BlockTableRecord.ModelSpace), Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite), Autodesk.AutoCAD.DatabaseServices.BlockTableRecord)
            Dim X1 As Object
            Dim X2 As Object
            ' Sorting the ends makes the overhangs point outward whatever order the caller uses;
            ' Min and Max are chosen at run time because the arguments are Object.
            X1 = System.Math.Min(tX1, tX2)
            X2 = System.Math.Max(tX1, tX2)
            Dim acPoly As New Autodesk.AutoCAD.DatabaseServices.Polyline
            Dim Xcenter As Decimal = (X1 + X2) / 2
            ' tLen is the width of the zigzag and hLen both its half-height and the end overhang;
            ' both follow the small text height, so break marks grow with the text.
            Dim tLen As Decimal = SYS_D_TextH_SM
            Dim hLen As Decimal = SYS_D_TextH_SM / 2.5
            acPoly.SetDatabaseDefaults()
            ' Vertices 2 and 3 form the diagonal stroke, rising hLen above the line before the
            ' centre and dropping hLen below after it, so the jag is tLen wide and 2*hLen tall.
            acPoly.AddVertexAt(0, New Autodesk.AutoCAD.Geometry.Point2d(X1 - hLen, Y), 0, 0, 0)
            acPoly.AddVertexAt(1, New Autodesk.AutoCAD.Geometry.Point2d(Xcenter - tLen / 2, Y), 0, 0, 0)
            acPoly.AddVertexAt(2, New Autodesk.AutoCAD.Geometry.Point2d(Xcenter - tLen / 2, Y + hLen), 0, 0, 0)
            acPoly.AddVertexAt(3, New Autodesk.AutoCAD.Geometry.Point2d(Xcenter + tLen / 2, Y - hLen), 0, 0, 0)
            acPoly.AddVertexAt(4, New Autodesk.AutoCAD.Geometry.Point2d(Xcenter + tLen / 2, Y), 0, 0, 0)
            acPoly.AddVertexAt(5, New Autodesk.AutoCAD.Geometry.Point2d(X2 + hLen, Y), 0, 0, 0)
            acPoly.Layer = "LA.KHAC"
            acBlkTblRcd.AppendEntity(acPoly)
            acTrans.AddNewlyCreatedDBObject(acPoly, True)
            acTrans.Commit()
        End Using
    End Sub
    ''' <summary>
    ''' Vertical counterpart of Add_BreakLineX: sorts tY1 and tY2, overhangs both ends by hLen and
    ''' puts the zigzag at the vertical midpoint, swinging hLen left then right of X. With X 0, Y
    ''' from 0 to 100 and SYS_D_TextH_SM 2.5 the vertices are (0,-1), (0,48.75), (-1,48.75),
    ''' (1,51.25), (0,51.25), (0,101).
    ''' </summary>
    Public Sub Add_BreakLineY(ByVal X As Object, ByVal tY1 As Object, ByVal tY2 As Object)
        Dim acDoc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Autodesk.AutoCAD.DatabaseServices.Database = acDoc.Database
        Using acTrans As Autodesk.AutoCAD.DatabaseServices.Transaction = acCurDb.TransactionManager.StartTransaction()
            Dim acBlkTbl As Autodesk.AutoCAD.DatabaseServices.BlockTable
            acBlkTbl = DirectCast(acTrans.GetObject(acCurDb.BlockTableId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead), Autodesk.AutoCAD.DatabaseServices.BlockTable)
            Dim acBlkTblRcd As Autodesk.AutoCAD.DatabaseServices.BlockTableRecord
            acBlkTblRcd = DirectCast(acTrans.GetObject(acBlkTbl(Autodesk.AutoCAD.DatabaseServices.BlockTableRecord.ModelSpace), Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite), Autodesk.AutoCAD.DatabaseServices.BlockTableRecord)
            Dim Y1 As Object
            Dim Y2 As Object
            Y1 = Math.Min(tY1, tY2)
            Y2 = Math.Max(tY1, tY2)
            Dim acPoly As New Autodesk.AutoCAD.DatabaseServices.Polyline
            Dim Ycenter As Decimal = (Y1 + Y2) / 2
            Dim hLen As Decimal = SYS_D_TextH_SM / 2.5
            Dim tLen As Decimal = SYS_D_TextH_SM
            acPoly.SetDatabaseDefaults()
            acPoly.AddVertexAt(0, New Autodesk.AutoCAD.Geometry.Point2d(X, Y1 - hLen), 0, 0, 0)
            acPoly.AddVertexAt(1, New Autodesk.AutoCAD.Geometry.Point2d(X, Ycenter - tLen / 2), 0, 0, 0)
            acPoly.AddVertexAt(2, New Autodesk.AutoCAD.Geometry.Point2d(X - hLen, Ycenter - tLen / 2), 0, 0, 0)
            acPoly.AddVertexAt(3, New Autodesk.AutoCAD.Geometry.Point2d(X + hLen, Ycenter + tLen / 2), 0, 0, 0)
            acPoly.AddVertexAt(4, New Autodesk.AutoCAD.Geometry.Point2d(X, Ycenter + tLen / 2), 0, 0, 0)
            acPoly.AddVertexAt(5, New Autodesk.AutoCAD.Geometry.Point2d(X, Y2 + hLen), 0, 0, 0)
            acPoly.Layer = "LA.KHAC"
            acBlkTblRcd.AppendEntity(acPoly)
            acTrans.AddNewlyCreatedDBObject(acPoly, True)
            acTrans.Commit()
        End Using
    End Sub
    ''' <summary>
    ''' Draws an axis marker at (X,Y): a circle of radius SYS_D_TextH_MID, the trimmed label centred
    ''' in it, and when Have_Leg is True a leg rising from the top of the circle. Labels with
    ''' B_Enable False draw nothing. With SYS_D_TextH_MID 4 and SYS_D_TextH_SM 2.5 the leg runs from
    ''' Y+4 to Y+5.6.
    ''' </summary>
    Public Sub Add_Axis_Bubble(ByVal X As Decimal, ByVal Y As Decimal, ByVal tLabel As Axis_Label_Info, ByVal Have_Leg As Boolean)
        If tLabel.B_Enable = False Then Exit Sub
        Add_Circle(X, Y, SYS_D_TextH_MID, "LA.KHAC")
        Add_Text_MC_MIDText(X, Y, tLabel.A_Axis_Label.Trim)
        If Have_Leg = True Then Add_Line(X, Y + SYS_D_TextH_MID, X, Y + SYS_D_TextH_MID + 0.64 * SYS_D_TextH_SM, "LA.KHAC")
    End Sub
    ''' <summary>
    ''' Draws a bar label: a leader 3.2 times SYS_D_TextH_SM long from (X,Y) to the left or right, a
    ''' numbered bubble one small text height past its end, and Quantity, %%c and Fi centred on the
    ''' leader just above it. %%c is the AutoCAD code for the diameter sign, so Quantity 4 and Fi 20
    ''' display as 4Ø20. With SYS_D_TextH_SM 2.5 and tLeft True: leader to X-8, bubble centred at
    ''' X-10.5 with radius 2.5 so its edge meets the leader end, text centred at X-4 with baseline
    ''' 0.8 above Y.
    ''' </summary>
    Public Sub Add_Bar_Label(ByVal X As Decimal, ByVal Y As Decimal, ByVal SH As Integer, ByVal Fi As Integer, ByVal Quantity As Integer, ByVal tLeft As Boolean)
        Dim tLegLen As Decimal = 3.2 * SYS_D_TextH_SM
        If tLeft = True Then
            Add_Line(X, Y, X - tLegLen, Y, "LA.KHAC")
            Add_SoThep(X - tLegLen - SYS_D_TextH_SM, Y, SH.ToString.Trim)
            Add_Text_M_SMText(X - tLegLen / 2, Y + 0.32 * SYS_D_TextH_SM, Quantity & "%%c" & Fi)
        Else
            Add_Line(X, Y, X + tLegLen, Y, "LA.KHAC")
            Add_SoThep(X + tLegLen + SYS_D_TextH_SM, Y, SH.ToString.Trim)
            Add_Text_M_SMText(X + tLegLen / 2, Y + 0.32 * SYS_D_TextH_SM, Quantity & "%%c" & Fi)
        End If
    End Sub
    ''' <summary>
    ''' Two-bar label: the leader reaches one extra small text height, to the bubble column, and two
    ''' bubbles sit that far above and below the leader end, so with radius h they touch at that
    ''' point. The first text's baseline is 0.32h above the line and the second's 1.32h below, so a
    ''' text of height h ends 0.32h under the line, mirroring the first. With h 2.5 and tLeft False:
    ''' leader X to X+10.5, bubbles at (X+10.5,Y±2.5), texts centred at X+4.
    ''' </summary>
    Public Sub Add_Bar_Label_2(ByVal X As Decimal, ByVal Y As Decimal, _
    ByVal SH1 As Integer, ByVal Fi1 As Integer, ByVal Quantity1 As Integer, _
    ByVal SH2 As Integer, ByVal Fi2 As Integer, ByVal Quantity2 As Integer, ByVal tLeft As Boolean)
        Dim tLegLen As Decimal = 3.2 * SYS_D_TextH_SM
        If tLeft = True Then
            Add_Line(X, Y, X - tLegLen - SYS_D_TextH_SM, Y, "LA.KHAC")
            Add_SoThep(X - tLegLen - SYS_D_TextH_SM, Y + SYS_D_TextH_SM, SH1.ToString.Trim)
            Add_Text_M_SMText(X - tLegLen / 2, Y + 0.32 * SYS_D_TextH_SM, Quantity1 & "%%c" & Fi1)
            Add_SoThep(X - tLegLen - SYS_D_TextH_SM, Y - SYS_D_TextH_SM, SH2.ToString.Trim)
            Add_Text_M_SMText(X - tLegLen / 2, Y - 1.32 * SYS_D_TextH_SM, Quantity2 & "%%c" & Fi2)
        Else
            Add_Line(X, Y, X + tLegLen + SYS_D_TextH_SM, Y, "LA.KHAC")
            Add_SoThep(X + tLegLen + SYS_D_TextH_SM, Y + SYS_D_TextH_SM, SH1.ToString.Trim)
            Add_Text_M_SMText(X + tLegLen / 2, Y + 0.32 * SYS_D_TextH_SM, Quantity1 & "%%c" & Fi1)
            Add_SoThep(X + tLegLen + SYS_D_TextH_SM, Y - SYS_D_TextH_SM, SH2.ToString.Trim)
            Add_Text_M_SMText(X + tLegLen / 2, Y - 1.32 * SYS_D_TextH_SM, Quantity2 & "%%c" & Fi2)
        End If
    End Sub
    ''' <summary>
    ''' Single-bar label whose line covers X1 to X2 and continues by the leader length on the chosen
    ''' side, to X1-3.2h on the left or X2+3.2h on the right. Bubble and text are placed from that
    ''' extension as Add_Bar_Label places them from X; the left form works from X1 and the right
    ''' from X2, so X1 is expected to be the smaller.
    ''' </summary>
    Public Sub Add_Bar_Label_by_2_Point(ByVal X1 As Decimal, ByVal X2 As Decimal, _
    ByVal Y As Decimal, ByVal SH As Integer, ByVal Fi As Integer, ByVal Quantity As Integer, ByVal tLeft As Boolean)
        Dim tLegLen As Decimal = 3.2 * SYS_D_TextH_SM
        If tLeft = True Then
            Add_Line(X1 - tLegLen, Y, X2, Y, "LA.KHAC")
            Add_SoThep(X1 - tLegLen - SYS_D_TextH_SM, Y, SH.ToString.Trim)
            Add_Text_M_SMText(X1 - tLegLen / 2, Y + 0.32 * SYS_D_TextH_SM, Quantity & "%%c" & Fi)
        Else
            Add_Line(X1, Y, X2 + tLegLen, Y, "LA.KHAC")
            Add_SoThep(X2 + tLegLen + SYS_D_TextH_SM, Y, SH.ToString.Trim)
            Add_Text_M_SMText(X2 + tLegLen / 2, Y + 0.32 * SYS_D_TextH_SM, Quantity & "%%c" & Fi)
        End If
    End Sub
    ''' <summary>
    ''' Two-bar label over the span X1 to X2, combining the span line of Add_Bar_Label_by_2_Point
    ''' with the stacked bubbles of Add_Bar_Label_2. The lower text baseline here is 1.44h below the
    ''' line rather than 1.32h, leaving 0.44h between the line and the top of that text; e.g. h 2.5
    ''' puts the baseline at Y-3.6.
    ''' </summary>
    Public Sub Add_Bar_Label_by_2_Point_2(ByVal X1 As Decimal, ByVal X2 As Decimal, _
    ByVal Y As Decimal, _
    ByVal SH1 As Integer, ByVal Fi1 As Integer, ByVal Quantity1 As Integer, _
    ByVal SH2 As Integer, ByVal Fi2 As Integer, ByVal Quantity2 As Integer, ByVal tLeft As Boolean)
        Dim tLegLen As Decimal = 3.2 * SYS_D_TextH_SM
        If tLeft = True Then
            Add_Line(X1 - tLegLen - SYS_D_TextH_SM, Y, X2, Y, "LA.KHAC")
            Add_SoThep(X1 - tLegLen - SYS_D_TextH_SM, Y + SYS_D_TextH_SM, SH1.ToString.Trim)
            Add_Text_M_SMText(X1 - tLegLen / 2, Y + 0.32 * SYS_D_TextH_SM, Quantity1 & "%%c" & Fi1)
            Add_SoThep(X1 - tLegLen - SYS_D_TextH_SM, Y - SYS_D_TextH_SM, SH2.ToString.Trim)
            Add_Text_M_SMText(X1 - tLegLen / 2, Y - 1.44 * SYS_D_TextH_SM, Quantity2 & "%%c" & Fi2)
        Else
            Add_Line(X1, Y, X2 + tLegLen + SYS_D_TextH_SM, Y, "LA.KHAC")
            Add_SoThep(X2 + tLegLen + SYS_D_TextH_SM, Y + SYS_D_TextH_SM, SH1.ToString.Trim)
            Add_Text_M_SMText(X2 + tLegLen / 2, Y + 0.32 * SYS_D_TextH_SM, Quantity1 & "%%c" & Fi1)
            Add_SoThep(X2 + tLegLen + SYS_D_TextH_SM, Y - SYS_D_TextH_SM, SH2.ToString.Trim)
            Add_Text_M_SMText(X2 + tLegLen / 2, Y - 1.44 * SYS_D_TextH_SM, Quantity2 & "%%c" & Fi2)
        End If
    End Sub
    ''' <summary>
    ''' Draws a numbered bubble: Add_Circle_ST and Add_Text_ST share the centre (X,Y), each
    ''' committing in its own transaction.
    ''' </summary>
    Public Sub Add_SoThep(ByVal X As Object, ByVal Y As Object, ByVal SoThep As Object)
        Add_Circle_ST(X, Y)
        Add_Text_ST(X, Y, SoThep)
    End Sub
    ''' <summary>
    ''' Draws an elevation mark at (X,Y): the BLOCK.COS symbol, a vertical line, a horizontal line,
    ''' and EL formatted as text right-aligned above the right end of that line. Positions are
    ''' multiples of SYS_Draw_Scale; with scale 25 the vertical line is at X+87.5 from Y to Y+250,
    ''' and the horizontal line runs from X+12.5 to X+347.5 at about Y+115.
    ''' </summary>
    Public Sub Add_CosCD(ByVal X As Decimal, ByVal Y As Decimal, ByVal EL As Decimal)
        Add_CosCD_Symbol(X, Y)
        Dim Xcenter_Line As Decimal = X + 3.5 * SYS_Draw_Scale
        Dim Xleft_Short_Line As Decimal = X + 3.5 * SYS_Draw_Scale - 3 * SYS_Draw_Scale
        Dim Xright_Short_Line As Decimal = X + 3.5 * SYS_Draw_Scale - 3 * SYS_Draw_Scale + 13.4 * SYS_Draw_Scale
        Dim Y1_Short_Line As Decimal = Y
        Dim Y2_Center_Line As Decimal = Y + 10 * SYS_Draw_Scale
        Dim Y3_Short_Line As Decimal = Y + 4.6000000000000005 * SYS_Draw_Scale
        Add_Line(Xcenter_Line, Y, Xcenter_Line, Y2_Center_Line, "LA.KHAC")
        Add_Line(Xleft_Short_Line, Y3_Short_Line, Xright_Short_Line, Y3_Short_Line, "LA.KHAC")
        ' EL is rounded to three decimals and turned into text, then the steps below add a sign
        ' and pad to three decimals. They look for "." and so rely on the string conversion using
        ' a period as decimal separator. Traces: 1.5 gives "+1.5" then "+1.500"; 2 gives "+2" then
        ' "+2.000"; 0.25 gives "+0.25" then "+0.250"; -0.5 stays "-0.5" then "-0.500".
        Dim EL_String As String = Math.Round(EL, 3)
        If EL >= 0 Then
            If EL >= 1 Then
                EL_String = "+" & EL_String
            Else
                ' Between 0 and 1, text starting with "." gets "+0" in front, e.g. ".25" becomes
                ' "+0.25"; otherwise a positive value just gains "+", and exactly 0 gets no sign
                ' here.
                If Left(EL_String, 1) = "." Then
                    EL_String = "+0" & EL_String
                ElseIf EL > 0 Then
                    EL_String = "+" & EL_String
                End If
            End If
            ' The checks inspect the character 2, 3 and 4 places from the end: "." 2 from the end
            ' means one decimal, so "00" is added; 3 from the end means two, so "0" is added;
            ' anything but "." 4 from the end means no decimals, so ".000" is added. They run in
            ' sequence, so once "00" is appended the later checks find "." 4 from the end and add
            ' nothing.
            If Left(Right(EL_String, 2), 1) = "." Then EL_String = EL_String & "00"
            If Left(Right(EL_String, 3), 1) = "." Then EL_String = EL_String & "0"
            If Left(Right(EL_String, 4), 1) <> "." Then EL_String = EL_String & ".000"
        Else
            If EL > -1 Then
                ' For values between -1 and 0, a leading "-." gains a zero after the minus, e.g.
                ' "-.5" becomes "-0.5"; other negatives keep their text.
                If Left(EL_String, 2) = "-." Then EL_String = "-0" & Right(EL_String, Len(EL_String) - 1)
            End If
            If Left(Right(EL_String, 2), 1) = "." Then EL_String = EL_String & "00"
            If Left(Right(EL_String, 3), 1) = "." Then EL_String = EL_String & "0"
            If Left(Right(EL_String, 4), 1) <> "." Then EL_String = EL_String & ".000"
        End If
        ' Zero gets the %%p prefix, the AutoCAD code for the plus-minus sign. Trace for EL 0: "0"
        ' takes no sign since EL > 0 is False, the padding turns it into "0.000", and this line
        ' makes "%%p0.000", shown as ±0.000.
        If EL = 0 Then EL_String = "%%p" & EL_String
        ' Right justification at the right end of the short line, raised by SYS_D_TextFoot, makes
        ' the label end where the line ends and sit just above it.
        Add_Text_R_CAODO(Xright_Short_Line, Y3_Short_Line + SYS_D_TextFoot, EL_String)
    End Sub
    ''' <summary>
    ''' Inserts the block BLOCK.COS at (X,Y) on LA.KHAC, scaled uniformly by SYS_Draw_Scale / 25:
    ''' scale 25 inserts it at full size and 50 at twice the size. The block must be in the
    ''' drawing's block table, otherwise the lookup throws and nothing is inserted.
    ''' </summary>
    Public Sub Add_CosCD_Symbol(ByVal X As Decimal, ByVal Y As Decimal)
        Dim acDoc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Autodesk.AutoCAD.DatabaseServices.Database = acDoc.Database
        Using acTrans As Autodesk.AutoCAD.DatabaseServices.Transaction = acCurDb.TransactionManager.StartTransaction()
            With acTrans
                Dim acBlkTbl As Autodesk.AutoCAD.DatabaseServices.BlockTable
                acBlkTbl = DirectCast(.GetObject(acCurDb.BlockTableId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead), Autodesk.AutoCAD.DatabaseServices.BlockTable)

                Dim acBlkTblRcd As Autodesk.AutoCAD.DatabaseServices.BlockTableRecord
                acBlkTblRcd = DirectCast(.GetObject(acBlkTbl(Autodesk.AutoCAD.DatabaseServices.BlockTableRecord.ModelSpace), Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite), Autodesk.AutoCAD.DatabaseServices.BlockTableRecord)

                Dim acBlockId As Autodesk.AutoCAD.DatabaseServices.ObjectId = acBlkTbl.Item("BLOCK.COS")

                Dim acBlkRef As New Autodesk.AutoCAD.DatabaseServices.BlockReference(New Autodesk.AutoCAD.Geometry.Point3d(X, Y, 0), acBlockId)
                acBlkRef.Layer = "LA.KHAC"
                acBlkRef.ScaleFactors = New Autodesk.AutoCAD.Geometry.Scale3d(SYS_Draw_Scale / 25, SYS_Draw_Scale / 25, SYS_Draw_Scale / 25)
                acBlkTblRcd.AppendEntity(acBlkRef)
                .AddNewlyCreatedDBObject(acBlkRef, True)
            End With
            acTrans.Commit()
        End Using
    End Sub
    Public Sub Add_Text_R_CAODO(ByVal X As Decimal, ByVal Y As Decimal, ByVal tText As String)
        Dim acDoc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Autodesk.AutoCAD.DatabaseServices.Database = acDoc.Database

        Using acTrans As Autodesk.AutoCAD.DatabaseServices.Transaction = acCurDb.TransactionManager.StartTransaction()

            With acTrans
                Dim acBlkTbl As Autodesk.AutoCAD.DatabaseServices.BlockTable
                acBlkTbl = DirectCast(.GetObject(acCurDb.BlockTableId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead), Autodesk.AutoCAD.DatabaseServices.BlockTable)

                Dim acBlkTblRcd As Autodesk.AutoCAD.DatabaseServices.BlockTableRecord
                acBlkTblRcd = DirectCast(.GetObject(acBlkTbl(Autodesk.AutoCAD.DatabaseServices.BlockTableRecord.ModelSpace), Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite), Autodesk.AutoCAD.DatabaseServices.BlockTableRecord)
                Dim TextStyle_Table As Autodesk.AutoCAD.DatabaseServices.TextStyleTable
                TextStyle_Table = .GetObject(acCurDb.TextStyleTableId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
                Dim acText As New Autodesk.AutoCAD.DatabaseServices.DBText()
                acText.SetDatabaseDefaults()
                acText.HorizontalMode = Autodesk.AutoCAD.DatabaseServices.TextHorizontalMode.TextRight
                acText.AlignmentPoint = New Autodesk.AutoCAD.Geometry.Point3d(X, Y, 0)
                Call SET_TEXT_STYLE(acText, TextStyle_Table("S.STEXT"))
                acText.Height = SYS_D_TextH_SM
                acText.TextString = tText
                acText.WidthFactor = 0.6
                acText.Layer = "LA.TEXT"
                acBlkTblRcd.AppendEntity(acText)
                .AddNewlyCreatedDBObject(acText, True)
            End With
            acTrans.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Draws the node symbol for bar number ID of Bar_Num bars spaced evenly from X1 to X2, then
    ''' its slanted leg; both callees derive the same X from the same arguments.
    ''' </summary>
    Public Sub Add_SNode_by_ID_with_Line(ByVal X1 As Decimal, ByVal X2 As Decimal, _
    ByVal Y As Decimal, ByVal DY As Decimal, ByVal ID As Integer, ByVal Bar_Num As Integer)
        Call Add_SNode_by_ID(X1, X2, Y, ID, Bar_Num)
        Call Add_Line_SNode_by_ID(X1, X2, Y, DY, ID, Bar_Num)
    End Sub
    ''' <summary>
    ''' X_Calc spaces Bar_Num positions evenly from X1 (ID 1) to X2 (ID Bar_Num): with X1 0, X2 300
    ''' and Bar_Num 4, ID 3 gives 300 / 3 * 2 = 200. A Bar_Num of 1 makes the Decimal division
    ''' divide by zero, which throws.
    ''' </summary>
    Public Sub Add_SNode_by_ID(ByVal X1 As Decimal, ByVal X2 As Decimal, ByVal Y As Decimal, ByVal ID As Integer, ByVal Bar_Num As Integer)
        Dim X_Calc As Decimal = (X2 - X1) / (Bar_Num - 1) * (ID - 1) + X1
        Call Add_SNode(X_Calc, Y)
    End Sub
    ''' <summary>
    ''' Same pair of calls at a known X, without the spacing step.
    ''' </summary>
    Public Sub Add_SNode_with_Line(ByVal X1 As Decimal, ByVal Y As Decimal, ByVal DY As Decimal)
        Call Add_SNode(X1, Y)
        Call Add_Line_SNode(X1, Y, DY)
    End Sub
    ''' <summary>
    ''' Inserts BLOCK.TC at (X,Y) on layer LA.TC, scaled by SYS_Draw_Scale / 25 like the elevation
    ''' symbol; the block must exist in the drawing for the lookup to succeed.
    ''' </summary>
    Public Sub Add_SNode(ByVal X As Decimal, ByVal Y As Decimal)
        Dim acDoc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Autodesk.AutoCAD.DatabaseServices.Database = acDoc.Database

        Using acTrans As Autodesk.AutoCAD.DatabaseServices.Transaction = acCurDb.TransactionManager.StartTransaction()

            With acTrans
                Dim acBlkTbl As Autodesk.AutoCAD.DatabaseServices.BlockTable
                acBlkTbl = DirectCast(.GetObject(acCurDb.BlockTableId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead), Autodesk.AutoCAD.DatabaseServices.BlockTable)

                Dim acBlkTblRcd As Autodesk.AutoCAD.DatabaseServices.BlockTableRecord
                acBlkTblRcd = DirectCast(.GetObject(acBlkTbl(Autodesk.AutoCAD.DatabaseServices.BlockTableRecord.ModelSpace), Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite), Autodesk.AutoCAD.DatabaseServices.BlockTableRecord)

                Dim acBlockId As Autodesk.AutoCAD.DatabaseServices.ObjectId = acBlkTbl.Item("BLOCK.TC")

                Dim acBlkRef As New Autodesk.AutoCAD.DatabaseServices.BlockReference(New Autodesk.AutoCAD.Geometry.Point3d(X, Y, 0), acBlockId)
                acBlkRef.Layer = "LA.TC"
                acBlkRef.ScaleFactors = New Autodesk.AutoCAD.Geometry.Scale3d(SYS_Draw_Scale / 25, SYS_Draw_Scale / 25, SYS_Draw_Scale / 25)
                acBlkTblRcd.AppendEntity(acBlkRef)
                .AddNewlyCreatedDBObject(acBlkRef, True)
            End With
            acTrans.Commit()
        End Using
    End Sub
    Public Sub Add_Line_SNode_by_ID(ByVal X1 As Decimal, ByVal X2 As Decimal, ByVal Y As Decimal, ByVal DY As Decimal, ByVal ID As Integer, ByVal Bar_Num As Integer)
        Dim X_Calc As Decimal = (X2 - X1) / (Bar_Num - 1) * (ID - 1) + X1
        Add_Line_SNode(X_Calc, Y, DY)
    End Sub

    ''' <summary>
    ''' Draws a leg from (X,Y) to a point DY away vertically and half of |DY| to the left, so it
    ''' always leans left whatever the sign of DY; e.g. DY -10 ends at (X-5,Y-10) and DY 10 at
    ''' (X-5,Y+10).
    ''' </summary>
    Public Sub Add_Line_SNode(ByVal X As Decimal, ByVal Y As Decimal, ByVal DY As Decimal)
        Add_Line(X, Y, X - 0.5 * System.Math.Abs(DY), Y + DY, "LA.KHAC")
    End Sub
    ''' <summary>
    ''' Draws the rectangle with opposite corners (X1,Y1) and (X2,Y2) as a five-point polyline whose
    ''' last point repeats the first, closing the outline without setting the Closed flag; it goes
    ''' on layer LA.TC with color index 5.
    ''' </summary>
    Public Sub Add_CONKE(ByVal X1 As Object, ByVal Y1 As Object, ByVal X2 As Object, ByVal Y2 As Object)
        Dim ArrayA_tempA As New ArrayList
        ArrayA_tempA.Add(New Autodesk.AutoCAD.Geometry.Point2d(X1, Y1))
        ArrayA_tempA.Add(New Autodesk.AutoCAD.Geometry.Point2d(X1, Y2))
        ArrayA_tempA.Add(New Autodesk.AutoCAD.Geometry.Point2d(X2, Y2))
        ArrayA_tempA.Add(New Autodesk.AutoCAD.Geometry.Point2d(X2, Y1))
        ArrayA_tempA.Add(New Autodesk.AutoCAD.Geometry.Point2d(X1, Y1))
        Call Add_PLine_with_Layer_Color(ArrayA_tempA, "LA.TC", 5)
    End Sub
    ''' <summary>
    ''' Inserts BLOCK.MR at (X,Y) on LA.KHAC at scale 1, without the SYS_Draw_Scale factor used by
    ''' the other block insertions.
    ''' </summary>
    Public Sub Add_Mirror_Symbol(ByVal X As Decimal, ByVal Y As Decimal)
        Dim acDoc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Autodesk.AutoCAD.DatabaseServices.Database = acDoc.Database
        Using acTrans As Autodesk.AutoCAD.DatabaseServices.Transaction = acCurDb.TransactionManager.StartTransaction()
            With acTrans
                Dim acBlkTbl As Autodesk.AutoCAD.DatabaseServices.BlockTable
                acBlkTbl = DirectCast(.GetObject(acCurDb.BlockTableId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead), _
                Autodesk.AutoCAD.DatabaseServices.BlockTable)

                Dim acBlkTblRcd As Autodesk.AutoCAD.DatabaseServices.BlockTableRecord
                acBlkTblRcd = DirectCast(.GetObject(acBlkTbl(Autodesk.AutoCAD.DatabaseServices.BlockTableRecord.ModelSpace), _
                Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite), Autodesk.AutoCAD.DatabaseServices.BlockTableRecord)

                Dim acBlockId As Autodesk.AutoCAD.DatabaseServices.ObjectId = acBlkTbl.Item("BLOCK.MR")

                Dim acBlkRef As New Autodesk.AutoCAD.DatabaseServices.BlockReference _
                (New Autodesk.AutoCAD.Geometry.Point3d(X, Y, 0), acBlockId)
                acBlkRef.Layer = "LA.KHAC"
                acBlkTblRcd.AppendEntity(acBlkRef)
                .AddNewlyCreatedDBObject(acBlkRef, True)
            End With
            acTrans.Commit()
        End Using
    End Sub
    ''' <summary>
    ''' Lets the user select objects, keeping only single-line text, and returns the content of a
    ''' selected text containing "(", ")" and "x"; when several qualify the one met last in the
    ''' selection set wins, and an empty string means none did. Cancel, or a selection set of
    ''' Nothing, sets SYS_GET_OUT to True; otherwise it stays False even when no text qualified.
    ''' E.g. "2(200x300)" qualifies, "200x300" does not.
    ''' </summary>
    Public Function Return_Selected_Text_Content() As String
        SYS_GET_OUT = False
        Dim tReturn As String = ""
        Dim acEd As Autodesk.AutoCAD.EditorInput.Editor = _
        Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor
        Dim Filter_Array(0) As Autodesk.AutoCAD.DatabaseServices.TypedValue
        ' DXF group code 0 is the entity type, so the filter "TEXT" admits single-line text only;
        ' that is what lets the loop below treat each selected entity as DBText.
        Filter_Array.SetValue(New Autodesk.AutoCAD.DatabaseServices.TypedValue(0, "TEXT"), 0)
        Dim Sel_Filter As New Autodesk.AutoCAD.EditorInput.SelectionFilter(Filter_Array)
        Dim Sel_Result As Autodesk.AutoCAD.EditorInput.PromptSelectionResult = acEd.GetSelection(Sel_Filter)
        Dim acSSet As Autodesk.AutoCAD.EditorInput.SelectionSet
        If Sel_Result.Status = Autodesk.AutoCAD.EditorInput.PromptStatus.Cancel Then
            SYS_GET_OUT = True
            Return tReturn
        Else
            acSSet = Sel_Result.Value
            If acSSet Is Nothing Then
                SYS_GET_OUT = True
                Return tReturn
            End If
        End If
        Dim acDoc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Autodesk.AutoCAD.DatabaseServices.Database = acDoc.Database
        Using acTrans As Autodesk.AutoCAD.DatabaseServices.Transaction = acCurDb.TransactionManager.StartTransaction()
            For Each Sel_Object As Autodesk.AutoCAD.EditorInput.SelectedObject In acSSet
                If IsDBNull(Sel_Object) = False Then
                    Dim acEnt As Autodesk.AutoCAD.DatabaseServices.Entity = acTrans.GetObject(Sel_Object.ObjectId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
                    ' The implicit conversion to DBText depends on the TEXT filter above; without
                    ' it another entity type would make this assignment throw.
                    Dim acText As Autodesk.AutoCAD.DatabaseServices.DBText = acEnt
                    Dim tText As String = acText.TextString
                    ' The three checks are independent, so the characters may appear in any order
                    ' and position, and "x" is matched case-sensitively, so an upper-case "X"
                    ' alone does not qualify.
                    If tText.IndexOf("(") >= 0 And tText.IndexOf(")") >= 0 And tText.IndexOf("x") >= 0 Then
                        tReturn = tText
                    End If
                End If
            Next
            ' The transaction only read objects, so Commit changes nothing in the drawing.
            acTrans.Commit()
        End Using
        Return tReturn
    End Function
    ''' <summary>
    ''' Draws a closed rounded-rectangle stirrup around the B-wide, H-tall section whose top-left
    ''' corner is (Xo,Yo), offset outward by SYS_Bar_Ao2 on every side with corners of radius
    ''' SYS_Bar_Ao1. The outline runs counterclockwise: down the left, along the bottom, up the
    ''' right, back along the top, with vertex 8 repeating vertex 0 to close it. With Xo 0, Yo 0, B
    ''' 200, H 300, SYS_Bar_Ao2 20 and SYS_Bar_Ao1 10 the first vertices are (-20,10), (-20,-310),
    ''' (-10,-320) and (210,-320).
    ''' </summary>
    Public Sub Add_Stirrup_Main(ByVal Xo As Decimal, ByVal Yo As Decimal, ByVal B As Decimal, ByVal H As Decimal, ByVal Full_Mode As Boolean)
        Dim acDoc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Autodesk.AutoCAD.DatabaseServices.Database = acDoc.Database
        Using acTrans As Autodesk.AutoCAD.DatabaseServices.Transaction = acCurDb.TransactionManager.StartTransaction()
            With acTrans
                Dim acBlkTbl As Autodesk.AutoCAD.DatabaseServices.BlockTable
                acBlkTbl = DirectCast(.GetObject(acCurDb.BlockTableId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead), Autodesk.AutoCAD.DatabaseServices.BlockTable)

                Dim acBlkTblRcd As Autodesk.AutoCAD.DatabaseServices.BlockTableRecord
                acBlkTblRcd = DirectCast(.GetObject(acBlkTbl(Autodesk.AutoCAD.DatabaseServices.BlockTableRecord.ModelSpace), Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite), Autodesk.AutoCAD.DatabaseServices.BlockTableRecord)

                Dim acPoly As New Autodesk.AutoCAD.DatabaseServices.Polyline()
                acPoly.SetDatabaseDefaults()
                acPoly.AddVertexAt(0, New Autodesk.AutoCAD.Geometry.Point2d(Xo - SYS_Bar_Ao2, Yo + SYS_Bar_Ao2 - SYS_Bar_Ao1), 0, 0, 0)
                acPoly.AddVertexAt(1, New Autodesk.AutoCAD.Geometry.Point2d(Xo - SYS_Bar_Ao2, Yo - H - SYS_Bar_Ao2 + SYS_Bar_Ao1), 0, 0, 0)
                acPoly.AddVertexAt(2, New Autodesk.AutoCAD.Geometry.Point2d(Xo - SYS_Bar_Ao2 + SYS_Bar_Ao1, Yo - H - SYS_Bar_Ao2), 0, 0, 0)
                acPoly.AddVertexAt(3, New Autodesk.AutoCAD.Geometry.Point2d(Xo + B + SYS_Bar_Ao2 - SYS_Bar_Ao1, Yo - H - SYS_Bar_Ao2), 0, 0, 0)
                acPoly.AddVertexAt(4, New Autodesk.AutoCAD.Geometry.Point2d(Xo + B + SYS_Bar_Ao2, Yo - H - SYS_Bar_Ao2 + SYS_Bar_Ao1), 0, 0, 0)
                acPoly.AddVertexAt(5, New Autodesk.AutoCAD.Geometry.Point2d(Xo + B + SYS_Bar_Ao2, Yo + SYS_Bar_Ao2 - SYS_Bar_Ao1), 0, 0, 0)
                acPoly.AddVertexAt(6, New Autodesk.AutoCAD.Geometry.Point2d(Xo + B + SYS_Bar_Ao2 - SYS_Bar_Ao1, Yo + SYS_Bar_Ao2), 0, 0, 0)
                acPoly.AddVertexAt(7, New Autodesk.AutoCAD.Geometry.Point2d(Xo - SYS_Bar_Ao2 + SYS_Bar_Ao1, Yo + SYS_Bar_Ao2), 0, 0, 0)
                acPoly.AddVertexAt(8, New Autodesk.AutoCAD.Geometry.Point2d(Xo - SYS_Bar_Ao2, Yo + SYS_Bar_Ao2 - SYS_Bar_Ao1), 0, 0, 0)
                ' A bulge of 0.4142, which is tan(22.5 degrees), makes a segment a 90-degree arc;
                ' positive bulge turns counterclockwise like the tracing direction, so each of the
                ' four corner segments becomes a quarter circle of radius SYS_Bar_Ao1.
                acPoly.SetBulgeAt(1, 0.41421356237309515)
                acPoly.SetBulgeAt(3, 0.41421356237309515)
                acPoly.SetBulgeAt(5, 0.41421356237309515)
                acPoly.SetBulgeAt(7, 0.41421356237309515)
                acPoly.Layer = "LA.TD"
                acBlkTblRcd.AppendEntity(acPoly)
                .AddNewlyCreatedDBObject(acPoly, True)
            End With
            acTrans.Commit()
        End Using
    End Sub
    ''' <summary>
    ''' Draws an open U-shaped link: a semicircular hook over (Xo,Yo), down the left to Yo-H, a
    ''' quarter arc round the bottom-left corner, along the bottom, a quarter arc up the
    ''' bottom-right corner, up to Yo, and a second semicircular hook over (Xo+B,Yo). Each hook ends
    ''' in a tail SYS_Bar_Ao2 long pointing down, and every arc has radius SYS_Bar_Ao2.
    ''' </summary>
    Public Sub Add_Stirrup_Sub_U(ByVal Xo As Decimal, ByVal Yo As Decimal, ByVal B As Decimal, ByVal H As Decimal)
        Dim acDoc As Autodesk.AutoCAD.ApplicationServices.Document = _
            Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Autodesk.AutoCAD.DatabaseServices.Database = acDoc.Database
        Using acTrans As Autodesk.AutoCAD.DatabaseServices.Transaction = acCurDb.TransactionManager.StartTransaction()
            With acTrans
                Dim acBlkTbl As Autodesk.AutoCAD.DatabaseServices.BlockTable
                acBlkTbl = DirectCast(.GetObject(acCurDb.BlockTableId, _
                Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead), Autodesk.AutoCAD.DatabaseServices.BlockTable)
                Dim acBlkTblRcd As Autodesk.AutoCAD.DatabaseServices.BlockTableRecord
                acBlkTblRcd = DirectCast(.GetObject(acBlkTbl(Autodesk.AutoCAD.DatabaseServices.BlockTableRecord.ModelSpace), _
                Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite), Autodesk.AutoCAD.DatabaseServices.BlockTableRecord)
                Dim acPoly As New Autodesk.AutoCAD.DatabaseServices.Polyline()
                acPoly.SetDatabaseDefaults()
                acPoly.AddVertexAt(0, New Autodesk.AutoCAD.Geometry.Point2d(Xo + SYS_Bar_Ao2, Yo - SYS_Bar_Ao2), 0, 0, 0)
                acPoly.AddVertexAt(1, New Autodesk.AutoCAD.Geometry.Point2d(Xo + SYS_Bar_Ao2, Yo), 0, 0, 0)
                acPoly.AddVertexAt(2, New Autodesk.AutoCAD.Geometry.Point2d(Xo - SYS_Bar_Ao2, Yo), 0, 0, 0)
                acPoly.AddVertexAt(3, New Autodesk.AutoCAD.Geometry.Point2d(Xo - SYS_Bar_Ao2, Yo - H), 0, 0, 0)
                acPoly.AddVertexAt(4, New Autodesk.AutoCAD.Geometry.Point2d(Xo, Yo - H - SYS_Bar_Ao2), 0, 0, 0)
                acPoly.AddVertexAt(5, New Autodesk.AutoCAD.Geometry.Point2d(Xo + B, Yo - H - SYS_Bar_Ao2), 0, 0, 0)
                acPoly.AddVertexAt(6, New Autodesk.AutoCAD.Geometry.Point2d(Xo + B + SYS_Bar_Ao2, Yo - H), 0, 0, 0)
                acPoly.AddVertexAt(7, New Autodesk.AutoCAD.Geometry.Point2d(Xo + B + SYS_Bar_Ao2, Yo), 0, 0, 0)
                acPoly.AddVertexAt(8, New Autodesk.AutoCAD.Geometry.Point2d(Xo + B - SYS_Bar_Ao2, Yo), 0, 0, 0)
                acPoly.AddVertexAt(9, New Autodesk.AutoCAD.Geometry.Point2d(Xo + B - SYS_Bar_Ao2, Yo - SYS_Bar_Ao2), 0, 0, 0)
                ' Bulge 1 is a half circle; running from (Xo+a,Yo) to (Xo-a,Yo) counterclockwise
                ' passes over the top, so the hook wraps above (Xo,Yo). Segments 3 and 5 take the
                ' quarter-circle bulge for bottom corners centred on (Xo,Yo-H) and (Xo+B,Yo-H).
                acPoly.SetBulgeAt(1, 1)
                acPoly.SetBulgeAt(3, 0.41421356237309515)
                acPoly.SetBulgeAt(5, 0.41421356237309515)
                acPoly.SetBulgeAt(7, 1)
                acPoly.Layer = "LA.TD"
                acBlkTblRcd.AppendEntity(acPoly)
                .AddNewlyCreatedDBObject(acPoly, True)
            End With
            acTrans.Commit()
        End Using
    End Sub
    ''' <summary>
    ''' Draws a C-shaped link with semicircular hooks of radius SYS_Bar_Ao2 around (Xo,Yo) and
    ''' (Xo,Yo-H). With Left_Site True the straight leg is at Xo-SYS_Bar_Ao2, the tails lie at
    ''' Xo+SYS_Bar_Ao2 and the bottom tail points up. Otherwise the shape is mirrored about Xo with
    ''' bulge -1, its leg at Xo+SYS_Bar_Ao2 and its bottom tail pointing down, and a line along that
    ''' leg is drawn first through Add_Line, whose transaction is nested in this one.
    ''' </summary>
    Public Sub Add_Stirrup_Sub_C(ByVal Xo As Decimal, ByVal Yo As Decimal, ByVal H As Decimal, ByVal Left_Site As Boolean)
        Dim acDoc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Autodesk.AutoCAD.DatabaseServices.Database = acDoc.Database
        Using acTrans As Autodesk.AutoCAD.DatabaseServices.Transaction = acCurDb.TransactionManager.StartTransaction()
            With acTrans
                Dim acBlkTbl As Autodesk.AutoCAD.DatabaseServices.BlockTable
                acBlkTbl = DirectCast(.GetObject(acCurDb.BlockTableId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead), Autodesk.AutoCAD.DatabaseServices.BlockTable)
                Dim acBlkTblRcd As Autodesk.AutoCAD.DatabaseServices.BlockTableRecord
                acBlkTblRcd = DirectCast(.GetObject(acBlkTbl(Autodesk.AutoCAD.DatabaseServices.BlockTableRecord.ModelSpace), Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite), Autodesk.AutoCAD.DatabaseServices.BlockTableRecord)
                Dim acPoly As New Autodesk.AutoCAD.DatabaseServices.Polyline()
                acPoly.SetDatabaseDefaults()
                If Left_Site Then
                    acPoly.AddVertexAt(0, New Autodesk.AutoCAD.Geometry.Point2d(Xo + SYS_Bar_Ao2, Yo - SYS_Bar_Ao2), 0, 0, 0)
                    acPoly.AddVertexAt(1, New Autodesk.AutoCAD.Geometry.Point2d(Xo + SYS_Bar_Ao2, Yo), 0, 0, 0)
                    acPoly.AddVertexAt(2, New Autodesk.AutoCAD.Geometry.Point2d(Xo - SYS_Bar_Ao2, Yo), 0, 0, 0)
                    acPoly.AddVertexAt(3, New Autodesk.AutoCAD.Geometry.Point2d(Xo - SYS_Bar_Ao2, Yo - H), 0, 0, 0)
                    acPoly.AddVertexAt(4, New Autodesk.AutoCAD.Geometry.Point2d(Xo + SYS_Bar_Ao2, Yo - H), 0, 0, 0)
                    acPoly.AddVertexAt(5, New Autodesk.AutoCAD.Geometry.Point2d(Xo + SYS_Bar_Ao2, Yo - H + SYS_Bar_Ao2), 0, 0, 0)
                    ' Running right to left across the top and left to right across the bottom,
                    ' bulge 1 turns counterclockwise, so the upper arc rises over (Xo,Yo) and the
                    ' lower one dips under (Xo,Yo-H); the negative bulges in the other branch
                    ' reverse the turning to match the mirrored travel direction.
                    acPoly.SetBulgeAt(1, 1)
                    acPoly.SetBulgeAt(3, 1)
                Else
                    Call Add_Line(Xo + SYS_Bar_Ao2, Yo, Xo + SYS_Bar_Ao2, Yo - H, "LA.TD")
                    acPoly.AddVertexAt(0, New Autodesk.AutoCAD.Geometry.Point2d(Xo - SYS_Bar_Ao2, Yo - SYS_Bar_Ao2), 0, 0, 0)
                    acPoly.AddVertexAt(1, New Autodesk.AutoCAD.Geometry.Point2d(Xo - SYS_Bar_Ao2, Yo), 0, 0, 0)
                    acPoly.AddVertexAt(2, New Autodesk.AutoCAD.Geometry.Point2d(Xo + SYS_Bar_Ao2, Yo), 0, 0, 0)
                    acPoly.AddVertexAt(3, New Autodesk.AutoCAD.Geometry.Point2d(Xo + SYS_Bar_Ao2, Yo - H), 0, 0, 0)
                    acPoly.AddVertexAt(4, New Autodesk.AutoCAD.Geometry.Point2d(Xo - SYS_Bar_Ao2, Yo - H), 0, 0, 0)
                    acPoly.AddVertexAt(5, New Autodesk.AutoCAD.Geometry.Point2d(Xo - SYS_Bar_Ao2, Yo - H - SYS_Bar_Ao2), 0, 0, 0)
                    acPoly.SetBulgeAt(1, -1)
                    acPoly.SetBulgeAt(3, -1)
                End If
                acPoly.Layer = "LA.TD"
                acBlkTblRcd.AppendEntity(acPoly)
                .AddNewlyCreatedDBObject(acPoly, True)
            End With
            acTrans.Commit()
        End Using
    End Sub
    ''' <summary>
    ''' Draws a straight tie along Y = Yo+SYS_Bar_Ao2 from Xo to Xo+B, with semicircular hooks of
    ''' radius SYS_Bar_Ao2 wrapping around (Xo,Yo) and (Xo+B,Yo), each ending in a tail SYS_Bar_Ao2
    ''' long pointing inward along Yo-SYS_Bar_Ao2. Bulge -1 turns clockwise, which for the upward
    ''' left segment and the downward right segment puts both half circles on the outer side.
    ''' </summary>
    Public Sub Add_Stirrup_Typical(ByVal Xo As Decimal, ByVal Yo As Decimal, ByVal B As Decimal)
        Dim acDoc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Autodesk.AutoCAD.DatabaseServices.Database = acDoc.Database
        Using acTrans As Autodesk.AutoCAD.DatabaseServices.Transaction = acCurDb.TransactionManager.StartTransaction()
            With acTrans
                Dim acBlkTbl As Autodesk.AutoCAD.DatabaseServices.BlockTable
                acBlkTbl = DirectCast(.GetObject(acCurDb.BlockTableId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead), Autodesk.AutoCAD.DatabaseServices.BlockTable)

                Dim acBlkTblRcd As Autodesk.AutoCAD.DatabaseServices.BlockTableRecord
                acBlkTblRcd = DirectCast(.GetObject(acBlkTbl(Autodesk.AutoCAD.DatabaseServices.BlockTableRecord.ModelSpace), Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite), Autodesk.AutoCAD.DatabaseServices.BlockTableRecord)

                Dim acPoly As New Autodesk.AutoCAD.DatabaseServices.Polyline()
                acPoly.SetDatabaseDefaults()
                acPoly.AddVertexAt(0, New Autodesk.AutoCAD.Geometry.Point2d(Xo + SYS_Bar_Ao2, Yo - SYS_Bar_Ao2), 0, 0, 0)
                acPoly.AddVertexAt(1, New Autodesk.AutoCAD.Geometry.Point2d(Xo, Yo - SYS_Bar_Ao2), 0, 0, 0)
                acPoly.AddVertexAt(2, New Autodesk.AutoCAD.Geometry.Point2d(Xo, Yo + SYS_Bar_Ao2), 0, 0, 0)
                acPoly.AddVertexAt(3, New Autodesk.AutoCAD.Geometry.Point2d(Xo + B, Yo + SYS_Bar_Ao2), 0, 0, 0)
                acPoly.AddVertexAt(4, New Autodesk.AutoCAD.Geometry.Point2d(Xo + B, Yo - SYS_Bar_Ao2), 0, 0, 0)
                acPoly.AddVertexAt(5, New Autodesk.AutoCAD.Geometry.Point2d(Xo + B - SYS_Bar_Ao2, Yo - SYS_Bar_Ao2), 0, 0, 0)
                acPoly.SetBulgeAt(1, -1)
                acPoly.SetBulgeAt(3, -1)
                acPoly.Layer = "LA.TD"
                acBlkTblRcd.AppendEntity(acPoly)
                .AddNewlyCreatedDBObject(acPoly, True)
            End With
            acTrans.Commit()
        End Using
    End Sub
End Module
