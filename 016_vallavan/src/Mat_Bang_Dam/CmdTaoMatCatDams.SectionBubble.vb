' Builds a section-marker symbol around a given point: two concentric circles, a centred label and
' four short ticks pointing outward along the axes. CreateSection collects each created entity in
' a list and returns it so the caller can handle the symbol as a group. Errors are written to the
' editor instead of being thrown.
Imports acApp = Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports acDb = Autodesk.AutoCAD.DatabaseServices
Imports acEd = Autodesk.AutoCAD.EditorInput
Imports acGe = Autodesk.AutoCAD.Geometry
Imports AcGi = Autodesk.AutoCAD.GraphicsInterface

Namespace Mat_Bang_Dam
Partial Public Module CmdTaoMatCatDams
    ''' <summary>
    ''' Returns whatever entities were created before any exception, so the list may be partial or
    ''' empty.
    ''' </summary>
    Public Function CreateSection(ByVal acDoc As Autodesk.AutoCAD.ApplicationServices.Document, ByVal pInsert As AcGe.Point3d, ByVal NameSection As String) As List(Of acDb.Entity)
        Dim acCurEd As acEd.Editor = acDoc.Editor
        Dim acCurDb As acDb.Database = acDoc.Database
        Dim entLst As New List(Of acDb.Entity)
        Try
            Using acTrans As acDb.Transaction = acCurDb.TransactionManager.StartTransaction()
                ' The outer ring has radius 84 and the inner ring radius 74; colour 256 is
                ' ByLayer.
                entLst.Add(MatCatDam.DrawCirle(acDoc, pInsert, 84, LA_KHAC(), 256))
                entLst.Add(MatCatDam.DrawCirle(acDoc, pInsert, 74, LA_BT(), 256))
                entLst.Add(MatCatDam.CreatText(acDoc, NameSection, 70, pInsert, 0.7, 256, LA_TEXT(), acDb.AttachmentPoint.MiddleCenter))
                ' Each tick starts on the outer ring and runs 25 units outward; for pInsert (0,0)
                ' this one goes from (0,84) to (0,109). Tick endpoints take Z = 0 whatever
                ' pInsert.Z is.
                entLst.Add(MatCatDam.DrawLine(acDoc, New AcGe.Point3d(pInsert.X, pInsert.Y + 84, 0), New AcGe.Point3d(pInsert.X, pInsert.Y + 84 + 25, 0), 256, LA_KHAC).ConverToEntity)
                entLst.Add(MatCatDam.DrawLine(acDoc, New AcGe.Point3d(pInsert.X, pInsert.Y - 84, 0), New AcGe.Point3d(pInsert.X, pInsert.Y - 84 - 25, 0), 256, LA_KHAC).ConverToEntity)
                entLst.Add(MatCatDam.DrawLine(acDoc, New AcGe.Point3d(pInsert.X - 84, pInsert.Y, 0), New AcGe.Point3d(pInsert.X - 84 - 25, pInsert.Y, 0), 256, LA_KHAC).ConverToEntity)
                entLst.Add(MatCatDam.DrawLine(acDoc, New AcGe.Point3d(pInsert.X + 84, pInsert.Y, 0), New AcGe.Point3d(pInsert.X + 84 + 25, pInsert.Y, 0), 256, LA_KHAC).ConverToEntity)
                acTrans.Commit()
            End Using
        Catch ex As Exception
            acCurEd.WriteMessage(ex.ToString)
        End Try
        Return entLst
    End Function

End Module
End Namespace
