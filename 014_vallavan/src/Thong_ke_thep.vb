Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports System.Reflection
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.ApplicationServices

Public Class Thong_ke_thep

    <CommandMethod("BTK_VALLAVAN")> _
    Public Sub CHENBANGTHONGKE()
        Dim ptRet As Point3d = Point3d.Origin
        ' If the pick is cancelled, the command stops without placing the table.
        If ManagedInput.GetPoint(Point3d.Origin, ptRet, "Chọn điểm đặt bảng thống kê") <> PromptStatus.OK Then
            Exit Sub
        End If
        ' The Z coordinate is forced to 0.
        Call KhoiTao(New Point3d(ptRet.X, ptRet.Y, 0), "BANG_THONG_KE_THEP_MAU")

    End Sub


    ''' <summary>
    ''' Copies the block definition from Data\Template.dwg beside the plug-in into the current
    ''' drawing, then inserts it. Errors are reported on the command line.
    ''' </summary>
    Public Sub KhoiTao(ByVal insPoint As Point3d, ByVal TenBlock As String)
        On Error GoTo LoiKhoiTao
        Dim AcDocMng As DocumentCollection = Core.Application.DocumentManager
        Dim AcDoc As Editor = AcDocMng.MdiActiveDocument.Editor
        Dim AcDb As Database = AcDocMng.MdiActiveDocument.Database

        Dim acDb1 As New Database(False, True)
        Dim Path As String = Assembly.GetExecutingAssembly().Location
        Dim sPath As String = System.IO.Directory.GetParent(Path).ToString
        If Microsoft.VisualBasic.Right(sPath, 1) <> "\" Then

            sPath = sPath + "\"
        End If
        Dim sLink As String = sPath + "Data\" + "Template.dwg"
        ' Without the template nothing is inserted and no message is shown.
        If Not System.IO.File.Exists(sLink) Then
            acDb1.Dispose()
            Exit Sub
        End If

        acDb1.ReadDwgFile(sLink, System.IO.FileShare.Read, True, "")
        Dim acObjIdColl As New ObjectIdCollection()
        ' Start the transaction in the template database
        ' We'll need this to access the database
        ' tables and their records.
        Dim acTrans As Transaction

        Dim acCurDb1 As TransactionManager = acDb1.TransactionManager
        ' start a new transaction
        acTrans = acCurDb1.StartTransaction()

        Using acTrans

            Dim acBlkTbl As BlockTable

            ' Open the block table of the template drawing.

            acBlkTbl = acTrans.GetObject _
            (acDb1.BlockTableId, _
            OpenMode.ForWrite, False)

            ' Iterate through the entries

            ' in the block table.

            For Each acObjId As ObjectId In acBlkTbl

                Dim acBlkTblRec As BlockTableRecord

                acBlkTblRec = acTrans.GetObject _
                (acObjId, OpenMode.ForRead, False)

                ' Check whether the block name matches the requested block
                If acBlkTblRec.Name = TenBlock Then

                    ' Add it to the ObjectIdCollection
                    acObjIdColl.Add(acObjId)
                End If
            Next

        End Using
        Dim acIdMap As New IdMapping()

        ' If the drawing already has a block with this name, it is replaced by the template's definition.
        ' An empty collection copies nothing.
        acDb1.WblockCloneObjects(acObjIdColl, AcDb.BlockTableId, acIdMap, DuplicateRecordCloning.Replace, False)
        acDb1.Dispose()

        Call Insert_Blog(insPoint, TenBlock)
        Exit Sub
LoiKhoiTao:
        If acDb1 IsNot Nothing AndAlso Not acDb1.IsDisposed Then acDb1.Dispose()
        Core.Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(vbLf & Err.Description)
    End Sub

    Public Sub Insert_Blog(ByVal insPoint As Point3d, ByVal Ten_Block As String)

        Dim dwg As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = dwg.Database
        Using acTrans As Transaction = db.TransactionManager.StartTransaction
            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans.GetObject(db.BlockTableId, OpenMode.ForRead)
            Dim acBlkTblRec As BlockTableRecord
            acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            ' Item throws if no definition with this name exists in the drawing.
            Dim acBlockTableRecord As ObjectId = acBlkTbl.Item(Ten_Block)
            Dim acBlkRef As BlockReference = New BlockReference(insPoint, acBlockTableRecord)
            acBlkTblRec.AppendEntity(acBlkRef)
            acTrans.AddNewlyCreatedDBObject(acBlkRef, True)
            ' Copies of the block's contents are added to model space. The reference is then
            ' erased, leaving loose entities while the definition stays in the block table.
            acBlkRef.ExplodeToOwnerSpace()
            acBlkRef.Erase()
            acTrans.Commit()
        End Using
    End Sub

    Public Class ManagedInput
        Friend Shared Function GetPoint(ByVal pBase As Point3d, _
            ByRef ptRet As Point3d, ByVal ParamArray mess() As String) As PromptStatus

            Dim dwg As Document = Core.Application.DocumentManager.MdiActiveDocument
            Dim oPointOpts As New PromptPointOptions("")

            oPointOpts.Message = If(mess.Length > 0 AndAlso mess(0) <> String.Empty, mess(0), _
                vbLf & "Pick a Point: ")

            oPointOpts.AllowNone = False

            'Check the base point
            If Not (pBase = Point3d.Origin) Then
                oPointOpts.UseBasePoint = True
                oPointOpts.BasePoint = pBase
            End If
            Dim oPointRes As PromptPointResult = dwg.Editor.GetPoint(oPointOpts)

            ' ptRet is changed only on OK. Otherwise the caller keeps its own value.
            If oPointRes.Status = PromptStatus.OK Then _
                ptRet = oPointRes.Value

            Return oPointRes.Status
        End Function
    End Class
End Class
