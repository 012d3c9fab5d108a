Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices

Module DrawOrders
    Sub MoveToBottom(ByVal objToMove As ObjectIdCollection)
        ' Get the current document and database, and start a transaction
        Dim acDoc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            ' Open the current space block table record for read
            Dim acBlkTbl As BlockTableRecord
            ' The draw order table belongs to the current space, so every id passed in must be in
            ' that space.
            acBlkTbl = acTrans.GetObject(acCurDb.CurrentSpaceId,
                                         OpenMode.ForRead)
            ' Access the draw order table
            Dim acDrawOrdTbl As DrawOrderTable = acTrans.GetObject(
                                        acBlkTbl.DrawOrderTableId,
                                        OpenMode.ForWrite)
            ' Moves the whole set at once and keeps their order relative to each other.
            acDrawOrdTbl.MoveToBottom(objToMove)
            ' Commit the changes and dispose of the transaction
            acTrans.Commit()
        End Using
    End Sub
End Module
