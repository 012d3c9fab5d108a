' Helpers that write into the active drawing. They copy a named block definition from
' Data\Template.dwg beside the running assembly, insert a block into model space as loose exploded
' entities, make a named dimension style and text style current, and add rotated single-line text.
' Each helper opens its own transaction on the active document's database and commits it before
' returning. KhoiTao must run for a block name before Insert_Blog, since Insert_Blog only looks
' the name up in the active drawing's block table. The public fields are module-level state shared
' across the project.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports System.Reflection

Module mdl_steel


    Public Ten_Cau_Kien As String
    Public SoHieuU As Decimal
    Public QuyCachH As String
    Public TrongLuongMM As Decimal
    Public ChieuDaiThanhH As Decimal
    Public SoLuongThanhH As Decimal
    Public SoLuongCauKienN As Decimal
    Public TongChieuDaiI As Decimal
    Public TrongLuongCKK As Decimal
    Public DienTichH As Decimal
    Public dayY As Decimal

    Public Sub KhoiTao(ByVal TenBlock As String)
        '        On Error Resume Next
        Dim acDocMgr As DocumentCollection = Application.DocumentManager
        Dim acDoc As Document = acDocMgr.MdiActiveDocument
        Dim acEd As Editor = acDoc.Editor
        Dim acCurDb As Database = acDoc.Database
        ' Database(False, True) creates an empty database with no document attached, which is what
        ' ReadDwgFile expects, and the Using block disposes it on every exit, including the early
        ' Exit Sub below.
        Using acDb As New Database(False, True)
        'Kiểm tra file bản vẻ có tồn tại hay không?
        Dim AssemblyName As String = Assembly.GetExecutingAssembly().Location
        Dim sPath As String = IO.Directory.GetParent(AssemblyName).ToString()
        ' GetParent usually returns the folder without a trailing backslash, so one is added
        ' before Data\Template.dwg is appended.
        If Microsoft.VisualBasic.Right(sPath, 1) <> "\" Then sPath = sPath + "\"
        Dim sfile As String = sPath & "Data\Template.dwg"
        ' A missing template ends the call silently with nothing copied, so a later Insert_Blog
        ' for that name finds it only if the drawing already holds it.
        If IO.File.Exists(sfile) = False Then
            Exit Sub
        End If
        acDb.ReadDwgFile(sfile, IO.FileShare.Read, True, "")

        'tạo một đối tượng chứa các Block sẽ được sao chép từ bản vẻ trống vào bản vẻ chứa các đối tượng 
        Dim acBlkDefIds As New ObjectIdCollection
        Using acTrans As Transaction = acDb.TransactionManager.StartTransaction
            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans.GetObject(acDb.BlockTableId, OpenMode.ForRead)
            ' Every record is opened and its name is compared with TenBlock; if none matches, the
            ' id collection stays empty and the clone below copies nothing.
            For Each acBlkTblId As ObjectId In acBlkTbl
                Dim acBlkTblRcd As BlockTableRecord
                acBlkTblRcd = acTrans.GetObject(acBlkTblId, OpenMode.ForRead)
                If acBlkTblRcd.Name = TenBlock Then
                    acBlkDefIds.Add(acBlkTblId)
                End If
            Next
        End Using

        Dim acIdMap As New IdMapping
        ' DuplicateRecordCloning.Replace overwrites a definition of the same name already in the
        ' active drawing, so calling this repeatedly for one name re-copies the template version
        ' each time.
        acDb.WblockCloneObjects(acBlkDefIds, acCurDb.BlockTableId, acIdMap, DuplicateRecordCloning.Replace, False)
        End Using

    End Sub

    Public Sub Insert_Blog(ByVal insPoint As Point3d, ByVal Ten_Block As String)
        Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)

            Dim acBlkTblRec As BlockTableRecord
            acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            ' The block table indexer needs Ten_Block to be defined in the active drawing already,
            ' which is what KhoiTao arranges.
            Dim StrBlock_id As ObjectId = acBlkTbl(Ten_Block)
            Dim acBlkRef As New BlockReference(insPoint, StrBlock_id)
            acBlkTblRec.AppendEntity(acBlkRef)
            acTrans.AddNewlyCreatedDBObject(acBlkRef, True)
            ' Exploding copies the block's entities into model space at insPoint, and erasing the
            ' reference afterwards leaves only those loose entities rather than a block instance.
            acBlkRef.ExplodeToOwnerSpace()
            acBlkRef.Erase()
            acTrans.Commit()
        End Using
    End Sub

    Public Sub Set_DT_Style(ByVal DimStyle_Name As String, ByVal TextStyle_Name As String)
        Try
            Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
            Dim acCurDb As Database = acDoc.Database

            Dim sDimStyleName As String = DimStyle_Name
            Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
                Dim acDimStyleTbl As DimStyleTable
                Dim acDimStyleRecOld As DimStyleTableRecord

                acDimStyleTbl = acTrans.GetObject(acCurDb.DimStyleTableId, OpenMode.ForRead)

                acDimStyleRecOld = New DimStyleTableRecord
                acDimStyleRecOld.Name = sDimStyleName
                ' The named style is fetched from the table and opened for write; a name not in
                ' the table raises an exception, which the Catch turns into a message box.
                acDimStyleRecOld = acTrans.GetObject(acDimStyleTbl(sDimStyleName), OpenMode.ForWrite)
                acCurDb.Dimstyle = acDimStyleTbl(sDimStyleName)
                acCurDb.Dimstyle = acDimStyleRecOld.ObjectId
                ' Setting Dimstyle only marks the style as current, while SetDimstyleData also
                ' copies its settings into the database's current dimension variables.
                acCurDb.SetDimstyleData(acDimStyleRecOld)
                acTrans.Commit()
                Dim tenTextStyleCurrent As String = Application.GetSystemVariable("TextStyle")
                'Set TextStyle
                Application.SetSystemVariable("TextStyle", TextStyle_Name)
            End Using
        Catch ex As System.Exception
            MsgBox("Set DimStyle, TextStyle Err", vbExclamation, "Thông báo!")
        End Try

    End Sub


    Sub AddtextRo(ByVal x1 As Integer, ByVal y1 As Integer, ByVal Height As Integer, ByVal NameText As String, ByVal LayerStyle As String, ByVal WidthF As Double, ByVal Ro As Integer)
        '        On Error Resume Next
        Dim acCurDb As Database = Application.DocumentManager.MdiActiveDocument.Database
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            ' Open the Block table for read
            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)

            ' Open the Block table record Model space for write
            Dim acBlkTblRcd As BlockTableRecord
            acBlkTblRcd = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            Dim acText As New DBText
            ' Defaults are applied first so that the position, height, layer and width factor set
            ' next override them.
            acText.SetDatabaseDefaults()
            acText.Position = New Point3d(x1, y1, 0)
            acText.Height = Height
            acText.TextString = NameText
            acText.Layer = LayerStyle
            acText.WidthFactor = WidthF
            ' Ro is in degrees and is converted to radians, so Ro = 90 gives π/2, about 1.5708.
            acText.Rotation = Ro * Math.PI / 180
            acBlkTblRcd.AppendEntity(acText)
            acTrans.AddNewlyCreatedDBObject(acText, True)
            acTrans.Commit()
        End Using
    End Sub
End Module
