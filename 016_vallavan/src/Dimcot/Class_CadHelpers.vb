' Shared AutoCAD helpers: a layer lookup that returns the id of a named layer in the working
' drawing and creates that layer first when it is missing, plus a 3D-to-2D point conversion that
' drops the Z value.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports Excel = Microsoft.Office.Interop.Excel

Namespace Dimcot
Public Module CadHelpers
    Public Function GetLayerId(layerName As String) As ObjectId
        Dim result As ObjectId
        Dim db As Database = HostApplicationServices.WorkingDatabase
        Using tr As Transaction = db.TransactionManager.StartTransaction()
            ' The table is opened for write so a missing layer can be added; Commit keeps the new
            ' record, and an existing name just returns its id.
            Dim lt As LayerTable = TryCast(tr.GetObject(db.LayerTableId, OpenMode.ForWrite), LayerTable)
            If lt.Has(layerName) Then
                result = lt(layerName)
            Else
                Dim newLayer As LayerTableRecord = New LayerTableRecord()
                newLayer.Name = layerName
                Dim layerId As ObjectId = lt.Add(newLayer)
                tr.AddNewlyCreatedDBObject(newLayer, True)
                result = layerId
            End If

            tr.Commit()
        End Using

        Return result
    End Function

End Module

Public Module Point3dExt
    Public Function ToPoint2d(pt As Point3d) As Point2d
        Return New Point2d(pt.X, pt.Y)
    End Function
End Module
End Namespace
