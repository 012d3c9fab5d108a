' Returns the ObjectId of the named layer within the caller's transaction. If the layer is
' missing, it creates the layer with the given ACI colour. If the layer exists with a different
' colour, it recolours it.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Colors

Public Module LayerHelper
    Public Function EnsureLayer(ByVal db As Database, ByVal tr As Transaction, ByVal name As String, ByVal colorIndex As Short) As ObjectId
        Dim lt As LayerTable = tr.GetObject(db.LayerTableId, OpenMode.ForRead)
        If lt.Has(name) Then
            ' Any failure while recolouring is ignored, so the existing layer's id is still
            ' returned.
            Try
                Dim ltr As LayerTableRecord = tr.GetObject(lt(name), OpenMode.ForRead)
                If ltr.Color.ColorIndex <> colorIndex Then
                    ltr.UpgradeOpen()
                    ltr.Color = Autodesk.AutoCAD.Colors.Color.FromColorIndex(ColorMethod.ByAci, colorIndex)
                End If
            Catch
            End Try
            Return lt(name)
        Else
            lt.UpgradeOpen()
            Dim newLayer As New LayerTableRecord()
            newLayer.Name = name
            newLayer.Color = Autodesk.AutoCAD.Colors.Color.FromColorIndex(ColorMethod.ByAci, colorIndex)
            Dim id As ObjectId = lt.Add(newLayer)
            ' Registering the new record with the transaction means it commits or rolls back
            ' together with the caller's transaction.
            tr.AddNewlyCreatedDBObject(newLayer, True)
            Return id
        End If
    End Function
End Module
