' Drawing helpers that add geometry, text, dimensions and block inserts to the model space of the
' active AutoCAD drawing. Nearly every routine opens the document's database, starts its own
' transaction, creates one entity, appends it to model space, registers it with the transaction
' and commits, so each primitive is saved on its own. Composite routines (rectangle, rebar-number
' bubble, axis bubble, elevation marker) only call the primitives, so their parts are committed
' one after another rather than together. Sizes, layers and block choices come from shared globals
' and functions such as SYS_D_TextH_SMc, SYS_D_TextH_MIDc, SYS_D_TextH_BIGc, the LA_ layer
' functions, SYS_Vi_Tri_Noi_Thep and SYS_Frame_Cy. The named records these routines look up
' ("STEXT", "SDIM25", the frame and symbol blocks, layers and linetypes) must already exist in the
' drawing; Create_Dim_Style_Subc is the only routine here that adds a table record.
Imports Autodesk.AutoCAD
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Colors
Imports System.Math
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports acadApp = Autodesk.AutoCAD.ApplicationServices.Core.Application

''' <summary>
''' The module declares no fields; all state it reads lives in globals and functions defined outside
''' it, and the only global it writes is SYS_GET_OUTc in Get_Pointc.
''' </summary>
Module mdl2
    ' Tạo một DimstyleSubc

    Sub Create_Dim_Style_Subc(ByVal Draw_Scale As Integer)
        ' The style name carries the scale as a suffix, so Draw_Scale 50 gives the name
        ' "SDIM25.50".
        Dim DimStyle_Name As String = "SDIM25." & Draw_Scale
        ' Every routine targets whichever drawing is active at the moment of the call, so
        ' switching documents between calls changes where later entities land.
        Dim pDoc As Document = acadApp.DocumentManager.MdiActiveDocument
        Dim pDb As Database = pDoc.Database

        ' The style record and the table change are committed together; an exception before Commit
        ' lets the Using block dispose the transaction and abort it, so no half-built style is
        ' left behind.
        Using pTr As Transaction = pDb.TransactionManager.StartTransaction()

            Dim pBt As BlockTable = pTr.GetObject(pDb.BlockTableId, OpenMode.ForRead)
            Dim pBtr As BlockTableRecord = pTr.GetObject(pBt(BlockTableRecord.ModelSpace), OpenMode.ForRead)

            Dim pDimsty As DimStyleTable = pTr.GetObject(pDb.DimStyleTableId, OpenMode.ForRead)
            ' Creation is gated on the table lacking the name held in SYS_DIMSTYLE_SUBcc; when
            ' that entry is present the method only commits an unchanged transaction.
            If Not pDimsty.Has(SYS_DIMSTYLE_SUBcc) Then
                Dim pTxsty As TextStyleTable = pTr.GetObject(pDb.TextStyleTableId, OpenMode.ForRead)
                ' The table was opened ForRead, and Add needs write access, so it is upgraded
                ' inside the same transaction; the IsWriteEnabled check avoids upgrading an object
                ' that is already writable.
                If pDimsty.IsWriteEnabled = False Then
                    pDimsty.UpgradeOpen()
                End If
                ' Tạo mới một DS
                Dim pDsty As New DimStyleTableRecord()
                ' The name is set before Add because the table files the record under its name;
                ' adding a name the table already holds is rejected by AutoCAD.
                pDsty.Name = DimStyle_Name
                With pDsty
                    ' The text style is found by name, so "STEXT" must already be defined; the
                    ' table indexer throws when the key is absent.
                    .Dimtxsty = pTxsty("STEXT")
                    ' Using ColorMethod.ByColor fixes the text colour to index 60 regardless of
                    ' the layer the dimension sits on.
                    .Dimclrt = Color.FromColorIndex(ColorMethod.ByColor, 60)

                    ' The text height is read from caochu_MD() once, when the record is created;
                    ' changing that value later does not update a style that already exists.
                    .Dimtxt = caochu_MD()
                    ' Integer "/" in Visual Basic yields a Double, so Draw_Scale 50 gives a linear
                    ' factor of 2 and a measured 1200 is displayed as 2400; Draw_Scale 25 gives 1.
                    .Dimlfac = Draw_Scale / 25
                    ' Alternate-unit and alternate-tolerance decimals are set to zero, but this
                    ' method does not set Dimalt, so they only matter if alternate units are
                    ' switched on elsewhere.
                    .Dimaltd = 0
                    .Dimalttd = 0
                    .Dimalttz = 13 'Dịnh dạng tham số đơn vị thay thế độ chính xác biểu diễn giá trị thứ 2 được gán trong DIMADTU System variable
                    .Dimaltz = 13

                    ' Both arrow settings take the ObjectId of the "_ArchTick" block record, so
                    ' that block must already be defined in the drawing's block table when the
                    ' style is built.
                    .Dimblk = pBt("_ArchTick")
                    .Dimblk1 = pBt("_ArchTick")
                    ' Arrow size, extension, offsets and gaps are plain drawing units; Draw_Scale
                    ' only feeds Dimlfac, so these sizes stay the same for every scale.
                    .Dimasz = 40
                    .Dimcen = 0
                    ' Dimension lines and extension lines share colour index 251, set by colour
                    ' rather than by layer.
                    .Dimclrd = Color.FromColorIndex(ColorMethod.ByColor, 251)
                    .Dimdle = 25
                    ' Dimtofl True keeps a dimension line drawn between the extension lines even
                    ' when the text is pushed outside them.
                    .Dimtofl = True


                    ' Dimexo 0 makes extension lines start exactly at the measured points given by
                    ' the Add_Dim routines, so they touch the geometry; Dimexe 30 extends them
                    ' past the dimension line.
                    .Dimdli = 25
                    .Dimclre = Color.FromColorIndex(ColorMethod.ByColor, 251)
                    .Dimexe = 30
                    .Dimexo = 0
                    ' Dimtmove 2 lets the text be moved on its own without adding a leader and
                    ' without dragging the dimension line.
                    .Dimtmove = 2
                    ' Dimdec 0 rounds displayed lengths to whole units after Dimlfac: with a
                    ' factor of 2, a measured 1234.4 becomes 2468.8 and is shown as 2469.
                    .Dimdec = 0
                    ' Dimtix True forces text between the extension lines; with Dimtih False, text
                    ' inside stays aligned with the dimension line, so vertical dimensions show
                    ' vertical text.
                    .Dimtix = True
                    .Dimtih = False

                    ' Dimtad 1 lifts the text above the dimension line, Dimgap 25 keeps that much
                    ' clearance around it, and Dimtoh False keeps any outside text aligned with
                    ' the line.
                    .Dimgap = 25
                    .Dimtoh = False
                    .Dimtad = 1
                    .Dimtdec = 0

                    .Dimtzin = 13 ' Giá trị text dimension zero suppression settings vd: 13 = 8+4+1 = decimal + leading zero suppressed, trailing zero suppressed
                    .Dimzin = 13 ' Dimension unit zero precision mode suppression settings
                End With


                ' The record must first belong to the table and then be registered with the
                ' transaction; without AddNewlyCreatedDBObject the new record would not be managed
                ' by the transaction at commit.
                pDimsty.Add(pDsty)
                pTr.AddNewlyCreatedDBObject(pDsty, True)
            End If

            ' Commit sits outside the If so both the create path and the already-present path end
            ' the transaction the same way.
            pTr.Commit()
        End Using

    End Sub

    ''' <summary>
    ''' tText is untyped and is joined into the prompt after a line feed, so the prompt starts on a
    ''' fresh command-line row.
    ''' </summary>
    Function Get_Pointc(ByVal tText) As Point3d
        Dim pDoc As Document = acadApp.DocumentManager.MdiActiveDocument


        Dim pOptions As New PromptPointOptions("")
        pOptions.Message = vbLf & tText
        ' GetPoint waits until the user picks a point, cancels, or otherwise ends the prompt.
        Dim pResults As PromptPointResult = pDoc.Editor.GetPoint(pOptions)
        Dim pos As Point3d = pResults.Value
        ' Only Cancel raises SYS_GET_OUTc and leaves without assigning the result, so the caller
        ' receives the default Point3d at (0,0,0); callers must test SYS_GET_OUTc, because a
        ' picked origin looks identical.
        If pResults.Status = PromptStatus.Cancel Then
            SYS_GET_OUTc = True
            Exit Function
        End If
        ' Every other status, not just OK, clears the flag and returns whatever Value the prompt
        ' result holds.
        SYS_GET_OUTc = False
        Get_Pointc = pos
    End Function

    Sub Add_Linec_with_Color(ByVal X1 As Decimal, ByVal Y1 As Decimal, ByVal X2 As Decimal, ByVal Y2 As Decimal, ByVal tLayer As String, ByVal tColor_ID As Integer)
        ' Identical endpoints would give a zero-length line, so nothing is drawn: (5,5)-(5,5) is
        ' skipped while (5,5)-(5,6) is drawn.
        If X1 = X2 And Y1 = Y2 Then Exit Sub

        Dim pDoc As Document = acadApp.DocumentManager.MdiActiveDocument
        Dim pDb As Database = pDoc.Database

        Using pTr As Transaction = pDb.TransactionManager.StartTransaction()

            Dim pBt As BlockTable = pTr.GetObject(pDb.BlockTableId, OpenMode.ForRead)
            ' Model space is opened ForWrite because AppendEntity modifies it; the block table
            ' itself is only read.
            Dim pBtr As BlockTableRecord = pTr.GetObject(pBt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

            Dim pLine As New Line(New Point3d(X1, Y1, 0), New Point3d(X2, Y2, 0))
            ' Defaults are applied first so the layer and colour set afterwards override them;
            ' reversing the order would reset those properties to the database defaults.
            pLine.SetDatabaseDefaults()
            ' The layer name must already exist in the drawing; AutoCAD rejects assignment of an
            ' unknown layer name.
            pLine.Layer = tLayer 'Line Layer
            pLine.ColorIndex = tColor_ID

            ' Append to model space first, then register with the transaction, the same two-step
            ' order every entity routine here follows before Commit.
            pBtr.AppendEntity(pLine)
            pTr.AddNewlyCreatedDBObject(pLine, True)

            pTr.Commit()
        End Using
    End Sub


    '-------------------------------------------------------------------------------------
    '___________________DOAN THANG

    Sub Add_Linec(ByVal X1 As Decimal, ByVal Y1 As Decimal, ByVal X2 As Decimal, ByVal Y2 As Decimal, ByVal tLayer As String)
        ' Same zero-length guard as Add_Linec_with_Color; Add_CosCDc and the axis bubbles draw
        ' through this routine, so their lines inherit the check.
        If X1 = X2 And Y1 = Y2 Then Exit Sub

        Dim pDoc As Document = acadApp.DocumentManager.MdiActiveDocument
        Dim pDb As Database = pDoc.Database

        Using pTr As Transaction = pDb.TransactionManager.StartTransaction()

            Dim pBt As BlockTable = pTr.GetObject(pDb.BlockTableId, OpenMode.ForRead)
            Dim pBtr As BlockTableRecord = pTr.GetObject(pBt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

            Dim pLine As New Line(New Point3d(X1, Y1, 0), New Point3d(X2, Y2, 0))
            pLine.SetDatabaseDefaults()

            ' Colour is left at the value set by SetDatabaseDefaults, unlike Add_Linec_with_Color,
            ' which sets it explicitly.
            pLine.Layer = tLayer 'Line Layer
            pBtr.AppendEntity(pLine)
            pTr.AddNewlyCreatedDBObject(pLine, True)

            pTr.Commit()
        End Using
    End Sub

    Sub Add_Linec_with_LineType(ByVal X1 As Decimal, ByVal Y1 As Decimal, ByVal X2 As Decimal, ByVal Y2 As Decimal, ByVal tLayer As String, ByVal tLineType As String)
        If X1 = X2 And Y1 = Y2 Then Exit Sub

        Dim pDoc As Document = acadApp.DocumentManager.MdiActiveDocument
        Dim pDb As Database = pDoc.Database

        Using pTr As Transaction = pDb.TransactionManager.StartTransaction()

            Dim pBt As BlockTable = pTr.GetObject(pDb.BlockTableId, OpenMode.ForRead)
            Dim pBtr As BlockTableRecord = pTr.GetObject(pBt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

            Dim pLine As New Line(New Point3d(X1, Y1, 0), New Point3d(X2, Y2, 0))
            pLine.SetDatabaseDefaults()

            pLine.Layer = tLayer 'Line Layer
            ' The linetype must already be loaded in the drawing; assigning an unknown linetype
            ' name is rejected by AutoCAD.
            pLine.Linetype = tLineType
            pBtr.AppendEntity(pLine)
            pTr.AddNewlyCreatedDBObject(pLine, True)

            pTr.Commit()
        End Using
    End Sub

    '-------------------------------------------------------------------------------------
    '___________________DUONG THANG

    Sub Add_PLinec(ByVal pArray As ArrayList, ByVal tLayer As String)

        Dim pDoc As Document = acadApp.DocumentManager.MdiActiveDocument
        Dim pDb As Database = pDoc.Database
        ' An empty list returns before any transaction starts; a list with a single point still
        ' produces a polyline with one vertex.
        If pArray.Count = 0 Then Exit Sub
        Using pTr As Transaction = pDb.TransactionManager.StartTransaction()

            Dim pBt As BlockTable = pTr.GetObject(pDb.BlockTableId, OpenMode.ForRead)
            Dim pBtr As BlockTableRecord = pTr.GetObject(pBt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

            Dim pl As New Polyline()
            pl.SetDatabaseDefaults()

            ' The vertex index equals the list position, so points keep their order; each item is
            ' unboxed to Point2d, so a list holding any other type throws InvalidCastException,
            ' and zero bulge and widths give straight thin segments.
            For ii As Integer = 0 To pArray.Count - 1
                Dim pt As Point2d = pArray.Item(ii)
                pl.AddVertexAt(ii, pt, 0, 0, 0)
            Next

            ' The polyline is never marked Closed; a closed outline depends on the caller
            ' repeating the first point at the end, as Add_Rectangule does.
            pl.Layer = tLayer

            ' Save the new object to the database
            pBtr.AppendEntity(pl)
            pTr.AddNewlyCreatedDBObject(pl, True)

            pTr.Commit()
        End Using
    End Sub

    '-------------------------------------------------------------------------------------
    '___________________PRECTANGULE

    Sub Add_Rectangule(ByVal X1 As Decimal, ByVal Y1 As Decimal, ByVal W As Decimal, ByVal H As Decimal, ByVal tLayer As String)

        ' Corners run counter-clockwise from (X1,Y1) when W and H are positive, ending back at the
        ' start: X1=0, Y1=0, W=400, H=300 gives (0,0),(400,0),(400,300),(0,300),(0,0); a negative
        ' W or H flips the shape to the other side.
        Dim pArray As New ArrayList

        Dim pt As New Point2d(X1, Y1)
        pArray.Add(pt)
        pt = New Point2d(X1 + W, Y1)
        pArray.Add(pt)
        pt = New Point2d(X1 + W, Y1 + H)
        pArray.Add(pt)
        pt = New Point2d(X1, Y1 + H)
        pArray.Add(pt)
        pt = New Point2d(X1, Y1)
        pArray.Add(pt)

        ' The outline is drawn in Add_PLinec's own transaction, on the layer passed through
        ' unchanged.
        Add_PLinec(pArray, tLayer)
    End Sub

    '-------------------------------------------------------------------------------------
    '_______________________DUONG GAY DOAN THANG

    Sub Add_BreakLineXc(ByVal tX1, ByVal tX2, ByVal Y)
        ' The parameters are untyped, so the Math.Min and Math.Max calls below are resolved at run
        ' time from the values actually passed.
        Dim pDoc As Document = acadApp.DocumentManager.MdiActiveDocument
        Dim pDb As Database = pDoc.Database

        Using pTr As Transaction = pDb.TransactionManager.StartTransaction()

            Dim pBt As BlockTable = pTr.GetObject(pDb.BlockTableId, OpenMode.ForRead)
            Dim pBtr As BlockTableRecord = pTr.GetObject(pBt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

            ' Sorting the ends makes the result independent of argument order; tX1=1000, tX2=0
            ' draws the same break line as tX1=0, tX2=1000.
            Dim tXMin = Math.Min(tX1, tX2)
            Dim tXMax = Math.Max(tX1, tX2)


            '------
            Dim pl As New Polyline

            ' The zigzag is centred on this midpoint.
            Dim x_Tb As Decimal = (tXMin + tXMax) / 2


            'Xet do cao
            Dim tTH As Decimal = SYS_D_TextH_SMc
            ' tTH is the horizontal span of the zigzag and tTW, at 1/2.5 of it, is both its height
            ' and the overshoot past each end; with SYS_D_TextH_SMc 250, tTH is 250 and tTW is
            ' 100.
            Dim tTW As Decimal = SYS_D_TextH_SMc / 2.5

            pl.SetDatabaseDefaults()

            ' Six vertices trace overshoot, approach, rise, diagonal drop, return and exit: for 0
            ' to 1000 at Y=0 with SYS_D_TextH_SMc 250 the points are
            ' (-100,0),(375,0),(375,100),(625,-100),(625,0),(1100,0).
            pl.AddVertexAt(0, New Point2d(tXMin - tTW, Y), 0, 0, 0)
            pl.AddVertexAt(1, New Point2d(x_Tb - tTH / 2, Y), 0, 0, 0)
            pl.AddVertexAt(2, New Point2d(x_Tb - tTH / 2, Y + tTW), 0, 0, 0)
            pl.AddVertexAt(3, New Point2d(x_Tb + tTH / 2, Y - tTW), 0, 0, 0)
            pl.AddVertexAt(4, New Point2d(x_Tb + tTH / 2, Y), 0, 0, 0)
            pl.AddVertexAt(5, New Point2d(tXMax + tTW, Y), 0, 0, 0)

            ' Layer comes from LA_BT() and colour index 251 is fixed, so callers cannot change
            ' either.
            pl.Layer = LA_BT()
            pl.ColorIndex = 251

            ' Save the new object to the database
            pBtr.AppendEntity(pl)
            pTr.AddNewlyCreatedDBObject(pl, True)

            pTr.Commit()
        End Using
    End Sub

    Sub Add_BreakLineYc(ByVal X, ByVal tY1, ByVal tY2)
        Dim pDoc As Document = acadApp.DocumentManager.MdiActiveDocument
        Dim pDb As Database = pDoc.Database

        Using pTr As Transaction = pDb.TransactionManager.StartTransaction()

            Dim pBt As BlockTable = pTr.GetObject(pDb.BlockTableId, OpenMode.ForRead)
            Dim pBtr As BlockTableRecord = pTr.GetObject(pBt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            ' Sorting the ends makes the shape independent of which Y argument is larger.
            Dim tYMin = Math.Min(tY1, tY2)
            Dim tYMax = Math.Max(tY1, tY2)


            '------

            Dim pl As New Polyline

            ' The zigzag is centred on this vertical midpoint.
            Dim y_Tb As Decimal = (tYMin + tYMax) / 2


            'Xet do cao
            Dim tTH As Decimal = SYS_D_TextH_SMc / 2.5


            Dim tTW As Decimal = SYS_D_TextH_SMc


            pl.SetDatabaseDefaults()

            ' For X=0 from 0 to 1000 with SYS_D_TextH_SMc 250 the points are
            ' (0,-100),(0,375),(-100,375),(100,625),(0,625),(0,1100).
            pl.AddVertexAt(0, New Point2d(X, tYMin - tTH), 0, 0, 0)
            pl.AddVertexAt(1, New Point2d(X, y_Tb - tTW / 2), 0, 0, 0)
            pl.AddVertexAt(2, New Point2d(X - tTH, y_Tb - tTW / 2), 0, 0, 0)
            pl.AddVertexAt(3, New Point2d(X + tTH, y_Tb + tTW / 2), 0, 0, 0)
            pl.AddVertexAt(4, New Point2d(X, y_Tb + tTW / 2), 0, 0, 0)
            pl.AddVertexAt(5, New Point2d(X, tYMax + tTH), 0, 0, 0)

            pl.Layer = LA_BT()
            pl.ColorIndex = 251

            ' Save the new object to the database
            pBtr.AppendEntity(pl)
            pTr.AddNewlyCreatedDBObject(pl, True)

            pTr.Commit()
        End Using
    End Sub

    '-------------------------------------------------------------------------------------
    '____________________DUONG DIM NGANG

    Sub Add_DimXc(ByVal X1, ByVal X2, ByVal Y, ByVal DY)
        ' X1, X2, Y and DY are untyped and are converted to Double when the points are built.
        Dim pDoc As Document = acadApp.DocumentManager.MdiActiveDocument
        Dim pDb As Database = pDoc.Database

        ' Equal X values would measure zero, so nothing is drawn; Y needs no check because both
        ' measured points share it.
        If X1 = X2 Then
            Exit Sub
        End If

        Using pTr As Transaction = pDb.TransactionManager.StartTransaction()

            Dim pBt As BlockTable = pTr.GetObject(pDb.BlockTableId, OpenMode.ForRead)
            Dim pBtr As BlockTableRecord = pTr.GetObject(pBt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            Dim pDimsty As DimStyleTable = pTr.GetObject(pDb.DimStyleTableId, OpenMode.ForRead)

            Dim pADm As New AlignedDimension

            pADm.SetDatabaseDefaults()

            ' Both measured points share Y, so this aligned dimension is horizontal; DY offsets
            ' the dimension line, positive above and negative below: X1=0, X2=3000, Y=0, DY=-500
            ' puts the line at -500 showing 3000 times the style's linear factor.
            pADm.XLine1Point = New Point3d(X1, Y, 0)
            pADm.XLine2Point = New Point3d(X2, Y, 0)
            pADm.DimLinePoint = New Point3d(X2, Y + DY, 0)

            ' The style is found by the fixed name "SDIM25", which must exist; the record built by
            ' Create_Dim_Style_Subc is named "SDIM25." followed by the scale.
            pADm.DimensionStyle = pDimsty("SDIM25")


            ' Dimensions go on the layer returned by LA_DIM().
            pADm.Layer = LA_DIM()

            pBtr.AppendEntity(pADm)
            pTr.AddNewlyCreatedDBObject(pADm, True)


            pTr.Commit()
        End Using
    End Sub

    '-------------------------------------------------------------------------------------
    '____________________DUONG DIM DUNG

    Sub Add_DimYc(ByVal X, ByVal Y1, ByVal Y2, ByVal DX)
        Dim pDoc As Document = acadApp.DocumentManager.MdiActiveDocument
        Dim pDb As Database = pDoc.Database
        ' Equal Y values would measure zero, so the call is skipped.
        If Y1 = Y2 Then Exit Sub

        Using pTr As Transaction = pDb.TransactionManager.StartTransaction()

            Dim pBt As BlockTable = pTr.GetObject(pDb.BlockTableId, OpenMode.ForRead)
            Dim pBtr As BlockTableRecord = pTr.GetObject(pBt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            Dim pDimsty As DimStyleTable = pTr.GetObject(pDb.DimStyleTableId, OpenMode.ForRead)

            Dim pADm As New AlignedDimension

            pADm.SetDatabaseDefaults()


            ' Both measured points share X, making the dimension vertical; DX shifts the dimension
            ' line sideways, positive to the right, and the dimension line point reuses Y1.
            pADm.XLine1Point = New Point3d(X, Y1, 0)
            pADm.XLine2Point = New Point3d(X, Y2, 0)
            pADm.DimLinePoint = New Point3d(X + DX, Y1, 0)

            pADm.DimensionStyle = pDimsty("SDIM25")

            pADm.Layer = LA_DIM()

            pBtr.AppendEntity(pADm)
            pTr.AddNewlyCreatedDBObject(pADm, True)


            pTr.Commit()
        End Using
    End Sub

    '-------------------------------------------------------------------------------------
    '____________________DUONG DIM XIEN


    Sub Add_Dim_XY(ByVal X1, ByVal Y1, ByVal X2, ByVal Y2, ByVal X3, ByVal Y3)
        ' The three points are used as given: the value is the straight distance between the first
        ' two, and the dimension line passes through the third, parallel to them; (0,0) and
        ' (300,400) measure 500 before the linear factor.
        Dim pDoc As Document = acadApp.DocumentManager.MdiActiveDocument
        Dim pDb As Database = pDoc.Database

        Using pTr As Transaction = pDb.TransactionManager.StartTransaction()

            Dim pBt As BlockTable = pTr.GetObject(pDb.BlockTableId, OpenMode.ForRead)
            Dim pBtr As BlockTableRecord = pTr.GetObject(pBt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            Dim pDimsty As DimStyleTable = pTr.GetObject(pDb.DimStyleTableId, OpenMode.ForRead)

            Dim pADm As New AlignedDimension

            pADm.SetDatabaseDefaults()

            pADm.XLine1Point = New Point3d(X1, Y1, 0)
            pADm.XLine2Point = New Point3d(X2, Y2, 0)
            pADm.DimLinePoint = New Point3d(X3, Y3, 0)

            ' Same fixed "SDIM25" lookup as the horizontal and vertical dimension routines.
            pADm.DimensionStyle = pDimsty("SDIM25")
            pADm.Layer = LA_DIM()

            pBtr.AppendEntity(pADm)
            pTr.AddNewlyCreatedDBObject(pADm, True)

            pTr.Commit()
        End Using
    End Sub

    '____________________DUONG DIM DUNG_TRAN_________________________________________________
    Sub Add_DimYc_Sub(ByVal X, ByVal Y1, ByVal Y2, ByVal DX)
        Dim pDoc As Document = acadApp.DocumentManager.MdiActiveDocument
        Dim pDb As Database = pDoc.Database
        ' Equal Y values would measure zero, so the call is skipped.
        If Y1 = Y2 Then Exit Sub

        Using pTr As Transaction = pDb.TransactionManager.StartTransaction()

            Dim pBt As BlockTable = pTr.GetObject(pDb.BlockTableId, OpenMode.ForRead)
            Dim pBtr As BlockTableRecord = pTr.GetObject(pBt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            Dim pDimsty As DimStyleTable = pTr.GetObject(pDb.DimStyleTableId, OpenMode.ForRead)

            Dim pADm As New AlignedDimension

            pADm.SetDatabaseDefaults()

            pADm.XLine1Point = New Point3d(X, Y1, 0)
            pADm.XLine2Point = New Point3d(X, Y2, 0)
            pADm.DimLinePoint = New Point3d(X + DX, Y1, 0)

            ' Unlike Add_DimYc, the style comes from SYS_DIMSTYLE_SUBcc, the name
            ' Create_Dim_Style_Subc checks for, so a style under that name must exist before this
            ' runs.
            pADm.DimensionStyle = pDimsty(SYS_DIMSTYLE_SUBcc)

            pADm.Layer = LA_DIM()

            pBtr.AppendEntity(pADm)
            pTr.AddNewlyCreatedDBObject(pADm, True)


            pTr.Commit()
        End Using
    End Sub




    '-------------------------------------------------------------------------------------
    '__________________KHUNG INSERT BLOCK
    Sub Add_Frame_Block_1(ByVal X As Decimal, ByVal Y As Decimal)

        Dim pDoc As Document = acadApp.DocumentManager.MdiActiveDocument
        Dim pDb As Database = pDoc.Database

        Using pTr As Transaction = pDb.TransactionManager.StartTransaction()

            Dim pBt As BlockTable = pTr.GetObject(pDb.BlockTableId, OpenMode.ForRead)
            Dim pBtr As BlockTableRecord = pTr.GetObject(pBt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

            ' The block definition is found by name, so "FRAME_BLOCK_1" must already be defined in
            ' the drawing.
            Dim pBTRef As ObjectId = pBt("FRAME_BLOCK_1")
            ' The insert sits at (X,Y); the constructor leaves scale and rotation at their
            ' defaults.
            Dim pBlRef As New BlockReference(New Point3d(X, Y, 0), pBTRef)


            pBlRef.Layer = LA_TEXT()

            pBtr.AppendEntity(pBlRef)
            pTr.AddNewlyCreatedDBObject(pBlRef, True)
            ' Exploding needs the reference to already belong to model space; its pieces are added
            ' to model space, and the reference is erased afterwards so only loose entities
            ' remain.
            pBlRef.ExplodeToOwnerSpace()
            pBlRef.Erase()
            pTr.Commit()
        End Using
    End Sub

    Sub Add_Frame_Block_2(ByVal X As Decimal, ByVal Y As Decimal)

        Dim pDoc As Document = acadApp.DocumentManager.MdiActiveDocument
        Dim pDb As Database = pDoc.Database

        Using pTr As Transaction = pDb.TransactionManager.StartTransaction()

            Dim pBt As BlockTable = pTr.GetObject(pDb.BlockTableId, OpenMode.ForRead)
            Dim pBtr As BlockTableRecord = pTr.GetObject(pBt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)


            Dim tBlock_Name As String
            tBlock_Name = "FRAME_BLOCK_2_"
            ' SYS_Vi_Tri_Noi_Thep picks the name stem: 2 gives "FRAME_BLOCK_21_", while 1 or any
            ' other value keeps "FRAME_BLOCK_2_".
            Select Case SYS_Vi_Tri_Noi_Thep
                Case 1
                    tBlock_Name = "FRAME_BLOCK_2_"
                Case 2
                    tBlock_Name = "FRAME_BLOCK_21_"
            End Select
            ' SYS_Frame_Cy appends a height suffix: position 2 with 2700 gives
            ' "FRAME_BLOCK_21_2700"; a value not listed leaves the stem with its trailing
            ' underscore as the whole name.
            Select Case SYS_Frame_Cy
                Case 2500
                    tBlock_Name = tBlock_Name & "2500"
                Case 2700
                    tBlock_Name = tBlock_Name & "2700"
                Case 2900
                    tBlock_Name = tBlock_Name & "2900"
                Case 3100
                    tBlock_Name = tBlock_Name & "3100"
            End Select


            ' Whatever name was built must exist as a block definition, or the lookup fails.
            Dim pBTRef As ObjectId = pBt(tBlock_Name)
            Dim pBlRef As New BlockReference(New Point3d(X, Y, 0), pBTRef)


            ' Layer LA_KHAC() is set on the reference before it is exploded.
            pBlRef.Layer = LA_KHAC()

            pBtr.AppendEntity(pBlRef)
            pTr.AddNewlyCreatedDBObject(pBlRef, True)
            pBlRef.ExplodeToOwnerSpace()
            pBlRef.Erase()
            pTr.Commit()
        End Using
    End Sub

    Sub Add_Frame_Block_3(ByVal X As Decimal, ByVal Y As Decimal)

        Dim pDoc As Document = acadApp.DocumentManager.MdiActiveDocument
        Dim pDb As Database = pDoc.Database

        Using pTr As Transaction = pDb.TransactionManager.StartTransaction()

            Dim pBt As BlockTable = pTr.GetObject(pDb.BlockTableId, OpenMode.ForRead)
            Dim pBtr As BlockTableRecord = pTr.GetObject(pBt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            Dim tBlock_Name As String
            tBlock_Name = "FRAME_BLOCK_3_"
            ' Same stem rule as the second frame block: 2 gives "FRAME_BLOCK_31_", 1 or any other
            ' value keeps "FRAME_BLOCK_3_".
            Select Case SYS_Vi_Tri_Noi_Thep
                Case 1
                    tBlock_Name = "FRAME_BLOCK_3_"
                Case 2
                    tBlock_Name = "FRAME_BLOCK_31_"
            End Select

            ' The height suffix is chosen from SYS_Frame_Cy as for the second frame block, with
            ' one extra case label.
            Select Case SYS_Frame_Cy
                Case 2500
                    tBlock_Name = tBlock_Name & "2500"
                Case 2700
                    tBlock_Name = tBlock_Name & "2700"
                Case 2900
                    tBlock_Name = tBlock_Name & "2900"
                Case 3100
                    tBlock_Name = tBlock_Name & "3100"
                Case 3600
                    tBlock_Name = tBlock_Name & "3100"
            End Select


            ' The built name must match a block defined in the drawing.
            Dim pBTRef As ObjectId = pBt(tBlock_Name)
            Dim pBlRef As New BlockReference(New Point3d(X, Y, 0), pBTRef)


            pBlRef.Layer = LA_KHAC()

            pBtr.AppendEntity(pBlRef)
            pTr.AddNewlyCreatedDBObject(pBlRef, True)
            pBlRef.ExplodeToOwnerSpace()
            pBlRef.Erase()
            pTr.Commit()
        End Using
    End Sub

    Sub Add_Frame_Block_4(ByVal X As Decimal, ByVal Y As Decimal)

        Dim pDoc As Document = acadApp.DocumentManager.MdiActiveDocument
        Dim pDb As Database = pDoc.Database

        Using pTr As Transaction = pDb.TransactionManager.StartTransaction()

            Dim pBt As BlockTable = pTr.GetObject(pDb.BlockTableId, OpenMode.ForRead)
            Dim pBtr As BlockTableRecord = pTr.GetObject(pBt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            ' This frame has no height suffix; SYS_Vi_Tri_Noi_Thep 2 selects "FRAME_BLOCK_41", and
            ' 1 or any other value keeps "FRAME_BLOCK_4".
            Dim tBlock_Name As String = "FRAME_BLOCK_4"
            Select Case SYS_Vi_Tri_Noi_Thep
                Case 1
                    tBlock_Name = "FRAME_BLOCK_4"
                Case 2
                    tBlock_Name = "FRAME_BLOCK_41"
            End Select
            Dim pBTRef As ObjectId = pBt(tBlock_Name)
            Dim pBlRef As New BlockReference(New Point3d(X, Y, 0), pBTRef)


            pBlRef.Layer = LA_KHAC()

            pBtr.AppendEntity(pBlRef)
            pTr.AddNewlyCreatedDBObject(pBlRef, True)
            ' Explode and erase in the same order as the other frame blocks, leaving only loose
            ' entities.
            pBlRef.ExplodeToOwnerSpace()
            pBlRef.Erase()
            pTr.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Inserts "BLOCK.TC" at (X,Y) on layer LA_TC() and then explodes it, so only its pieces remain
    ''' in model space.
    ''' </summary>
    Sub Add_SNodec(ByVal X As Decimal, ByVal Y As Decimal)
        Dim pDoc As Document = acadApp.DocumentManager.MdiActiveDocument
        Dim pDb As Database = pDoc.Database

        Using pTr As Transaction = pDb.TransactionManager.StartTransaction()

            Dim pBt As BlockTable = pTr.GetObject(pDb.BlockTableId, OpenMode.ForRead)
            Dim pBtr As BlockTableRecord = pTr.GetObject(pBt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

            Dim pBTRef As ObjectId = pBt("BLOCK.TC")
            Dim pBlRef As New BlockReference(New Point3d(X, Y, 0), pBTRef)
            pBlRef.Layer = LA_TC()

            pBtr.AppendEntity(pBlRef)
            pTr.AddNewlyCreatedDBObject(pBlRef, True)
            ' The reference is exploded after it joins model space and erased last, as in the
            ' frame routines.
            pBlRef.ExplodeToOwnerSpace()
            pBlRef.Erase()


            pTr.Commit()
        End Using
    End Sub
    ''' <summary>
    ''' Same insert as Add_SNodec but left as a single block reference rather than exploded, so it
    ''' stays one selectable insert.
    ''' </summary>
    Sub Add_SNodec2(ByVal X As Decimal, ByVal Y As Decimal)
        Dim pDoc As Document = acadApp.DocumentManager.MdiActiveDocument
        Dim pDb As Database = pDoc.Database

        Using pTr As Transaction = pDb.TransactionManager.StartTransaction()

            Dim pBt As BlockTable = pTr.GetObject(pDb.BlockTableId, OpenMode.ForRead)
            Dim pBtr As BlockTableRecord = pTr.GetObject(pBt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

            Dim pBTRef As ObjectId = pBt("BLOCK.TC")
            Dim pBlRef As New BlockReference(New Point3d(X, Y, 0), pBTRef)
            pBlRef.Layer = LA_TC()

            pBtr.AppendEntity(pBlRef)
            pTr.AddNewlyCreatedDBObject(pBlRef, True)


            pTr.Commit()
        End Using
    End Sub
    ''' <summary>
    ''' Body identical to Add_SNodec2: an unexploded "BLOCK.TC" insert on LA_TC().
    ''' </summary>
    Sub Add_SNodec3(ByVal X As Decimal, ByVal Y As Decimal)
        Dim pDoc As Document = acadApp.DocumentManager.MdiActiveDocument
        Dim pDb As Database = pDoc.Database

        Using pTr As Transaction = pDb.TransactionManager.StartTransaction()

            Dim pBt As BlockTable = pTr.GetObject(pDb.BlockTableId, OpenMode.ForRead)
            Dim pBtr As BlockTableRecord = pTr.GetObject(pBt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

            Dim pBTRef As ObjectId = pBt("BLOCK.TC")
            Dim pBlRef As New BlockReference(New Point3d(X, Y, 0), pBTRef)
            pBlRef.Layer = LA_TC()

            pBtr.AppendEntity(pBlRef)
            pTr.AddNewlyCreatedDBObject(pBlRef, True)


            pTr.Commit()
        End Using
    End Sub
    ''' <summary>
    ''' Body identical to Add_SNodec2: an unexploded "BLOCK.TC" insert on LA_TC().
    ''' </summary>
    Sub Add_SNodec4(ByVal X As Decimal, ByVal Y As Decimal)
        Dim pDoc As Document = acadApp.DocumentManager.MdiActiveDocument
        Dim pDb As Database = pDoc.Database

        Using pTr As Transaction = pDb.TransactionManager.StartTransaction()

            Dim pBt As BlockTable = pTr.GetObject(pDb.BlockTableId, OpenMode.ForRead)
            Dim pBtr As BlockTableRecord = pTr.GetObject(pBt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

            Dim pBTRef As ObjectId = pBt("BLOCK.TC")
            Dim pBlRef As New BlockReference(New Point3d(X, Y, 0), pBTRef)
            pBlRef.Layer = LA_TC()

            pBtr.AppendEntity(pBlRef)
            pTr.AddNewlyCreatedDBObject(pBlRef, True)


            pTr.Commit()
        End Using
    End Sub
    '-------------------------------------------------------------------------------------
    '__________________DAU GAY LOP THEP

    Sub Add_Stickc(ByVal X As Decimal, ByVal Y As Decimal)
        Dim pDoc As Document = acadApp.DocumentManager.MdiActiveDocument
        Dim pDb As Database = pDoc.Database

        Using pTr As Transaction = pDb.TransactionManager.StartTransaction()

            Dim pBt As BlockTable = pTr.GetObject(pDb.BlockTableId, OpenMode.ForRead)
            Dim pBtr As BlockTableRecord = pTr.GetObject(pBt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

            ' A 45-degree tick centred on (X,Y), reaching 0.225 times SYS_D_TextH_SMc along each
            ' axis; with 250 it runs from (X-56.25,Y-56.25) to (X+56.25,Y+56.25), about 159 long.
            Dim pLine As New Line(New Point3d(X - 0.225 * SYS_D_TextH_SMc, Y - 0.225 * SYS_D_TextH_SMc, 0), New Point3d(X + 0.225 * SYS_D_TextH_SMc, Y + 0.225 * SYS_D_TextH_SMc, 0))
            pLine.SetDatabaseDefaults()

            pLine.Layer = LA_KHAC() 'Line Layer
            ' Fixed layer LA_KHAC() and colour index 251.
            pLine.ColorIndex = 251

            pBtr.AppendEntity(pLine)
            pTr.AddNewlyCreatedDBObject(pLine, True)

            pTr.Commit()
        End Using
    End Sub

    Sub Add_Stickc_with_Layer(ByVal X As Decimal, ByVal Y As Decimal, ByVal tLayer As String)
        Dim pDoc As Document = acadApp.DocumentManager.MdiActiveDocument
        Dim pDb As Database = pDoc.Database

        Using pTr As Transaction = pDb.TransactionManager.StartTransaction()

            Dim pBt As BlockTable = pTr.GetObject(pDb.BlockTableId, OpenMode.ForRead)
            Dim pBtr As BlockTableRecord = pTr.GetObject(pBt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

            ' Same tick geometry as Add_Stickc; only the layer, which the caller passes, and the
            ' fixed colour index 3 differ.
            Dim pLine As New Line(New Point3d(X - 0.225 * SYS_D_TextH_SMc, Y - 0.225 * SYS_D_TextH_SMc, 0), New Point3d(X + 0.225 * SYS_D_TextH_SMc, Y + 0.225 * SYS_D_TextH_SMc, 0))
            pLine.SetDatabaseDefaults()

            pLine.Layer = tLayer 'Line Layer
            pLine.ColorIndex = 3

            pBtr.AppendEntity(pLine)
            pTr.AddNewlyCreatedDBObject(pLine, True)

            pTr.Commit()
        End Using
    End Sub

    '-------------------------------------------------------------------------------------
    '__________________DUONG TRON

    Sub Add_Circle(ByVal X As Decimal, ByVal Y As Decimal, ByVal R As Decimal, ByVal tLayer As String)
        Dim pDoc As Document = acadApp.DocumentManager.MdiActiveDocument
        Dim pDb As Database = pDoc.Database

        Using pTr As Transaction = pDb.TransactionManager.StartTransaction()

            Dim pBt As BlockTable = pTr.GetObject(pDb.BlockTableId, OpenMode.ForRead)
            Dim pBtr As BlockTableRecord = pTr.GetObject(pBt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

            Dim pCirc As New Circle()
            pCirc.SetDatabaseDefaults()
            pCirc.Center = New Point3d(X, Y, 0)
            ' The radius is taken as given in drawing units; nothing scales it.
            pCirc.Radius = R

            pCirc.Layer = tLayer
            ' Save the new object to the database
            pBtr.AppendEntity(pCirc)
            pTr.AddNewlyCreatedDBObject(pCirc, True)

            pTr.Commit()
        End Using
    End Sub

    '-------------------------------------------------------------------------------------
    '__________________DUONG TRONG CHUA SO THEP

    Sub Add_Circle_ST(ByVal X As Decimal, ByVal Y As Decimal)
        Dim pDoc As Document = acadApp.DocumentManager.MdiActiveDocument
        Dim pDb As Database = pDoc.Database

        Using pTr As Transaction = pDb.TransactionManager.StartTransaction()

            Dim pBt As BlockTable = pTr.GetObject(pDb.BlockTableId, OpenMode.ForRead)
            Dim pBtr As BlockTableRecord = pTr.GetObject(pBt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

            Dim pCirc As New Circle()
            pCirc.SetDatabaseDefaults()
            pCirc.Center = New Point3d(X, Y, 0)
            ' The radius equals the small text height, so text of that height centred by
            ' Add_Text_ST fits inside; Add_SoThepc draws both at the same point.
            pCirc.Radius = SYS_D_TextH_SMc


            pCirc.Layer = LA_TEXT()
            ' Fixed layer LA_TEXT() and colour index 251.
            pCirc.ColorIndex = 251
            ' Save the new object to the database
            pBtr.AppendEntity(pCirc)
            pTr.AddNewlyCreatedDBObject(pCirc, True)

            pTr.Commit()
        End Using
    End Sub


    '-------------------------------------------------------------------------------------
    '__________________TEXT TRAI

    Sub Add_Text_L_SMTextc(ByVal X As Decimal, ByVal Y As Decimal, ByVal tText As String)
        Dim pDoc As Document = acadApp.DocumentManager.MdiActiveDocument
        Dim pDb As Database = pDoc.Database

        Using pTr As Transaction = pDb.TransactionManager.StartTransaction()

            Dim pBt As BlockTable = pTr.GetObject(pDb.BlockTableId, OpenMode.ForRead)
            Dim pBtr As BlockTableRecord = pTr.GetObject(pBt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            Dim pTxsty As TextStyleTable = pTr.GetObject(pDb.TextStyleTableId, OpenMode.ForRead)


            Dim pTex As New DBText()
            pTex.SetDatabaseDefaults()
            ' With the default left justification, Position itself is the text's baseline start
            ' point.
            pTex.Position = New Point3d(X, Y, 0)
            ' The "STEXT" text style must exist; its id is passed with the entity to
            ' SET_TEXT_STYLE.
            Ve_Cot.mdl2.SET_TEXT_STYLE(pTex, pTxsty("STEXT"))
            pTex.Height = SYS_D_TextH_SMc
            pTex.TextString = tText
            ' 3/4 evaluates to the Double 0.75, narrowing the characters; most text routines here
            ' use this factor.
            pTex.WidthFactor = 3 / 4

            pTex.Layer = LA_TEXT() 'Line Layer
            pBtr.AppendEntity(pTex)
            pTr.AddNewlyCreatedDBObject(pTex, True)

            pTr.Commit()
        End Using

    End Sub

    Sub Add_Text_L_SMTextc_with_Height_Layer(ByVal X As Decimal, ByVal Y As Decimal, ByVal tText As String, ByVal tHeight As Decimal, ByVal tLayer As String)
        Dim pDoc As Document = acadApp.DocumentManager.MdiActiveDocument
        Dim pDb As Database = pDoc.Database

        Using pTr As Transaction = pDb.TransactionManager.StartTransaction()

            Dim pBt As BlockTable = pTr.GetObject(pDb.BlockTableId, OpenMode.ForRead)
            Dim pBtr As BlockTableRecord = pTr.GetObject(pBt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            Dim pTxsty As TextStyleTable = pTr.GetObject(pDb.TextStyleTableId, OpenMode.ForRead)


            Dim pTex As New DBText()
            pTex.SetDatabaseDefaults()
            pTex.Position = New Point3d(X, Y, 0)
            Ve_Cot.mdl2.SET_TEXT_STYLE(pTex, pTxsty("STEXT"))
            ' Height and layer come from the caller instead of the shared small-text height and a
            ' fixed layer.
            pTex.Height = tHeight
            pTex.TextString = tText
            pTex.WidthFactor = 3 / 4

            pTex.Layer = tLayer 'Line Layer
            pBtr.AppendEntity(pTex)
            pTr.AddNewlyCreatedDBObject(pTex, True)

            pTr.Commit()
        End Using

    End Sub

    Sub Add_Text_L_SMTextc_with_Layer(ByVal X As Decimal, ByVal Y As Decimal, ByVal tText As String, ByVal tLayer As String)
        Dim pDoc As Document = acadApp.DocumentManager.MdiActiveDocument
        Dim pDb As Database = pDoc.Database

        Using pTr As Transaction = pDb.TransactionManager.StartTransaction()

            Dim pBt As BlockTable = pTr.GetObject(pDb.BlockTableId, OpenMode.ForRead)
            Dim pBtr As BlockTableRecord = pTr.GetObject(pBt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            Dim pTxsty As TextStyleTable = pTr.GetObject(pDb.TextStyleTableId, OpenMode.ForRead)


            Dim pTex As New DBText()
            pTex.SetDatabaseDefaults()
            pTex.Position = New Point3d(X, Y, 0)
            Ve_Cot.mdl2.SET_TEXT_STYLE(pTex, pTxsty("STEXT"))
            ' Only the layer is caller-supplied; height stays SYS_D_TextH_SMc.
            pTex.Height = SYS_D_TextH_SMc
            pTex.TextString = tText
            pTex.WidthFactor = 3 / 4

            pTex.Layer = tLayer 'Line Layer
            pBtr.AppendEntity(pTex)
            pTr.AddNewlyCreatedDBObject(pTex, True)

            pTr.Commit()
        End Using

    End Sub

    Sub Add_Text_L_SMTextc_with_Layer_R90(ByVal X As Decimal, ByVal Y As Decimal, ByVal tText As String, ByVal tLayer As String)
        Dim pDoc As Document = acadApp.DocumentManager.MdiActiveDocument
        Dim pDb As Database = pDoc.Database

        Using pTr As Transaction = pDb.TransactionManager.StartTransaction()

            Dim pBt As BlockTable = pTr.GetObject(pDb.BlockTableId, OpenMode.ForRead)
            Dim pBtr As BlockTableRecord = pTr.GetObject(pBt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            Dim pTxsty As TextStyleTable = pTr.GetObject(pDb.TextStyleTableId, OpenMode.ForRead)


            Dim pTex As New DBText()
            pTex.SetDatabaseDefaults()
            ' A rotation of PI/2 makes the text read bottom to top, still starting at (X,Y).
            pTex.Rotation = PI / 2
            pTex.Position = New Point3d(X, Y, 0)
            Ve_Cot.mdl2.SET_TEXT_STYLE(pTex, pTxsty("STEXT"))
            pTex.Height = SYS_D_TextH_SMc
            pTex.TextString = tText
            pTex.WidthFactor = 3 / 4

            pTex.Layer = tLayer 'Line Layer
            pBtr.AppendEntity(pTex)
            pTr.AddNewlyCreatedDBObject(pTex, True)

            pTr.Commit()
        End Using

    End Sub


    '-------------------------------------------------------------------------------------
    '__________________TEXT PHAI

    Sub Add_Text_M_SMText_with_Layer(ByVal X As Decimal, ByVal Y As Decimal, ByVal tText As String, ByVal tLayer As String)
        Dim pDoc As Document = acadApp.DocumentManager.MdiActiveDocument
        Dim pDb As Database = pDoc.Database

        Using pTr As Transaction = pDb.TransactionManager.StartTransaction()

            Dim pBt As BlockTable = pTr.GetObject(pDb.BlockTableId, OpenMode.ForRead)
            Dim pBtr As BlockTableRecord = pTr.GetObject(pBt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            Dim pTxsty As TextStyleTable = pTr.GetObject(pDb.TextStyleTableId, OpenMode.ForRead)


            Dim pTex As New DBText()
            pTex.SetDatabaseDefaults()
            ' Once justification is not left, AutoCAD places the text by AlignmentPoint and
            ' derives Position from it, so setting the alignment point is what locates it: the
            ' baseline centre sits at (X,Y).
            pTex.HorizontalMode = TextHorizontalMode.TextCenter
            pTex.AlignmentPoint = New Point3d(X, Y, 0)
            Ve_Cot.mdl2.SET_TEXT_STYLE(pTex, pTxsty("STEXT"))
            pTex.Height = SYS_D_TextH_SMc
            pTex.TextString = tText
            pTex.WidthFactor = 3 / 4

            pTex.Layer = tLayer 'Line Layer
            pBtr.AppendEntity(pTex)
            pTr.AddNewlyCreatedDBObject(pTex, True)

            pTr.Commit()
        End Using

    End Sub

    Sub Add_Text_R_SMText_with_Layer(ByVal X As Decimal, ByVal Y As Decimal, ByVal tText As String, ByVal tLayer As String)
        Dim pDoc As Document = acadApp.DocumentManager.MdiActiveDocument
        Dim pDb As Database = pDoc.Database

        Using pTr As Transaction = pDb.TransactionManager.StartTransaction()

            Dim pBt As BlockTable = pTr.GetObject(pDb.BlockTableId, OpenMode.ForRead)
            Dim pBtr As BlockTableRecord = pTr.GetObject(pBt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            Dim pTxsty As TextStyleTable = pTr.GetObject(pDb.TextStyleTableId, OpenMode.ForRead)


            Dim pTex As New DBText()
            pTex.SetDatabaseDefaults()
            ' Right justification makes the baseline end at (X,Y), so text grows leftward; the
            ' elevation markers rely on this to line numbers up against a fixed right edge.
            pTex.HorizontalMode = TextHorizontalMode.TextRight
            pTex.AlignmentPoint = New Point3d(X, Y, 0)
            Ve_Cot.mdl2.SET_TEXT_STYLE(pTex, pTxsty("STEXT"))
            pTex.Height = SYS_D_TextH_SMc
            pTex.TextString = tText
            pTex.WidthFactor = 3 / 4

            pTex.Layer = tLayer 'Line Layer
            ' Colour index 60 is fixed here, overriding the caller's layer colour.
            pTex.ColorIndex = 60
            pBtr.AppendEntity(pTex)
            pTr.AddNewlyCreatedDBObject(pTex, True)

            pTr.Commit()
        End Using
    End Sub

    Sub Add_Text_R_SMText_with_Layer_R90(ByVal X As Decimal, ByVal Y As Decimal, ByVal tText As String, ByVal tLayer As String)
        Dim pDoc As Document = acadApp.DocumentManager.MdiActiveDocument
        Dim pDb As Database = pDoc.Database

        Using pTr As Transaction = pDb.TransactionManager.StartTransaction()

            Dim pBt As BlockTable = pTr.GetObject(pDb.BlockTableId, OpenMode.ForRead)
            Dim pBtr As BlockTableRecord = pTr.GetObject(pBt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            Dim pTxsty As TextStyleTable = pTr.GetObject(pDb.TextStyleTableId, OpenMode.ForRead)


            Dim pTex As New DBText()
            pTex.SetDatabaseDefaults()
            ' Rotated and right-justified: the text ends at (X,Y) and reads upward; no colour
            ' override is applied.
            pTex.Rotation = PI / 2
            pTex.HorizontalMode = TextHorizontalMode.TextRight
            pTex.AlignmentPoint = New Point3d(X, Y, 0)
            Ve_Cot.mdl2.SET_TEXT_STYLE(pTex, pTxsty("STEXT"))
            pTex.Height = SYS_D_TextH_SMc
            pTex.TextString = tText
            pTex.WidthFactor = 3 / 4

            pTex.Layer = tLayer 'Line Layer

            pBtr.AppendEntity(pTex)
            pTr.AddNewlyCreatedDBObject(pTex, True)

            pTr.Commit()
        End Using
    End Sub

    Sub Add_Text_M_MIDText(ByVal X As Decimal, ByVal Y As Decimal, ByVal tText As String)
        Dim pDoc As Document = acadApp.DocumentManager.MdiActiveDocument
        Dim pDb As Database = pDoc.Database

        Using pTr As Transaction = pDb.TransactionManager.StartTransaction()

            Dim pBt As BlockTable = pTr.GetObject(pDb.BlockTableId, OpenMode.ForRead)
            Dim pBtr As BlockTableRecord = pTr.GetObject(pBt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            Dim pTxsty As TextStyleTable = pTr.GetObject(pDb.TextStyleTableId, OpenMode.ForRead)


            Dim pTex As New DBText()
            pTex.SetDatabaseDefaults()
            pTex.HorizontalMode = TextHorizontalMode.TextCenter
            pTex.AlignmentPoint = New Point3d(X, Y, 0)
            Ve_Cot.mdl2.SET_TEXT_STYLE(pTex, pTxsty("STEXT"))
            ' Uses the medium height SYS_D_TextH_MIDc with baseline-centre justification, on
            ' LA_TEXT() in colour 60.
            pTex.Height = SYS_D_TextH_MIDc
            pTex.TextString = tText
            pTex.WidthFactor = 3 / 4

            pTex.Layer = LA_TEXT() 'Line Layer
            pTex.ColorIndex = 60
            pBtr.AppendEntity(pTex)
            pTr.AddNewlyCreatedDBObject(pTex, True)

            pTr.Commit()
        End Using

    End Sub

    Sub Add_Text_MC_MIDText_with_Layer(ByVal X As Decimal, ByVal Y As Decimal, ByVal tText As String, ByVal tLayer As String)
        Dim pDoc As Document = acadApp.DocumentManager.MdiActiveDocument
        Dim pDb As Database = pDoc.Database

        Using pTr As Transaction = pDb.TransactionManager.StartTransaction()

            Dim pBt As BlockTable = pTr.GetObject(pDb.BlockTableId, OpenMode.ForRead)
            Dim pBtr As BlockTableRecord = pTr.GetObject(pBt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            Dim pTxsty As TextStyleTable = pTr.GetObject(pDb.TextStyleTableId, OpenMode.ForRead)


            Dim pTex As New DBText()
            pTex.SetDatabaseDefaults()
            pTex.HorizontalMode = TextHorizontalMode.TextCenter
            ' Adding vertical Mid to horizontal Center puts the visual middle of the text on
            ' (X,Y), which keeps an axis label centred inside its circle.
            pTex.VerticalMode = TextVerticalMode.TextVerticalMid
            pTex.AlignmentPoint = New Point3d(X, Y, 0)
            Ve_Cot.mdl2.SET_TEXT_STYLE(pTex, pTxsty("STEXT"))
            pTex.Height = SYS_D_TextH_MIDc
            pTex.TextString = tText
            pTex.WidthFactor = 3 / 4

            pTex.Layer = tLayer
            pTex.ColorIndex = 60
            pBtr.AppendEntity(pTex)
            pTr.AddNewlyCreatedDBObject(pTex, True)

            pTr.Commit()
        End Using

    End Sub


    Sub Add_Text_L_BIGText_with_WF(ByVal X As Decimal, ByVal Y As Decimal, ByVal tText As String, ByVal WF As Decimal)
        Dim pDoc As Document = acadApp.DocumentManager.MdiActiveDocument
        Dim pDb As Database = pDoc.Database

        Using pTr As Transaction = pDb.TransactionManager.StartTransaction()

            Dim pBt As BlockTable = pTr.GetObject(pDb.BlockTableId, OpenMode.ForRead)
            Dim pBtr As BlockTableRecord = pTr.GetObject(pBt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            Dim pTxsty As TextStyleTable = pTr.GetObject(pDb.TextStyleTableId, OpenMode.ForRead)


            Dim pTex As New DBText()
            pTex.SetDatabaseDefaults()
            pTex.Position = New Point3d(X, Y, 0)
            Ve_Cot.mdl2.SET_TEXT_STYLE(pTex, pTxsty("STEXT"))
            ' Left-justified large text whose width factor is the caller's WF rather than the
            ' fixed 0.75.
            pTex.Height = SYS_D_TextH_BIGc
            pTex.TextString = tText
            pTex.WidthFactor = WF
            pTex.Layer = LA_TEXT() 'Line Layer
            pTex.ColorIndex = 60
            pBtr.AppendEntity(pTex)
            pTr.AddNewlyCreatedDBObject(pTex, True)

            pTr.Commit()
        End Using

    End Sub

    Sub Add_Text_M_BIGText(ByVal X As Decimal, ByVal Y As Decimal, ByVal tText As String)
        Dim pDoc As Document = acadApp.DocumentManager.MdiActiveDocument
        Dim pDb As Database = pDoc.Database

        Using pTr As Transaction = pDb.TransactionManager.StartTransaction()

            Dim pBt As BlockTable = pTr.GetObject(pDb.BlockTableId, OpenMode.ForRead)
            Dim pBtr As BlockTableRecord = pTr.GetObject(pBt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            Dim pTxsty As TextStyleTable = pTr.GetObject(pDb.TextStyleTableId, OpenMode.ForRead)


            Dim pTex As New DBText()
            pTex.SetDatabaseDefaults()
            pTex.HorizontalMode = TextHorizontalMode.TextCenter
            pTex.AlignmentPoint = New Point3d(X, Y, 0)
            Ve_Cot.mdl2.SET_TEXT_STYLE(pTex, pTxsty("STEXT"))
            ' Large text centred on its baseline at (X,Y).
            pTex.Height = SYS_D_TextH_BIGc
            pTex.TextString = tText
            pTex.WidthFactor = 3 / 4

            pTex.Layer = LA_TEXT() 'Line Layer
            pTex.ColorIndex = 60
            pBtr.AppendEntity(pTex)
            pTr.AddNewlyCreatedDBObject(pTex, True)

            pTr.Commit()
        End Using

    End Sub

    Sub Add_Text_M_BIGText_with_WF(ByVal X As Decimal, ByVal Y As Decimal, ByVal tText As String, ByVal WF As Decimal)
        Dim pDoc As Document = acadApp.DocumentManager.MdiActiveDocument
        Dim pDb As Database = pDoc.Database

        Using pTr As Transaction = pDb.TransactionManager.StartTransaction()

            Dim pBt As BlockTable = pTr.GetObject(pDb.BlockTableId, OpenMode.ForRead)
            Dim pBtr As BlockTableRecord = pTr.GetObject(pBt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            Dim pTxsty As TextStyleTable = pTr.GetObject(pDb.TextStyleTableId, OpenMode.ForRead)


            Dim pTex As New DBText()
            pTex.SetDatabaseDefaults()
            pTex.HorizontalMode = TextHorizontalMode.TextCenter
            pTex.AlignmentPoint = New Point3d(X, Y, 0)
            Ve_Cot.mdl2.SET_TEXT_STYLE(pTex, pTxsty("STEXT"))
            pTex.Height = SYS_D_TextH_BIGc
            pTex.TextString = tText
            ' Same as Add_Text_M_BIGText except the width factor comes from WF.
            pTex.WidthFactor = WF

            pTex.Layer = LA_TEXT() 'Line Layer
            pTex.ColorIndex = 60
            pBtr.AppendEntity(pTex)
            pTr.AddNewlyCreatedDBObject(pTex, True)

            pTr.Commit()
        End Using
    End Sub

    '-------------------------------------------------------------------------------------
    '__________________TEXT XOAY


    Sub Add_Text_M_BIGText_R90(ByVal X As Decimal, ByVal Y As Decimal, ByVal tText As String)
        Dim pDoc As Document = acadApp.DocumentManager.MdiActiveDocument
        Dim pDb As Database = pDoc.Database

        Using pTr As Transaction = pDb.TransactionManager.StartTransaction()

            Dim pBt As BlockTable = pTr.GetObject(pDb.BlockTableId, OpenMode.ForRead)
            Dim pBtr As BlockTableRecord = pTr.GetObject(pBt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            Dim pTxsty As TextStyleTable = pTr.GetObject(pDb.TextStyleTableId, OpenMode.ForRead)


            Dim pTex As New DBText()
            pTex.SetDatabaseDefaults()
            ' Large centred text turned a quarter turn to read bottom to top around (X,Y).
            pTex.Rotation = PI / 2
            pTex.HorizontalMode = TextHorizontalMode.TextCenter
            pTex.AlignmentPoint = New Point3d(X, Y, 0)
            Ve_Cot.mdl2.SET_TEXT_STYLE(pTex, pTxsty("STEXT"))
            pTex.Height = SYS_D_TextH_BIGc
            pTex.TextString = tText
            pTex.WidthFactor = 3 / 4

            pTex.Layer = LA_TEXT() 'Line Layer
            pTex.ColorIndex = 60
            pBtr.AppendEntity(pTex)
            pTr.AddNewlyCreatedDBObject(pTex, True)

            pTr.Commit()
        End Using

    End Sub

    '-------------------------------------------------------------------------------------
    '__________________TEXT SO THEP

    Sub Add_Text_ST(ByVal X As Decimal, ByVal Y As Decimal, ByVal tText As String)
        Dim pDoc As Document = acadApp.DocumentManager.MdiActiveDocument
        Dim pDb As Database = pDoc.Database

        Using pTr As Transaction = pDb.TransactionManager.StartTransaction()

            Dim pBt As BlockTable = pTr.GetObject(pDb.BlockTableId, OpenMode.ForRead)
            Dim pBtr As BlockTableRecord = pTr.GetObject(pBt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            Dim pTxsty As TextStyleTable = pTr.GetObject(pDb.TextStyleTableId, OpenMode.ForRead)


            Dim pTex As New DBText()
            pTex.SetDatabaseDefaults()
            pTex.HorizontalMode = TextHorizontalMode.TextCenter
            ' Middle-centre justification on the small height, so the number sits at the centre of
            ' the circle drawn by Add_Circle_ST at the same point; no colour override.
            pTex.VerticalMode = TextVerticalMode.TextVerticalMid
            pTex.AlignmentPoint = New Point3d(X, Y, 0)
            Ve_Cot.mdl2.SET_TEXT_STYLE(pTex, pTxsty("STEXT"))
            pTex.Height = SYS_D_TextH_SMc
            pTex.TextString = tText
            pTex.Layer = LA_TEXT()
            pTex.WidthFactor = 3 / 4

            pBtr.AppendEntity(pTex)
            pTr.AddNewlyCreatedDBObject(pTex, True)

            pTr.Commit()
        End Using

    End Sub


    '---------------------------------------------------
    ' TEXT SO THEP QUAY ----------------------------

    Sub Add_Text_ST_R90(ByVal X As Decimal, ByVal Y As Decimal, ByVal tText As String)
        Dim pDoc As Document = acadApp.DocumentManager.MdiActiveDocument
        Dim pDb As Database = pDoc.Database

        Using pTr As Transaction = pDb.TransactionManager.StartTransaction()

            Dim pBt As BlockTable = pTr.GetObject(pDb.BlockTableId, OpenMode.ForRead)
            Dim pBtr As BlockTableRecord = pTr.GetObject(pBt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            Dim pTxsty As TextStyleTable = pTr.GetObject(pDb.TextStyleTableId, OpenMode.ForRead)


            Dim pTex As New DBText()
            pTex.SetDatabaseDefaults()
            ' Same middle-centre placement as Add_Text_ST, rotated a quarter turn.
            pTex.Rotation = PI / 2
            pTex.HorizontalMode = TextHorizontalMode.TextCenter
            pTex.VerticalMode = TextVerticalMode.TextVerticalMid
            pTex.AlignmentPoint = New Point3d(X, Y, 0)
            Ve_Cot.mdl2.SET_TEXT_STYLE(pTex, pTxsty("STEXT"))
            pTex.Height = SYS_D_TextH_SMc
            pTex.TextString = tText
            pTex.Layer = LA_TEXT()
            pTex.WidthFactor = 3 / 4

            pBtr.AppendEntity(pTex)
            pTr.AddNewlyCreatedDBObject(pTex, True)

            pTr.Commit()
        End Using

    End Sub

    '--------------------------------------------------------------------------------------------------

    Sub Add_SoThepc(ByVal X, ByVal Y, ByVal SoThep)
        ' Circle first, then the number at the same centre; each is committed in its own
        ' transaction, and SoThep is passed on untyped into a String parameter.
        Call Add_Circle_ST(X, Y)
        Call Add_Text_ST(X, Y, SoThep)
    End Sub
    Sub Add_SoThepc_R90(ByVal X, ByVal Y, ByVal SoThep)
        ' The circle is unchanged, so only the number inside is rotated.
        Call Add_Circle_ST(X, Y)
        Call Add_Text_ST_R90(X, Y, SoThep)
    End Sub


    Sub Add_Axis_Bubble_X(ByVal X As Decimal, ByVal Y As Decimal, ByVal tGrid_Info As DATA_GRID_LINE_INFO, ByVal Have_Leg As Boolean)
        ' A blank or all-space label draws nothing at all, not even the circle or leg.
        If tGrid_Info.A_Label.Trim() = "" Then Exit Sub
        ' The circle radius is the medium text height, and the trimmed label is middle-centred on
        ' the same point.
        Add_Circle(X, Y, SYS_D_TextH_MIDc, LA_KHAC())
        Add_Text_MC_MIDText_with_Layer(X, Y, tGrid_Info.A_Label.Trim(), LA_TEXT())
        ' The leg starts at the top of the circle and rises 0.64 times the small height: with
        ' medium 400 and small 250 it runs from Y+400 to Y+560.
        If Have_Leg Then Add_Linec(X, Y + SYS_D_TextH_MIDc, X, Y + SYS_D_TextH_MIDc + 0.64 * SYS_D_TextH_SMc, LA_KHAC())
    End Sub

    Sub Add_Axis_Bubble_Y(ByVal X As Decimal, ByVal Y As Decimal, ByVal tGrid_Info As DATA_GRID_LINE_INFO, ByVal Have_Leg As Boolean)
        If tGrid_Info.A_Label.Trim() = "" Then Exit Sub
        Add_Circle(X, Y, SYS_D_TextH_MIDc, LA_KHAC())
        Add_Text_MC_MIDText_with_Layer(X, Y, tGrid_Info.A_Label.Trim(), LA_TEXT())
        ' Here the leg leaves the circle's left edge and runs leftward: with the same sizes it
        ' spans X-400 to X-560.
        If Have_Leg Then Add_Linec(X - SYS_D_TextH_MIDc, Y, X - SYS_D_TextH_MIDc - 0.64 * SYS_D_TextH_SMc, Y, LA_KHAC())
    End Sub


    '----------------------------------------------------------


    Sub Add_CosCDc_Symbol(ByVal X As Decimal, ByVal Y As Decimal)
        Dim pDoc As Document = acadApp.DocumentManager.MdiActiveDocument
        Dim pDb As Database = pDoc.Database

        Using pTr As Transaction = pDb.TransactionManager.StartTransaction()

            ' "BLOCK.COS" is inserted and kept as a block reference, not exploded, on layer
            ' LA_KHAC().
            Dim pBt As BlockTable = pTr.GetObject(pDb.BlockTableId, OpenMode.ForWrite)
            Dim pBtr As BlockTableRecord = pTr.GetObject(pBt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

            Dim pBTRef As ObjectId = pBt("BLOCK.COS")
            Dim pBlRef As New BlockReference(New Point3d(X, Y, 0), pBTRef)
            pBlRef.Layer = LA_KHAC()

            pBtr.AppendEntity(pBlRef)

            pTr.AddNewlyCreatedDBObject(pBlRef, True)
            pTr.Commit()
        End Using
    End Sub

    Sub Add_CosCDc_Symbol_IN(ByVal X As Decimal, ByVal Y As Decimal)
        Dim pDoc As Document = acadApp.DocumentManager.MdiActiveDocument
        Dim pDb As Database = pDoc.Database

        Using pTr As Transaction = pDb.TransactionManager.StartTransaction()

            Dim pBt As BlockTable = pTr.GetObject(pDb.BlockTableId, OpenMode.ForWrite)
            Dim pBtr As BlockTableRecord = pTr.GetObject(pBt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

            ' Same pattern with the "BLOCK.COSMI" block, used by the downward marker.
            Dim pBTRef As ObjectId = pBt("BLOCK.COSMI")
            Dim pBlRef As New BlockReference(New Point3d(X, Y, 0), pBTRef)
            pBlRef.Layer = LA_KHAC()

            pBtr.AppendEntity(pBlRef)

            pTr.AddNewlyCreatedDBObject(pBlRef, True)
            pTr.Commit()
        End Using


    End Sub

    Sub Add_CosCDc(ByVal X As Decimal, ByVal Y As Decimal, ByVal EL_Array As ArrayList)

        ' Builds an upward elevation marker: symbol, vertical stem, horizontal rule, then one
        ' right-aligned label per list entry.
        Add_CosCDc_Symbol(X, Y)

        ' The stem grows 100 per extra elevation: three entries give a stem from Y to Y+450; an
        ' empty list gives Y+150 and no labels.
        Add_Linec(X + 87.5, Y, X + 87.5, Y + 250 + (EL_Array.Count - 1) * 100, LA_KHAC())
        ' The rule runs from X+12.5 to X+362.5 at Y+115, and its right end is the right edge of
        ' every label.
        Add_Linec(X + 87.5 - 75, Y + 115, X + 87.5 - 75 + 350, Y + 115, LA_KHAC())

        Dim i As Integer
        Dim tEL As Decimal
        Dim tEL_Str As String

        ' The loop counter is one-based while the list is zero-based, hence the i - 1 index.
        For i = 1 To EL_Array.Count
            ' Each entry is converted to Decimal; a non-numeric entry throws.
            tEL = EL_Array(i - 1)
            ' Math.Round on a Decimal uses banker's rounding, so 1.2345 becomes 1.234; Trim strips
            ' the space Str puts before non-negative numbers.
            tEL_Str = Str(Math.Round(tEL, 3)).Trim()
            If tEL >= 0 Then
                ' Values of 1 or more get a plus sign; below 1 a plus sign is added only when the
                ' text starts with ".", so ".5" becomes "+0.5" while zero stays "0".
                If tEL >= 1 Then
                    tEL_Str = "+" & tEL_Str
                Else
                    If Microsoft.VisualBasic.Left(tEL_Str, 1) = "." Then tEL_Str = "+0" & tEL_Str
                End If
                ' Padding to three decimals: "+0.5" gains "00" to "+0.500", "+1.25" gains "0" to
                ' "+1.250", and "+3" has no dot four from the end, so it becomes "+3.000"; zero
                ' ends as "0.000".
                If Microsoft.VisualBasic.Left(Microsoft.VisualBasic.Right(tEL_Str, 2), 1) = "." Then tEL_Str = tEL_Str & "00"
                If Microsoft.VisualBasic.Left(Microsoft.VisualBasic.Right(tEL_Str, 3), 1) = "." Then tEL_Str = tEL_Str & "0"
                If Microsoft.VisualBasic.Left(Microsoft.VisualBasic.Right(tEL_Str, 4), 1) <> "." Then tEL_Str = tEL_Str & ".000"
            Else

                ' Between -1 and 0 the missing zero is restored: "-.25" drops its first character
                ' and gains "-0" to give "-0.25", then padding yields "-0.250"; -1.5 becomes
                ' "-1.500".
                If tEL > -1 Then
                    If Microsoft.VisualBasic.Left(tEL_Str, 2) = "-." Then tEL_Str = "-0" & Microsoft.VisualBasic.Right(tEL_Str, Microsoft.VisualBasic.Len(tEL_Str) - 1)
                End If

                If Microsoft.VisualBasic.Left(Microsoft.VisualBasic.Right(tEL_Str, 2), 1) = "." Then tEL_Str = tEL_Str & "00"
                If Microsoft.VisualBasic.Left(Microsoft.VisualBasic.Right(tEL_Str, 3), 1) = "." Then tEL_Str = tEL_Str & "0"
                If Microsoft.VisualBasic.Left(Microsoft.VisualBasic.Right(tEL_Str, 4), 1) <> "." Then tEL_Str = tEL_Str & ".000"
            End If

            ' Labels end at X+362.5, start 20 above the rule and step up 100 per entry, so the
            ' first entry is lowest: three entries sit at Y+135, Y+235 and Y+335.
            Add_Text_R_SMText_with_Layer(X + 87.5 - 75 + 350, Y + 115 + 20 + 100 * (i - 1), tEL_Str, LA_KHAC())
        Next
    End Sub

    Sub Add_CosCDc_IN(ByVal X As Decimal, ByVal Y As Decimal, ByVal EL_Array As ArrayList)

        ' The downward mirror of Add_CosCDc, using the "BLOCK.COSMI" symbol and a stem and rows
        ' that run below Y.
        Add_CosCDc_Symbol_IN(X, Y)

        ' The stem extends 100 further down per extra entry: three entries give a stem from Y down
        ' to Y-425, with the rule at Y-100.
        Add_Linec(X + 87.5, Y, X + 87.5, Y - 225 - (EL_Array.Count - 1) * 100, LA_KHAC())
        Add_Linec(X + 87.5 - 75, Y - 100, X + 87.5 - 75 + 350, Y - 100, LA_KHAC())

        Dim i As Integer
        Dim tEL As Decimal
        Dim tEL_Str As String

        For i = 1 To EL_Array.Count
            tEL = EL_Array(i - 1)
            ' Rounding and formatting match Add_CosCDc exactly, so the same label strings are
            ' produced.
            tEL_Str = Str(Math.Round(tEL, 3)).Trim()
            If tEL >= 0 Then
                If tEL >= 1 Then
                    tEL_Str = "+" & tEL_Str
                Else
                    If Microsoft.VisualBasic.Left(tEL_Str, 1) = "." Then tEL_Str = "+0" & tEL_Str
                End If
                If Microsoft.VisualBasic.Left(Microsoft.VisualBasic.Right(tEL_Str, 2), 1) = "." Then tEL_Str = tEL_Str & "00"
                If Microsoft.VisualBasic.Left(Microsoft.VisualBasic.Right(tEL_Str, 3), 1) = "." Then tEL_Str = tEL_Str & "0"
                If Microsoft.VisualBasic.Left(Microsoft.VisualBasic.Right(tEL_Str, 4), 1) <> "." Then tEL_Str = tEL_Str & ".000"
            Else

                If tEL > -1 Then
                    If Microsoft.VisualBasic.Left(tEL_Str, 2) = "-." Then tEL_Str = "-0" & Microsoft.VisualBasic.Right(tEL_Str, Microsoft.VisualBasic.Len(tEL_Str) - 1)
                End If

                If Microsoft.VisualBasic.Left(Microsoft.VisualBasic.Right(tEL_Str, 2), 1) = "." Then tEL_Str = tEL_Str & "00"
                If Microsoft.VisualBasic.Left(Microsoft.VisualBasic.Right(tEL_Str, 3), 1) = "." Then tEL_Str = tEL_Str & "0"
                If Microsoft.VisualBasic.Left(Microsoft.VisualBasic.Right(tEL_Str, 4), 1) <> "." Then tEL_Str = tEL_Str & ".000"
            End If

            ' Rows count back from the last entry, which sits nearest the rule at Y-200; with
            ' three entries, i=1 is at Y-400, i=2 at Y-300 and i=3 at Y-200, so the list still
            ' reads bottom to top.
            Add_Text_R_SMText_with_Layer(X + 87.5 - 75 + 350, Y - 200 - 100 * (EL_Array.Count - i), tEL_Str, LA_KHAC())
        Next
    End Sub




End Module
