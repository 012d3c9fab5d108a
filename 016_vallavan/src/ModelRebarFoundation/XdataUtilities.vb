' Both overloads read AutoCAD extended data through the caller's open transaction: one keeps only
' the ids whose entities carry data under a fixed application name, the other copies one entity's
' values for a given name.
Imports Autodesk.AutoCAD.DatabaseServices

Namespace ModelRebarFoundation

    Public Module XdataUtilities

        Function GetXdataObjects(ByVal tr As Transaction, ByVal ids As List(Of ObjectId)) As List(Of ObjectId)
            Dim sAppName As String = "MIVELIA.VHH.TTH"
            Dim xdObjects = New List(Of ObjectId)
            For Each id As ObjectId In ids
                ' Ids that open as non-entity objects are skipped.
                Dim ent = TryCast(tr.GetObject(id, OpenMode.ForRead), Entity)
                If ent IsNot Nothing Then
                    Dim rb As ResultBuffer = ent.GetXDataForApplication(sAppName)
                    ' A null buffer means there is no data under that name, so the id is dropped.
                    If rb IsNot Nothing Then
                        xdObjects.Add(id)
                        rb.Dispose()
                    End If
                End If
            Next
            Return xdObjects
        End Function

        Function GetXdataObjects(ByVal tr As Transaction, ByVal id As ObjectId, ByVal appName As String) As List(Of TypedValue)

            Dim output As List(Of TypedValue) = New List(Of TypedValue)
            Dim ent = TryCast(tr.GetObject(id, OpenMode.ForRead), Entity)
            If ent IsNot Nothing Then
                Dim rb As ResultBuffer = ent.GetXDataForApplication(appName)
                If rb IsNot Nothing Then
                    For Each tv As TypedValue In rb
                        output.Add(tv)
                    Next
                    rb.Dispose()
                End If
            End If
            ' The list is empty when the object isn't an entity or has no data for appName.
            Return output
        End Function

    End Module
End Namespace
