' Adds rotated linear dimensions to model space in the active drawing, and creates the dimension
' styles those dimensions use. Each dimension routine opens its own transaction, builds a
' RotatedDimension from caller coordinates and an angle in degrees, assigns a style looked up by
' name and the LA_DIM() layer, then appends and commits. The four Dim_X/Dim_Y variants first move
' the extension-line origins by 150 units in a fixed direction. The style creators call
' EnsureArchTickBlock before their own transaction so that the "_ArchTick" block lookup can
' succeed. They add a style only when its name is not already in the table.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Module mdl_Add_Dim_cao_chu

    ''' <summary>
    ''' Builds one dimension and returns a copy of it, or Nothing when any step throws, because the
    ''' Catch shows a message and the function ends without a Return. The Integer parameters mean
    ''' coordinates and the angle arrive as whole units.
    ''' </summary>
    Public Function AddDim_MBKC(ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer, ByVal kcX As Integer, ByVal kcY As Integer, ByVal Goc As Integer) As DBObject
        Try

            Dim acDoc As Document = Core.Application.DocumentManager.MdiActiveDocument
            Dim acCurDb As Database = acDoc.Database
            Dim objDim As DBObject = Nothing
            Using acT As Transaction = acCurDb.TransactionManager.StartTransaction()
                Dim acBlkTbl As BlockTable = acT.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)
                Dim acBlkTblRec As BlockTableRecord = acT.GetObject(acBlkTbl(BlockTableRecord.ModelSpace),
                OpenMode.ForWrite)
                Dim tbDimStyle As DimStyleTable = acT.GetObject(acCurDb.DimStyleTableId, OpenMode.ForRead)

                Dim rDim = New RotatedDimension()
                rDim.SetDatabaseDefaults()
                rDim.XLine1Point = New Point3d(x1, y1, 0)
                rDim.XLine2Point = New Point3d(x2, y2, 0)
                rDim.DimLinePoint = New Point3d(kcX, kcY, 0)
                ' Goc is in degrees. For example, Goc = 90 gives π/2 ≈ 1.5708 rad, so the
                ' dimension measures the Y distance between the two points.
                rDim.Rotation = (Math.PI / 180) * Goc
                ' The first assignment is overwritten by the next line. The named style must
                ' already be in the table, because the indexer throws for a missing name, and then
                ' nothing is appended or committed.
                rDim.DimensionStyle = acCurDb.Dimstyle
                rDim.DimensionStyle = tbDimStyle(SYS_DIMSTYLE_SXC & text_hight_luoi_truc_mb())
                rDim.Layer = LA_DIM()

                ' The clone is taken before AppendEntity, so the returned object is a separate
                ' copy that is not in the database, not the entity placed in model space.
                objDim = rDim.Clone
                acBlkTblRec.AppendEntity(rDim)
                acT.AddNewlyCreatedDBObject(rDim, True)
                acT.Commit()
            End Using
            ' Reached only after a successful commit. Callers must be ready for Nothing on
            ' failure.
            Return objDim
        Catch ex As Exception
            MsgBox("Err Dim", MsgBoxStyle.Exclamation, "Thông báo!")
        End Try

    End Function

    ''' <summary>
    ''' Unlike the other variants, this one takes Doubles, so fractional coordinates keep their
    ''' value. Every point is shifted by the base point (x0, y0).
    ''' </summary>
    Public Sub Dim_Y_Left(ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double, ByVal kcX As Double, ByVal kcY As Double, ByVal Goc As Double, ByVal x0 As Double, ByVal y0 As Double)
        Try

            Dim acDoc As Document = Core.Application.DocumentManager.MdiActiveDocument
            Dim acCurDb As Database = acDoc.Database

            Using acT As Transaction = acCurDb.TransactionManager.StartTransaction()
                Dim acBlkTbl As BlockTable = acT.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)
                Dim acBlkTblRec As BlockTableRecord = acT.GetObject(acBlkTbl(BlockTableRecord.ModelSpace),
                OpenMode.ForWrite)
                Dim tbDimStyle As DimStyleTable = acT.GetObject(acCurDb.DimStyleTableId, OpenMode.ForRead)

                Dim rDim = New RotatedDimension()
                rDim.SetDatabaseDefaults()
                ' Extension-line origins sit 150 units left of the given X. For example, x1 = 1000
                ' and x0 = 500 give an origin X of 1350.
                rDim.XLine1Point = New Point3d(x1 + x0 - 150, y1 + y0, 0)
                rDim.XLine2Point = New Point3d(x2 + x0 - 150, y2 + y0, 0)
                ' The dimension-line point gets only the base-point shift, not the 150 offset, so
                ' kcX/kcY decide where the dimension line sits.
                rDim.DimLinePoint = New Point3d(kcX + x0, kcY + y0, 0)
                rDim.Rotation = (Math.PI / 180) * Goc
                rDim.DimensionStyle = acCurDb.Dimstyle
                ' The style name is built from sys_TyLe(), not from the text-height suffix that
                ' AddDim_MBKC uses. A missing style throws and ends in the message box.
                rDim.DimensionStyle = tbDimStyle(SYS_DIMSTYLE_SXC & sys_TyLe())
                rDim.Layer = LA_DIM()

                acBlkTblRec.AppendEntity(rDim)
                acT.AddNewlyCreatedDBObject(rDim, True)
                acT.Commit()
            End Using
        Catch ex As Exception
            MsgBox("Err Dim", MsgBoxStyle.Exclamation, "Thông báo!")
        End Try

    End Sub
    ''' <summary>
    ''' Same flow as Dim_Y_Left, but the extension-line origins move 150 units right, and the
    ''' Integer parameters keep coordinates whole.
    ''' </summary>
    Public Sub Dim_Y_rights(ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer, ByVal kcX As Integer, ByVal kcY As Integer, ByVal Goc As Integer, ByVal x0 As Integer, ByVal y0 As Integer)
        Try

            Dim acDoc As Document = Core.Application.DocumentManager.MdiActiveDocument
            Dim acCurDb As Database = acDoc.Database

            Using acT As Transaction = acCurDb.TransactionManager.StartTransaction()
                Dim acBlkTbl As BlockTable = acT.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)
                Dim acBlkTblRec As BlockTableRecord = acT.GetObject(acBlkTbl(BlockTableRecord.ModelSpace),
                OpenMode.ForWrite)
                Dim tbDimStyle As DimStyleTable = acT.GetObject(acCurDb.DimStyleTableId, OpenMode.ForRead)

                Dim rDim = New RotatedDimension()
                rDim.SetDatabaseDefaults()
                ' With x1 = 1000 and x0 = 500, the origin X becomes 1650, while Y is y1 + y0 with
                ' no offset.
                rDim.XLine1Point = New Point3d(x1 + x0 + 150, y1 + y0, 0)
                rDim.XLine2Point = New Point3d(x2 + x0 + 150, y2 + y0, 0)
                rDim.DimLinePoint = New Point3d(kcX + x0, kcY + y0, 0)
                rDim.Rotation = (Math.PI / 180) * Goc
                rDim.DimensionStyle = acCurDb.Dimstyle
                rDim.DimensionStyle = tbDimStyle(SYS_DIMSTYLE_SXC & sys_TyLe())
                rDim.Layer = LA_DIM()

                acBlkTblRec.AppendEntity(rDim)
                acT.AddNewlyCreatedDBObject(rDim, True)
                acT.Commit()
            End Using
        Catch ex As Exception
            MsgBox("Err Dim", MsgBoxStyle.Exclamation, "Thông báo!")
        End Try

    End Sub
    ''' <summary>
    ''' Same flow, but the extension-line origins move 150 units up in Y. This suits dimensions
    ''' measured along X above the geometry.
    ''' </summary>
    Public Sub Dim_X_Up(ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer, ByVal kcX As Integer, ByVal kcY As Integer, ByVal Goc As Integer, ByVal x0 As Integer, ByVal y0 As Integer)
        Try

            Dim acDoc As Document = Core.Application.DocumentManager.MdiActiveDocument
            Dim acCurDb As Database = acDoc.Database

            Using acT As Transaction = acCurDb.TransactionManager.StartTransaction()
                Dim acBlkTbl As BlockTable = acT.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)
                Dim acBlkTblRec As BlockTableRecord = acT.GetObject(acBlkTbl(BlockTableRecord.ModelSpace),
                OpenMode.ForWrite)
                Dim tbDimStyle As DimStyleTable = acT.GetObject(acCurDb.DimStyleTableId, OpenMode.ForRead)

                Dim rDim = New RotatedDimension()
                rDim.SetDatabaseDefaults()
                ' With y1 = 0 and y0 = 2000, the origin Y is 2150, while X is x1 + x0 unchanged.
                rDim.XLine1Point = New Point3d(x1 + x0, y1 + y0 + 150, 0)
                rDim.XLine2Point = New Point3d(x2 + x0, y2 + y0 + 150, 0)
                rDim.DimLinePoint = New Point3d(kcX + x0, kcY + y0, 0)
                rDim.Rotation = (Math.PI / 180) * Goc
                rDim.DimensionStyle = acCurDb.Dimstyle
                rDim.DimensionStyle = tbDimStyle(SYS_DIMSTYLE_SXC & sys_TyLe())
                rDim.Layer = LA_DIM()

                acBlkTblRec.AppendEntity(rDim)
                acT.AddNewlyCreatedDBObject(rDim, True)
                acT.Commit()
            End Using
        Catch ex As Exception
            MsgBox("Err Dim", MsgBoxStyle.Exclamation, "Thông báo!")
        End Try

    End Sub
    ''' <summary>
    ''' Mirror of Dim_X_Up: the extension-line origins move 150 units down in Y.
    ''' </summary>
    Public Sub Dim_X_dow(ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer, ByVal kcX As Integer, ByVal kcY As Integer, ByVal Goc As Integer, ByVal x0 As Integer, ByVal y0 As Integer)
        Try

            Dim acDoc As Document = Core.Application.DocumentManager.MdiActiveDocument
            Dim acCurDb As Database = acDoc.Database

            Using acT As Transaction = acCurDb.TransactionManager.StartTransaction()
                Dim acBlkTbl As BlockTable = acT.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)
                Dim acBlkTblRec As BlockTableRecord = acT.GetObject(acBlkTbl(BlockTableRecord.ModelSpace),
                OpenMode.ForWrite)
                Dim tbDimStyle As DimStyleTable = acT.GetObject(acCurDb.DimStyleTableId, OpenMode.ForRead)

                Dim rDim = New RotatedDimension()
                rDim.SetDatabaseDefaults()
                ' With y1 = 0 and y0 = 2000, the origin Y is 1850.
                rDim.XLine1Point = New Point3d(x1 + x0, y1 + y0 - 150, 0)
                rDim.XLine2Point = New Point3d(x2 + x0, y2 + y0 - 150, 0)
                rDim.DimLinePoint = New Point3d(kcX + x0, kcY + y0, 0)
                rDim.Rotation = (Math.PI / 180) * Goc
                rDim.DimensionStyle = acCurDb.Dimstyle
                rDim.DimensionStyle = tbDimStyle(SYS_DIMSTYLE_SXC & sys_TyLe())
                rDim.Layer = LA_DIM()

                acBlkTblRec.AppendEntity(rDim)
                acT.AddNewlyCreatedDBObject(rDim, True)
                acT.Commit()
            End Using
        Catch ex As Exception
            MsgBox("Err Dim", MsgBoxStyle.Exclamation, "Thông báo!")
        End Try

    End Sub
    ''' <summary>
    ''' Places the points exactly as given, with no base point and no 150 offset, and uses the
    ''' sys_TyLe() style. It returns nothing, unlike AddDim_MBKC.
    ''' </summary>
    Public Sub AddDimLTO(ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer, ByVal kcX As Integer, ByVal kcY As Integer, ByVal Goc As Integer)
        Try

            Dim acDoc As Document = Core.Application.DocumentManager.MdiActiveDocument
            Dim acCurDb As Database = acDoc.Database


            Using acT As Transaction = acCurDb.TransactionManager.StartTransaction()
                Dim acBlkTbl As BlockTable = acT.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)
                Dim acBlkTblRec As BlockTableRecord = acT.GetObject(acBlkTbl(BlockTableRecord.ModelSpace),
                OpenMode.ForWrite)
                Dim tbDimStyle As DimStyleTable = acT.GetObject(acCurDb.DimStyleTableId, OpenMode.ForRead)

                Dim rDim = New RotatedDimension()
                rDim.SetDatabaseDefaults()
                rDim.XLine1Point = New Point3d(x1, y1, 0)
                rDim.XLine2Point = New Point3d(x2, y2, 0)
                rDim.DimLinePoint = New Point3d(kcX, kcY, 0)
                rDim.Rotation = (Math.PI / 180) * Goc
                rDim.DimensionStyle = acCurDb.Dimstyle
                rDim.DimensionStyle = tbDimStyle(SYS_DIMSTYLE_SXC & sys_TyLe())
                rDim.Layer = LA_DIM()

                acBlkTblRec.AppendEntity(rDim)
                acT.AddNewlyCreatedDBObject(rDim, True)
                acT.Commit()
            End Using
        Catch ex As Exception
            MsgBox("Err Dim", MsgBoxStyle.Exclamation, "Thông báo!")
        End Try

    End Sub

    ''' <summary>
    ''' Creates a style whose text, ticks, gaps and extensions all grow with Draw_Scale. It has no
    ''' Try, so a missing text style or block surfaces to the caller.
    ''' </summary>
    Sub Create_Dim_Style_SSETUP(ByVal DIM_Style_Name As String, ByVal Draw_Scale As Integer)

        Dim acDoc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database
        ' Called before this transaction opens the block table, because EnsureArchTickBlock sets a
        ' system variable that may add "_ArchTick". The lookup further down would throw if the
        ' block were absent.
        EnsureArchTickBlock(acCurDb)

        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()

            'Open the Block table for read
            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)

            Dim acBlkTblRec As BlockTableRecord
            acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForRead)

            'Open the Dimension Style table for read
            Dim acDimStyleTbl As DimStyleTable
            acDimStyleTbl = acTrans.GetObject(acCurDb.DimStyleTableId, OpenMode.ForRead)

            ' Check if DIM_Style_Name exists in the dim style table
            If acDimStyleTbl.Has(DIM_Style_Name) Then
            Else
                ' Open the Text Style table for read
                Dim acTxtStyleTbl As TextStyleTable
                ' Reached only when the name is free. An existing style of the same name is left
                ' as it is, even if it was built with a different Draw_Scale.
                acTxtStyleTbl = acTrans.GetObject(acCurDb.TextStyleTableId, OpenMode.ForRead)
                ' Create new dimension style
                If Not acDimStyleTbl.IsWriteEnabled Then
                    ' The table was opened for read, and adding a record needs it open for write.
                    acDimStyleTbl.UpgradeOpen()
                End If

                Dim acDimStyleTblRec As New DimStyleTableRecord
                acDimStyleTblRec.Name = DIM_Style_Name

                ' "STEXT" must already exist in the text style table, or this indexer throws
                ' before anything is added.
                With acDimStyleTblRec
                    'Text Tab
                    .Dimtxsty = acTxtStyleTbl("STEXT")
                    .Dimclrt = Color.FromColorIndex(ColorMethod.ByColor, 60)
                    ' Draw_Scale = 100 gives text 250 units high. The linear factor 1/100
                    ' (floating division, 0.01) makes a 5000-unit span display as 50.
                    .Dimtxt = 2.5 * Draw_Scale
                    'Primary Unit Tab
                    .Dimlfac = 1 / Draw_Scale
                    .Dimaltd = 0
                    .Dimalttd = 0
                    .Dimalttz = 13
                    .Dimaltz = 13
                    'Line and Arrow Tab
                    .Dimblk = acBlkTbl("_ArchTick")
                    ' Both arrowheads use the architectural tick block that EnsureArchTickBlock
                    ' guaranteed.
                    .Dimblk1 = acBlkTbl("_ArchTick")
                    ' Tick size, dimension-line extension, baseline spacing and extension-line
                    ' overshoot all equal 50 × Draw_Scale, e.g. 5000 at scale 100.
                    .Dimasz = 50 * Draw_Scale
                    .Dimcen = 0
                    .Dimclrd = Color.FromColorIndex(ColorMethod.ByColor, 251)
                    .Dimdle = 50 * Draw_Scale ' Dim_line extended beyond Dimension lines
                    ' Dimtofl keeps a dimension line drawn between the extension lines even when
                    ' text is placed outside.
                    .Dimtofl = True
                    .Dimdli = 50 * Draw_Scale ' Dim_baseline spacing
                    .Dimclre = Color.FromColorIndex(ColorMethod.ByColor, 251)
                    .Dimexe = 50 * Draw_Scale
                    ' A zero offset starts the extension lines exactly at the measured points.
                    ' Dimension routines that shift those points by 150 therefore show that shift
                    ' directly.
                    .Dimexo = 0
                    'Fit Tab
                    .Dimtmove = 2
                    ' No decimal places, so a scaled value such as 12.6 displays rounded as 13.
                    .Dimdec = 0
                    ' Dimtix forces text between the extension lines. With Dimtih/Dimtoh False,
                    ' text aligns with the dimension line rather than staying horizontal.
                    .Dimtix = True
                    .Dimtih = False
                    ' Gap between text and dimension line: 20 × Draw_Scale, e.g. 2000 at scale
                    ' 100.
                    .Dimgap = 20 * Draw_Scale
                    .Dimtoh = False
                    'Primary Texts(Text Tab)
                    .Dimtad = 1
                    .Dimtdec = 0
                    .Dimtzin = 13
                    .Dimzin = 13
                End With
                ' The record must be added to the table first and then registered with the
                ' transaction, so that it is committed with it.
                acDimStyleTbl.Add(acDimStyleTblRec)
                acTrans.AddNewlyCreatedDBObject(acDimStyleTblRec, True)


            End If
            ' Commits on both paths. When the style existed, nothing was changed, so the commit
            ' only closes the transaction.
            acTrans.Commit()

        End Using
    End Sub
    ''' <summary>
    ''' Like Create_Dim_Style_SSETUP, but text height comes from text_hight × Draw_Scale, while
    ''' tick, gap and extension sizes use the fixed Draw_Scale_dim.
    ''' </summary>
    Sub Create_Dim_Style_SSETUP_MBKC(ByVal DIM_Style_Name As String, ByVal text_hight As Integer, ByVal Draw_Scale As Integer)
        ' Fixed multiplier for geometric sizes: these do not follow Draw_Scale, so ticks stay 200
        ' and the gap stays 80 at any scale.
        Dim Draw_Scale_dim As Integer = 4
        Dim acDoc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database
        EnsureArchTickBlock(acCurDb)

        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()

            'Open the Block table for read
            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)

            Dim acBlkTblRec As BlockTableRecord
            acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForRead)

            'Open the Dimension Style table for read
            Dim acDimStyleTbl As DimStyleTable
            acDimStyleTbl = acTrans.GetObject(acCurDb.DimStyleTableId, OpenMode.ForRead)

            ' Check if DIM_Style_Name exists in the dim style table
            If acDimStyleTbl.Has(DIM_Style_Name) Then
                ' Existing style: commit at once and change nothing.
                acTrans.Commit()
            Else
                ' Open the Text Style table for read
                Dim acTxtStyleTbl As TextStyleTable
                acTxtStyleTbl = acTrans.GetObject(acCurDb.TextStyleTableId, OpenMode.ForRead)
                ' Create new dimension style
                If Not acDimStyleTbl.IsWriteEnabled Then
                    acDimStyleTbl.UpgradeOpen()
                End If

                Dim acDimStyleTblRec As New DimStyleTableRecord
                acDimStyleTblRec.Name = DIM_Style_Name

                With acDimStyleTblRec
                    'Text Tab
                    .Dimtxsty = acTxtStyleTbl("STEXT")
                    .Dimclrt = Color.FromColorIndex(ColorMethod.ByColor, 60)
                    ' For example, text_hight = 3 and Draw_Scale = 50 give text 150 high and a
                    ' linear factor of 0.02, so a 5000-unit span reads 100.
                    .Dimtxt = text_hight * Draw_Scale
                    'Primary Unit Tab
                    .Dimlfac = 1 / Draw_Scale
                    .Dimaltd = 0
                    .Dimalttd = 0
                    .Dimalttz = 13
                    .Dimaltz = 13
                    'Line and Arrow Tab
                    .Dimblk = acBlkTbl("_ArchTick")
                    .Dimblk1 = acBlkTbl("_ArchTick")
                    ' 50 × 4 = 200 whatever Draw_Scale is. The same holds for Dimdle, Dimdli and
                    ' Dimexe.
                    .Dimasz = 50 * Draw_Scale_dim
                    .Dimcen = 0
                    .Dimclrd = Color.FromColorIndex(ColorMethod.ByColor, 251)
                    .Dimdle = 50 * Draw_Scale_dim ' Dim_line extended beyond Dimension lines
                    .Dimtofl = True
                    .Dimdli = 50 * Draw_Scale_dim ' Dim_baseline spacing
                    .Dimclre = Color.FromColorIndex(ColorMethod.ByColor, 251)
                    .Dimexe = 50 * Draw_Scale_dim
                    .Dimexo = 0
                    'Fit Tab
                    .Dimtmove = 2
                    .Dimdec = 0
                    .Dimtix = True
                    .Dimtih = False
                    .Dimgap = 20 * Draw_Scale_dim
                    .Dimtoh = False
                    'Primary Texts(Text Tab)
                    .Dimtad = 1
                    .Dimtdec = 0
                    .Dimtzin = 13
                    .Dimzin = 13
                End With
                acDimStyleTbl.Add(acDimStyleTblRec)
                acTrans.AddNewlyCreatedDBObject(acDimStyleTblRec, True)
                ' Commits the new record together with the table upgrade made above.
                acTrans.Commit()

            End If

        End Using
    End Sub

    ' Makes sure the architectural tick block exists in the block table, leaving DIMBLK as it was.
    Friend Sub EnsureArchTickBlock(ByVal acCurDb As Database)
        ' A short read-only transaction only checks for the block. It is disposed before the
        ' system variables change.
        Using acTr As Transaction = acCurDb.TransactionManager.StartTransaction()
            Dim bt As BlockTable = acTr.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)
            ' Returning inside Using still disposes the transaction, so nothing else runs when the
            ' block already exists.
            If bt.Has("_ArchTick") Then Return
        End Using
        Dim oldArrName As String = CStr(Core.Application.GetSystemVariable("DIMBLK"))
        ' Setting DIMBLK to a predefined arrowhead name makes AutoCAD load that arrowhead's block
        ' definition into the drawing. This is how "_ArchTick" gets created.
        Core.Application.SetSystemVariable("DIMBLK", "_ArchTick")
        If oldArrName.Length <> 0 Then
            Core.Application.SetSystemVariable("DIMBLK", oldArrName)
        Else
            ' An empty previous value means the default arrowhead was in use. "." sets DIMBLK back
            ' to that default, because an empty string cannot be assigned.
            Core.Application.SetSystemVariable("DIMBLK", ".")
        End If
    End Sub
End Module
