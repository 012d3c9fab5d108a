' Draws a structural grid in AutoCAD model space from two lists of offsets measured from a base
' point: dashed horizontal axis lines at each Y offset and vertical ones at each X offset. For
' every axis it adds chain dimensions between neighbouring axes, an overall dimension on both
' sides, a bubble block exploded at each end, and a label, using letters for horizontal axes and
' numbers for vertical ones. Each drawing helper opens and commits its own transaction, so every
' entity is committed on its own. Insert_Block1 finds blocks by name, so NewProject must first
' copy the block definition from the template drawing into the current one.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput

Namespace Mat_Bang_Dam
    Module DrawGrids2
        ''' <summary>
        ''' Adds the number to the code of "A" (65) or "a" (97), so 0 gives "A" and 2 gives "C".
        ''' Only 0 to 25 map onto the letters A to Z.
        ''' </summary>
        Public Function ToABC(ByVal number As Integer, Optional ByVal isCaps As Boolean = True) As String
            Return ChrW((If(isCaps, 65, 97) + number)).ToString()
        End Function

        ''' <summary>
        ''' Liv_X holds the X offsets of the vertical axes and Liv_Y the Y offsets of the horizontal
        ''' axes, both relative to pt. The overall dimensions run from offset 0 to the largest
        ''' value, and chain dimensions join each item to the next, so the lists are expected to be
        ''' ascending and to start at 0.
        ''' </summary>
        Public Sub Drawwing_Axis(pt As Point3d, Liv_X As List(Of Double), Liv_Y As List(Of Double))
            ' Any runtime error moves on to the next statement. If a list is empty, Max fails and
            ' leaves its length at 0, and the loop over that list runs zero times.
            On Error Resume Next
            Dim ChieuDaiY As Integer
            Dim ChieuDaiX As Integer
            Dim ChieuRongY As Integer
            Dim ChieuRongX As Integer

            Dim MinY, MaxY As Decimal


            ' The largest X offset sets the length of the horizontal lines, and the largest Y
            ' offset sets the height of the vertical lines. ChieuDaiY therefore measures along X,
            ' despite its name.
            ChieuDaiY = CInt(Liv_X.Max)
            ChieuRongX = CInt(Liv_Y.Max)

            Dim cdo, crong1, crong2, crong3 As Integer
            ' cdo is how far each axis line runs past the outermost crossing axis. Chain
            ' dimensions measure points at crong1 and place their dimension line at crong2, while
            ' overall dimensions and bubbles sit at crong3. With pt at the origin, the left chain
            ' line falls at X -1800 and the overall line at -2600.
            cdo = 700 'do dai duong truc
            crong1 = 1000 ' chieu rong duong truc
            crong2 = 800 + crong1
            crong3 = 1600 + crong1

            For k As Integer = 0 To Liv_Y.Count - 1
                ChieuRongY = CInt(Liv_Y(k))
                AddlineNetDut(CInt(pt.X - cdo), CInt(pt.Y + ChieuRongY), CInt(pt.X + ChieuDaiY + cdo), CInt(pt.Y + ChieuRongY), "LA.TRUC", 30)
                'layer x30 = lays
                If k <= Liv_Y.Count - 2 Then
                    ' Only items up to Count-2 have a next item. For example, Liv_Y {0, 6000,
                    ' 10500} gives the segments 0–6000 and 6000–10500.
                    MinY = Liv_Y(k)
                    MaxY = Liv_Y(k + 1)
                    ' For a 90-degree rotated dimension only the X of the dimension-line point
                    ' places the line, so its Y is just pt.Y. The next call mirrors this dimension
                    ' on the right side of the grid.
                    AddDim_MB(CInt(pt.X - crong1), CInt(pt.Y + CDbl(MinY)), CInt(pt.X - crong1), CInt(pt.Y + CDbl(MaxY)), CInt(pt.X - crong2), CInt(pt.Y + 0), 90)
                    AddDim_MB(CInt(pt.X + crong1 + ChieuDaiY), CInt(pt.Y + CDbl(MinY)), CInt(pt.X + crong1 + ChieuDaiY), CInt(pt.Y + CDbl(MaxY)), CInt(pt.X + crong2 + ChieuDaiY), CInt(pt.Y + 0), 90)
                End If

                ' Runs on every pass, re-reading the template and replacing the TX2 definition
                ' each time. The block must exist in the current drawing before Insert_Block1
                ' looks it up by name.
                NewProject("TX2", "Data\Template.dwg")
                'mt1
                Insert_Block1(0 - crong3 - 980, ChieuRongY, "TX2", CInt(pt.X), CInt(pt.Y))

                'mt2
                Insert_Block1(crong3 + ChieuDaiY, ChieuRongY, "TX2", CInt(pt.X), CInt(pt.Y))

                ' The first horizontal axis (k = 0) is labelled A.
                Dim toAbc1 As String = ToABC(k)
                ' The left label sits at pt.X - 2600 - 490 = pt.X - 3090, and the right one at
                ' pt.X + max X + 3090. The bubbles were inserted at pt.X - 3580 and pt.X + max X +
                ' 2600.
                AddtextMidCenter(CInt(pt.X - crong3 - 570 - 100 + 180), CInt(pt.Y + ChieuRongY), 300, toAbc1, "LA.TEXT", 0.7)
                AddtextMidCenter(CInt(pt.X + crong3 + 410 + ChieuDaiY - 100 + 180), CInt(pt.Y + ChieuRongY), 300, toAbc1, "LA.TEXT", 0.7)
            Next

            ' The overall height dimension runs from pt.Y to the largest Y offset. Its line sits
            ' at 2600 from the grid, outside the chain dimensions at 1800.
            AddDim_MB(CInt(pt.X - crong1), CInt(pt.Y), CInt(pt.X - crong1), CInt(pt.Y + ChieuRongX), CInt(pt.X - crong3), CInt(pt.Y + 0), 90)
            AddDim_MB(CInt(pt.X + crong1 + ChieuDaiY), CInt(pt.Y), CInt(pt.X + crong1 + ChieuDaiY), CInt(pt.Y + ChieuRongX), CInt(pt.X + crong3 + ChieuDaiY), CInt(pt.Y + 0), 90)

            '================================================================
            crong1 = 1000 ' chieu rong duong truc
            crong2 = 800 + crong1
            crong3 = 1600 + crong1

            For k As Integer = 0 To Liv_X.Count - 1
                ChieuDaiX = CInt(Liv_X(k))
                AddlineNetDut(CInt(pt.X + ChieuDaiX), CInt(pt.Y - cdo), CInt(pt.X + ChieuDaiX), CInt(pt.Y + ChieuRongX + cdo), "LA.TRUC", 30)
                If k <= Liv_X.Count - 2 Then
                    MinY = Liv_X(k)
                    MaxY = Liv_X(k + 1)
                    ' Rotation 0 makes these horizontal dimensions. They measure at 1000 below the
                    ' grid and at 1000 above the top axis, with their dimension lines at 1800.
                    AddDim_MB(CInt(pt.X + CDbl(MinY)), CInt(pt.Y - crong1), CInt(pt.X + CDbl(MaxY)), CInt(pt.Y - crong1), CInt(pt.X + 0), CInt(pt.Y - crong2), 0)
                    AddDim_MB(CInt(pt.X + CDbl(MinY)), CInt(pt.Y + ChieuRongX + crong1), CInt(pt.X + CDbl(MaxY)), CInt(pt.Y + ChieuRongX + crong1), CInt(pt.X + 0), CInt(pt.Y + ChieuRongX + crong2), 0)
                End If

                ' Same as the TX2 step: the TY2 definition is re-copied before each pair of
                ' insertions. The bubbles go at pt.Y - 2600 and at the top plus 3580.
                NewProject("TY2", "Data\Template.dwg")
                'mt1
                Insert_Block1(ChieuDaiX, 0 - crong3, "TY2", CInt(pt.X), CInt(pt.Y))

                'mt2
                Insert_Block1(ChieuDaiX, 980 + ChieuRongX + crong3, "TY2", CInt(pt.X), CInt(pt.Y))

                Dim soThuTu As String
                ' Vertical axes are numbered from 1.
                soThuTu = (k + 1).ToString()
                ' Places the label at pt.Y - 3090 below, and at the top plus 3090 above.
                AddtextMidCenter(CInt(pt.X + ChieuDaiX), CInt(pt.Y - crong3 - 610 + 120), 300, soThuTu, "LA.TEXT", 0.7)
                AddtextMidCenter(CInt(pt.X + ChieuDaiX), CInt(pt.Y + 310 + ChieuRongX + crong3 + 180), 300, soThuTu, "LA.TEXT", 0.7)

            Next
            ' The overall width dimension spans from pt.X to the largest X offset.
            AddDim_MB(CInt(pt.X), CInt(pt.Y - crong1), CInt(pt.X + ChieuDaiY), CInt(pt.Y - crong1), CInt(pt.X), CInt(pt.Y - crong3), 0)
            AddDim_MB(CInt(pt.X), CInt(pt.Y + ChieuRongX + crong1), CInt(pt.X + ChieuDaiY), CInt(pt.Y + ChieuRongX + crong1), CInt(pt.X), CInt(pt.Y + ChieuRongX + crong3), 0)
        End Sub

        ''' <summary>
        ''' Builds a rotated dimension between (x1,y1) and (x2,y2), with the dimension line through
        ''' (kcX,kcY). Goc is in degrees and is converted to radians.
        ''' </summary>
        Public Sub AddDim_MB(ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer, ByVal kcX As Integer, ByVal kcY As Integer, ByVal Goc As Integer)
            Try
                Dim acDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
                Dim acCurDb As Database = acDoc.Database
                Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
                    Dim acBlkTbl As BlockTable = DirectCast(acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead), BlockTable)
                    Dim acBlkTblRec As BlockTableRecord = DirectCast(acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)
                    Dim acDimStyleTbl As DimStyleTable = DirectCast(acTrans.GetObject(acCurDb.DimStyleTableId, OpenMode.ForRead), DimStyleTable)
                    Dim entDimRotated As New RotatedDimension
                    entDimRotated.SetDatabaseDefaults()
                    entDimRotated.XLine1Point = New Point3d(x1, y1, 0)
                    entDimRotated.XLine2Point = New Point3d(x2, y2, 0)
                    entDimRotated.DimLinePoint = New Point3d(kcX, kcY, 0)
                    entDimRotated.Rotation = (Math.PI / 180) * Goc
                    entDimRotated.DimensionStyle = acCurDb.Dimstyle
                    ' This overrides the style set on the previous line. If no style named
                    ' DIM_MB100 exists, the table indexer throws, the catch shows a message, and
                    ' nothing is committed.
                    entDimRotated.DimensionStyle = acDimStyleTbl("DIM_MB100")
                    entDimRotated.Layer = "LA.DIM"
                    acBlkTblRec.AppendEntity(entDimRotated)
                    acTrans.AddNewlyCreatedDBObject(entDimRotated, True)
                    acTrans.Commit()
                End Using
            Catch ex As System.Exception
                MsgBox("Err Dim", MsgBoxStyle.Exclamation, "Thông báo!")
            End Try
        End Sub


        ''' <summary>
        ''' Works on the working database rather than the active document. Any exception is
        ''' swallowed, so a failed label simply does not appear.
        ''' </summary>
        Public Sub AddtextMidCenter(ByVal x1 As Integer, ByVal y1 As Integer, ByVal Height As Integer, ByVal NameText As String, ByVal LayerStyle As String, ByVal WidthF As Double)
            Try
                Using acTrans As Transaction = Autodesk.AutoCAD.DatabaseServices.HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction()
                    Dim acBlkTbl As BlockTable = DirectCast(acTrans.GetObject(Autodesk.AutoCAD.DatabaseServices.HostApplicationServices.WorkingDatabase.BlockTableId, OpenMode.ForRead), BlockTable)
                    Dim acBlkTblRec As BlockTableRecord = DirectCast(acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)
                    Dim acTextSty As TextStyleTable = DirectCast(acTrans.GetObject(Autodesk.AutoCAD.DatabaseServices.HostApplicationServices.WorkingDatabase.TextStyleTableId, OpenMode.ForRead), TextStyleTable)
                    Dim acText As New DBText
                    acText.SetDatabaseDefaults()
                    acText.Position = New Point3d(x1, y1, 0)
                    mdl2.SET_TEXT_STYLEc(acText, acTextSty("S.STEXT"))
                    acText.Height = Height
                    acText.TextString = NameText
                    acText.Layer = LayerStyle
                    acText.WidthFactor = WidthF
                    acText.HorizontalMode = TextHorizontalMode.TextCenter
                    acText.VerticalMode = TextVerticalMode.TextVerticalMid
                    ' Non-left-justified DBText is placed by AlignmentPoint, so the centre point
                    ' is given here as well as in Position.
                    acText.AlignmentPoint = New Point3d(x1, y1, 0)
                    acBlkTblRec.AppendEntity(acText)
                    acTrans.AddNewlyCreatedDBObject(acText, True)
                    acTrans.Commit()
                End Using
            Catch ex As System.Exception

            End Try
        End Sub

        ''' <summary>
        ''' Has no Try block, so errors pass to the caller. In Drawwing_Axis these are skipped by On
        ''' Error Resume Next.
        ''' </summary>
        Private Sub AddlineNetDut(ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer, ByVal lays As String, ByVal LtypeScale As Integer)
            Using acTrans As Transaction = Autodesk.AutoCAD.DatabaseServices.HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction()
                Dim acBlkTbl As BlockTable = DirectCast(acTrans.GetObject(Autodesk.AutoCAD.DatabaseServices.HostApplicationServices.WorkingDatabase.BlockTableId, OpenMode.ForRead), BlockTable)
                Dim acBlkTblRec As BlockTableRecord = DirectCast(acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)
                Dim PolyDau As New Line(New Point3d(x1, y1, 0), New Point3d(x2, y2, 0))
                PolyDau.SetDatabaseDefaults()
                PolyDau.Layer = lays
                PolyDau.LinetypeScale = LtypeScale
                acBlkTblRec.AppendEntity(PolyDau)
                acTrans.AddNewlyCreatedDBObject(PolyDau, True)
                ' Xdata is attached only after the line has been appended and added to the
                ' transaction.
                Xdatas.AddXdata(PolyDau, "MIVELIA.MBD.GRI", New Object() {"MIVELIA.MBD.GRI"})
                acTrans.Commit()
            End Using
        End Sub
        ''' <summary>
        ''' Reads the template drawing into a side database with no document, collects the block
        ''' records whose name matches, and clones them into the current block table. Replace
        ''' overwrites an existing definition of the same name. If no record matches, nothing is
        ''' copied, and the later insertion fails quietly.
        ''' </summary>
        Public Sub NewProject(ByVal NameBlock As String, ByVal NameFile As String)
            Try
                Dim aco As DocumentCollection = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager
                Dim ed As Editor = aco.MdiActiveDocument.Editor
                Dim db As Database = aco.MdiActiveDocument.Database
                Using db1 As New Database(False, True)
                Dim ThisAssembly As Reflection.Assembly = Reflection.Assembly.GetExecutingAssembly
                Dim ThisAssemblyPath As String = System.IO.Directory.GetParent(ThisAssembly.Location).ToString
                ' Makes sure the folder path ends with a backslash before the relative file name
                ' is appended.
                If Not Right(ThisAssemblyPath, 1) = "\" Then ThisAssemblyPath = ThisAssemblyPath & "\"
                Dim filename As String
                filename = ThisAssemblyPath + NameFile
                ' A missing template ends the method silently, and the block stays unavailable.
                If System.IO.File.Exists(filename) = False Then Exit Sub
                db1.ReadDwgFile(filename, System.IO.FileShare.Read, True, "")
                Dim idc As ObjectIdCollection = New ObjectIdCollection
                ' This transaction is used only to read names. The collected ObjectIds stay usable
                ' for the clone after it ends.
                Using tr As Transaction = db1.TransactionManager.StartTransaction()
                    Dim bt As BlockTable = CType(tr.GetObject(db1.BlockTableId, OpenMode.ForRead, False), BlockTable)
                    For Each btrId As ObjectId In bt
                        Dim btr As BlockTableRecord = DirectCast(tr.GetObject(btrId, OpenMode.ForRead, False), BlockTableRecord)
                        If btr.Name = NameBlock Then
                            idc.Add(btrId)
                        End If
                    Next
                End Using
                Dim mapping As IdMapping = New IdMapping
                db1.WblockCloneObjects(idc, db.BlockTableId, mapping, DuplicateRecordCloning.Replace, False)
                End Using
            Catch ex As System.Exception
                MsgBox("Err thư viện", MsgBoxStyle.Exclamation, "Thông báo!")
            End Try
        End Sub

        ''' <summary>
        ''' (x1,y1) is an offset from the base point (x0,y0). For example, x1 = -3580 and y1 = 6000
        ''' with a base of (0,0) inserts at (-3580, 6000). The reference is exploded into model
        ''' space and then erased, so only its loose entities remain. An unknown block name throws
        ''' at the lookup, and the error is swallowed.
        ''' </summary>
        Public Sub Insert_Block1(ByVal x1 As Integer, ByVal y1 As Integer, ByVal Block_Name As String, ByVal x0 As Integer, ByVal y0 As Integer)
            Try
                Dim acDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
                Dim acCurDb As Database = acDoc.Database
                Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
                    Dim acBlkTbl As BlockTable = DirectCast(acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead), BlockTable)
                    Dim acBlkTblRec As BlockTableRecord = DirectCast(acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)
                    Dim idBtr As ObjectId = acBlkTbl(Block_Name)
                    Dim acBlRf As New BlockReference(New Point3d(x1 + x0, y1 + y0, 0), idBtr)
                    acBlkTblRec.AppendEntity(acBlRf)
                    acTrans.AddNewlyCreatedDBObject(acBlRf, True)
                    acBlRf.ExplodeToOwnerSpace()
                    acBlRf.Erase()
                    acTrans.Commit()
                End Using
            Catch ex As System.Exception
            End Try
        End Sub

    End Module
End Namespace
