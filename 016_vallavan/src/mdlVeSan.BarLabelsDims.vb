' Draws annotation entities into the model space of the active drawing: centred text labels,
' circles, aligned dimensions, a block insert and a short diagonal tick. Most methods follow the
' same sequence. They get the active document, lock it and open a transaction. They open the block
' table for read and model space for write, then build and style the entity, append it, register
' it with the transaction and commit. The XData variants register the application name from
' SYS_XData_App_SAN first and then attach a ResultBuffer that starts with that name, so the tagged
' entities can later be filtered by it. Layer names, text height, width factor and dimension style
' names come from settings shared with other modules.
Imports sxcad.mdl_setup_sxcad
Imports Autodesk.AutoCAD
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports sxcad.mdlCAD_Customize
Imports sxcad.mdlLayer
Imports sxcad.mdlRegApp

Partial Module mdlVeSan


    ''' <summary>
    ''' Written as the first XData item of every tagged entity here. AutoCAD rejects XData whose
    ''' application name is not in the RegApp table, so each XData method calls AddRegAppTableRecord
    ''' with this name before assigning XData.
    ''' </summary>
    Public Const SYS_XData_App_SAN As String = "ZENVONIX"


    'TEXT AND DIMENSION
    Public Sub Add_Text_THEP_GIA_with_XData(ByVal X As Double, ByVal Y As Double, _
                                            ByVal tHeight As Double, _
                                            ByVal XDATA_STRING As String, ByVal XDATA_INTEGER As Integer)

        ' Get the current document and database
        Dim acDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        ' Places the fixed label "THÉP GIÁ" with its baseline centred on (X,Y) on layer
        ' SYS_L_KHONG_IN_SAN. The label is tagged with one string and one integer.
        Dim acCurDb As Database = acDoc.Database

        ' Start a transaction
        Using acLckDoc As DocumentLock = acDoc.LockDocument()

            ' The document lock lets the database be changed even when the caller is outside a
            ' command context, such as a modeless form. Because the Using blocks nest, the
            ' transaction always ends before the lock is released.
            Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()

                ' Open the Block table for read
                Dim acBlkTbl As BlockTable
                acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)

                ' Open the Block table record Model space for write
                Dim acBlkTblRec As BlockTableRecord
                ' Model space must be opened ForWrite because AppendEntity modifies the record.
                acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

                Dim acTextStyleTbl As TextStyleTable
                ' The style is looked up by name, so the drawing must already contain a text style
                ' called STEXT or the lookup fails.
                acTextStyleTbl = acTrans.GetObject(acCurDb.TextStyleTableId, OpenMode.ForRead)

                ' Create a Text object
                Dim acText As DBText = New DBText()
                acText.SetDatabaseDefaults()
                ' With a horizontal mode other than left, AutoCAD places text by AlignmentPoint
                ' rather than Position, so the point is set there. The vertical mode stays at its
                ' default, which puts the baseline (not the middle) on Y.
                acText.HorizontalMode = TextHorizontalMode.TextCenter
                acText.AlignmentPoint = New Geometry.Point3d(X, Y, 0.0)
                SET_TEXT_STYLE_SAN(acText, acTextStyleTbl("STEXT"))
                acText.Height = tHeight
                acText.TextString = "THÉP GIÁ"
                acText.WidthFactor = SYS_TextStyle_Width_Factor
                acText.Layer = SYS_L_KHONG_IN_SAN

                AddRegAppTableRecord(SYS_XData_App_SAN)

                ' The application name must come first in the buffer, because XData items belong
                ' to the name that precedes them. The integer is stored under the 16-bit code, so
                ' callers should keep XDATA_INTEGER within -32768 to 32767.
                Dim resBuf As New ResultBuffer( _
                                    New TypedValue(CInt(DxfCode.ExtendedDataRegAppName), SYS_XData_App_SAN), _
                                    New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), XDATA_STRING),
                                    New TypedValue(CInt(DxfCode.ExtendedDataInteger16), XDATA_INTEGER)
                                    )
                acText.XData = resBuf



                acBlkTblRec.AppendEntity(acText)

                ' Registering the new entity lets the transaction close it on commit. Without
                ' Commit, disposing the transaction aborts it and the text is discarded.
                acTrans.AddNewlyCreatedDBObject(acText, True)

                acTrans.Commit()

            End Using
        End Using

    End Sub
    'MB
    Public Sub Add_Text_SOTHEP(ByVal X As Double, ByVal Y As Double, ByVal tText As String, ByVal tHeight As Double)

        ' Get the current document and database
        Dim acDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        ' Places a plain label centred both horizontally and vertically on (X,Y), on layer
        ' SYS_L_VTS_TEXT_SOTHEP, with no XData and no rotation.
        Dim acCurDb As Database = acDoc.Database

        ' Start a transaction
        Using acLckDoc As DocumentLock = acDoc.LockDocument()

            Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()

                ' Open the Block table for read
                Dim acBlkTbl As BlockTable
                acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)

                ' Open the Block table record Model space for write
                Dim acBlkTblRec As BlockTableRecord
                acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

                Dim acTextStyleTbl As TextStyleTable
                acTextStyleTbl = acTrans.GetObject(acCurDb.TextStyleTableId, OpenMode.ForRead)

                ' Create a Text object
                Dim acText As New DBText()
                acText.SetDatabaseDefaults()
                ' Middle vertical mode together with centre horizontal mode puts the visual centre
                ' of the text on the point. This makes it line up with a circle from
                ' Add_Circle_SOTHEP drawn at the same coordinates.
                acText.VerticalMode = TextVerticalMode.TextVerticalMid
                acText.HorizontalMode = TextHorizontalMode.TextCenter
                acText.AlignmentPoint = New Geometry.Point3d(X, Y, 0.0)
                SET_TEXT_STYLE_SAN(acText, acTextStyleTbl("STEXT"))
                acText.Height = tHeight
                acText.TextString = tText
                acText.WidthFactor = SYS_TextStyle_Width_Factor
                acText.Layer = SYS_L_VTS_TEXT_SOTHEP

                acBlkTblRec.AppendEntity(acText)

                acTrans.AddNewlyCreatedDBObject(acText, True)

                acTrans.Commit()

            End Using
        End Using

    End Sub
    ''' <summary>
    ''' Same label as Add_Text_SOTHEP, but rotated by tAngle and tagged with a single XData string
    ''' and no integer.
    ''' </summary>
    Public Sub Add_Text_SOTHEP_with_XData(ByVal X As Double, ByVal Y As Double, ByVal tText As String, ByVal tHeight As Double, ByVal tAngle As Double, ByVal XDATA_STRING As String)

        ' Get the current document and database
        Dim acDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database

        ' Start a transaction
        Using acLckDoc As DocumentLock = acDoc.LockDocument()

            Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()

                ' Open the Block table for read
                Dim acBlkTbl As BlockTable
                acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)

                ' Open the Block table record Model space for write
                Dim acBlkTblRec As BlockTableRecord
                acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

                Dim acTextStyleTbl As TextStyleTable
                acTextStyleTbl = acTrans.GetObject(acCurDb.TextStyleTableId, OpenMode.ForRead)

                ' Create a Text object
                Dim acText As New DBText()
                acText.SetDatabaseDefaults()
                acText.VerticalMode = TextVerticalMode.TextVerticalMid
                acText.HorizontalMode = TextHorizontalMode.TextCenter
                acText.AlignmentPoint = New Geometry.Point3d(X, Y, 0.0)
                SET_TEXT_STYLE_SAN(acText, acTextStyleTbl("STEXT"))
                acText.Height = tHeight
                ' DBText.Rotation is in radians and turns the text about the alignment point. For
                ' example, tAngle = Math.PI / 2 makes the text read upward.
                acText.Rotation = tAngle
                acText.TextString = tText
                acText.WidthFactor = SYS_TextStyle_Width_Factor
                acText.Layer = SYS_L_VTS_TEXT_SOTHEP

                AddRegAppTableRecord(SYS_XData_App_SAN)

                ' Unlike the THEP_GIA label, this buffer carries only the application name and one
                ' string, so code reading these tags must not expect an integer item.
                Dim resBuf As New ResultBuffer( _
                                    New TypedValue(CInt(DxfCode.ExtendedDataRegAppName), SYS_XData_App_SAN), _
                                    New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), XDATA_STRING)
                                    )
                acText.XData = resBuf


                acBlkTblRec.AppendEntity(acText)

                acTrans.AddNewlyCreatedDBObject(acText, True)

                acTrans.Commit()

            End Using
        End Using

    End Sub

    'MB
    Public Sub Add_Circle_SOTHEP(ByVal X As Double, ByVal Y As Double, ByVal R As Double)

        ' Get the current document and database
        Dim acDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        ' Draws a circle of radius R centred on (X,Y), on the same layer as the labels above.
        Dim acCurDb As Database = acDoc.Database

        ' Start a transaction
        Using acLckDoc As DocumentLock = acDoc.LockDocument()

            Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()

                ' Open the Block table for read
                Dim acBlkTbl As BlockTable
                acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)

                ' Open the Block table record Model space for write

                Dim acBlkTblRec As BlockTableRecord
                acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)



                Dim acCirc As Circle = New Circle()
                acCirc.SetDatabaseDefaults()
                acCirc.Center = New Geometry.Point3d(X, Y, 0.0)
                acCirc.Radius = R
                acCirc.Layer = SYS_L_VTS_TEXT_SOTHEP
                ' An explicit colour index overrides the layer colour, so the circle keeps colour
                ' 252 whatever the layer colour is.
                acCirc.ColorIndex = 252

                ' Add the new object to the block table record and the transaction
                acBlkTblRec.AppendEntity(acCirc)

                acTrans.AddNewlyCreatedDBObject(acCirc, True)

                ' Save the new object to the database
                acTrans.Commit()
            End Using

        End Using

    End Sub
    'MB
    Public Sub Add_Circle_SOTHEP_with_XDATA(ByVal X As Double, ByVal Y As Double, ByVal R As Double, ByVal XDATA_STRING As String)

        ' Get the current document and database
        Dim acDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        ' Same circle as Add_Circle_SOTHEP, plus an XData string under the shared application
        ' name.
        Dim acCurDb As Database = acDoc.Database

        ' Start a transaction
        Using acLckDoc As DocumentLock = acDoc.LockDocument()

            Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()

                ' Open the Block table for read
                Dim acBlkTbl As BlockTable
                acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)

                ' Open the Block table record Model space for write

                Dim acBlkTblRec As BlockTableRecord
                acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)


                Dim acCirc As Circle = New Circle()
                acCirc.SetDatabaseDefaults()
                acCirc.Center = New Geometry.Point3d(X, Y, 0.0)
                acCirc.Radius = R
                acCirc.Layer = SYS_L_VTS_TEXT_SOTHEP
                acCirc.ColorIndex = 252

                AddRegAppTableRecord(SYS_XData_App_SAN)

                Dim resBuf As New ResultBuffer(
                                  New TypedValue(CInt(DxfCode.ExtendedDataRegAppName), SYS_XData_App_SAN),
                                  New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), XDATA_STRING)
                                  )
                acCirc.XData = resBuf
                ' Add the new object to the block table record and the transaction
                acBlkTblRec.AppendEntity(acCirc)

                acTrans.AddNewlyCreatedDBObject(acCirc, True)

                ' Save the new object to the database
                acTrans.Commit()
            End Using

        End Using

    End Sub

    ''' <summary>
    ''' Parameters are untyped, so they arrive as Object and the comparison and arithmetic are
    ''' resolved at run time. Equal X values return before locking, so no zero-length dimension is
    ''' created. Example: X1 = 0, X2 = 3000, Y = 500, DY = -400 gives a horizontal dimension reading
    ''' 3000 with its line at y = 100.
    ''' </summary>
    Public Sub Add_DimX_SAN(ByVal X1, ByVal X2, ByVal Y, ByVal DY)
        ' Get the current document and database
        Dim acDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database
        ' Start a transaction
        If X1 = X2 Then Exit Sub
        Using acLckDoc As DocumentLock = acDoc.LockDocument()

            Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()

                ' Open the Block table for read
                Dim acBlkTbl As BlockTable
                acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)

                ' Open the Block table record Model space for write
                Dim acBlkTblRec As BlockTableRecord
                acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

                Dim acDimStyleTbl As DimStyleTable
                acDimStyleTbl = acTrans.GetObject(acCurDb.DimStyleTableId, OpenMode.ForRead)

                'Create Dimsion

                Dim acAliDim As AlignedDimension = New AlignedDimension()

                acAliDim.SetDatabaseDefaults()
                acAliDim.XLine1Point = New Geometry.Point3d(X1, Y, 0.0)
                acAliDim.XLine2Point = New Geometry.Point3d(X2, Y, 0.0)
                ' DimLinePoint only has to lie on the dimension line. Both extension points share
                ' Y, so the line runs horizontally at Y + DY, and a negative DY places it below
                ' the measured points.
                acAliDim.DimLinePoint = New Geometry.Point3d(X2, Y + DY, 0.0)
                ' The dimension style named by SYS_DIM_STYLE_SAN must already exist in the
                ' drawing, or the lookup fails.
                acAliDim.DimensionStyle = acDimStyleTbl(SYS_DIM_STYLE_SAN)
                acAliDim.Layer = SYS_L_VTS_DIM

                acBlkTblRec.AppendEntity(acAliDim)
                acTrans.AddNewlyCreatedDBObject(acAliDim, True)

                acTrans.Commit()

            End Using
        End Using

    End Sub
    ''' <summary>
    ''' Vertical counterpart of Add_DimX_SAN, with an early exit when Y1 equals Y2. Example: X = 0,
    ''' Y1 = 0, Y2 = 2000, DX = 300 gives a dimension reading 2000 whose line runs vertically at x =
    ''' 300.
    ''' </summary>
    Public Sub Add_DimY_SAN(ByVal X, ByVal Y1, ByVal Y2, ByVal DX)
        ' Get the current document and database
        Dim acDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database
        ' Start a transaction
        If Y1 = Y2 Then Exit Sub
        Using acLckDoc As DocumentLock = acDoc.LockDocument()

            Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()

                ' Open the Block table for read
                Dim acBlkTbl As BlockTable
                acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)

                ' Open the Block table record Model space for write
                Dim acBlkTblRec As BlockTableRecord
                acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

                Dim acDimStyleTbl As DimStyleTable
                acDimStyleTbl = acTrans.GetObject(acCurDb.DimStyleTableId, OpenMode.ForRead)

                'Create Dimsion

                Dim acAliDim As AlignedDimension = New AlignedDimension()

                acAliDim.SetDatabaseDefaults()
                acAliDim.XLine1Point = New Geometry.Point3d(X, Y1, 0.0)
                acAliDim.XLine2Point = New Geometry.Point3d(X, Y2, 0.0)
                ' Only the X of this point matters for placement, because the measured points
                ' share X. Using Y1 for its Y is enough to fix the line at X + DX.
                acAliDim.DimLinePoint = New Geometry.Point3d(X + DX, Y1, 0.0)
                acAliDim.DimensionStyle = acDimStyleTbl(SYS_DIM_STYLE_SAN)
                acAliDim.Layer = SYS_L_VTS_DIM

                acBlkTblRec.AppendEntity(acAliDim)
                acTrans.AddNewlyCreatedDBObject(acAliDim, True)

                acTrans.Commit()

            End Using
        End Using

    End Sub
    ''' <summary>
    ''' Aligned dimension between two arbitrary points, with its line passing through (X3,Y3). There
    ''' is no check for coincident points here.
    ''' </summary>
    Public Sub Add_Dim_XY(ByVal X1, ByVal Y1, ByVal X2, ByVal Y2, ByVal X3, ByVal Y3)
        ' Get the current document and database
        Dim acDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database
        ' Start a transaction

        Using acLckDoc As DocumentLock = acDoc.LockDocument()

            Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()

                ' Open the Block table for read
                Dim acBlkTbl As BlockTable
                acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)

                ' Open the Block table record Model space for write
                Dim acBlkTblRec As BlockTableRecord
                acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

                Dim acDimStyleTbl As DimStyleTable
                acDimStyleTbl = acTrans.GetObject(acCurDb.DimStyleTableId, OpenMode.ForRead)

                'Create Dimsion

                Dim acAliDim As AlignedDimension = New AlignedDimension()

                acAliDim.SetDatabaseDefaults()
                acAliDim.XLine1Point = New Geometry.Point3d(X1, Y1, 0.0)
                acAliDim.XLine2Point = New Geometry.Point3d(X2, Y2, 0.0)
                acAliDim.DimLinePoint = New Geometry.Point3d(X3, Y3, 0.0)
                ' The style name is built by appending the result of text_hight_luoi_truc_mb() to
                ' SYS_DIMSTYLE_SXC, so a style with that combined name must exist.
                acAliDim.DimensionStyle = acDimStyleTbl(SYS_DIMSTYLE_SXC & text_hight_luoi_truc_mb())
                Dim tHeight As Double
                tHeight = SYS_Text_Height
                If tHeight < 1 Then tHeight = 50.0
                ' Dimscale overrides the scale from the style. Example: SYS_Text_Height = 2.5
                ' gives 2.5 / 250 = 0.01. Any height below 1, such as 0.5, is replaced by 50,
                ' which gives 0.2.
                acAliDim.Dimscale = tHeight / 250
                acAliDim.Layer = SYS_L_VTS_DIM

                acBlkTblRec.AppendEntity(acAliDim)
                acTrans.AddNewlyCreatedDBObject(acAliDim, True)

                acTrans.Commit()

            End Using
        End Using

    End Sub

    ''' <summary>
    ''' Inserts the block definition named BLOCK.TC at (X,Y) on layer SYS_L_VTS_STEEL_TOP. The
    ''' Decimal coordinates widen to Double for Point3d. Unlike the other drawing methods, this one
    ''' takes no document lock.
    ''' </summary>
    Public Sub Add_SNode_SAN(ByVal X As Decimal, ByVal Y As Decimal)

        ' Get the current document and database
        Dim acDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database

        ' Start a transaction

        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()

            ' Open Block table for read
            Dim acBlkTbl As BlockTable
            ' The block table is used both to reach model space and to find BLOCK.TC by name, so
            ' that definition must already be in the drawing.
            acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)

            ' Open the block table record Model space for write
            Dim acBlkTblRec As BlockTableRecord
            acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            Dim acBlkRef As BlockReference

            ' Open the Block table for read
            Dim blockId As ObjectId = acBlkTbl("BLOCK.TC")

            ' The reference keeps the default scale of 1 and rotation of 0. Attribute definitions
            ' in the block, if any, are not turned into attribute references.
            acBlkRef = New BlockReference(New Geometry.Point3d(X, Y, 0.0), blockId)

            acBlkRef.Layer = SYS_L_VTS_STEEL_TOP


            ' Add the new Entity to Model space, and the transaction

            acBlkTblRec.AppendEntity(acBlkRef)
            acTrans.AddNewlyCreatedDBObject(acBlkRef, True)

            ' Save the new object to the database
            acTrans.Commit()
        End Using

    End Sub

    ''' <summary>
    ''' Draws a short diagonal tick centred on (X,Y) by handing two corner coordinates to
    ''' Add_Line_SAN_with_Layer_Color, with layer SYS_L_VTS_CHI and colour 3.
    ''' </summary>
    Public Sub Add_Stick_SAN(ByVal X As Decimal, ByVal Y As Decimal)
        ' Each corner is offset by 0.2 × SYS_Text_Height × SYS_Draw_Scale_SAN_SAN in both X and Y,
        ' which makes the tick run from lower left to upper right. Example: a height of 2.5 and a
        ' scale of 100 give an offset of 50, so the tick spans (X-50, Y-50) to (X+50, Y+50) and is
        ' about 141.4 long.
        Add_Line_SAN_with_Layer_Color(X - 0.2 * SYS_Text_Height * SYS_Draw_Scale_SAN_SAN, Y - 0.2 * SYS_Text_Height * SYS_Draw_Scale_SAN_SAN, X + 0.2 * SYS_Text_Height * SYS_Draw_Scale_SAN_SAN, Y + 0.2 * SYS_Text_Height * SYS_Draw_Scale_SAN_SAN, SYS_L_VTS_CHI, 3)
    End Sub

End Module
