' Writes extended data on AutoCAD objects and reads it back. AddXdata builds a buffer through
' InitXdata, which registers the application name before Append turns each value into a typed
' entry; the buffer is then assigned to the object. IDNth reads one entry back by index and turns
' it into an ObjectId. Callers such as BeamInfor depend on the positional order that Append keeps.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Namespace Mat_bang_dam

    Module Xdatas

        Public Sub AddXdata(e As DBObject, appname As String, ParamArray objs As Object())
            e.XData = InitXdata(appname, objs)
        End Sub

        Public Function InitXdata(appname As String, ParamArray objs As Object()) As ResultBuffer
            ' Registration comes first because AutoCAD rejects extended data for an application
            ' name that is not in the RegApp table.
            Xdatas.AddRegApp(appname)

            Dim rb = New ResultBuffer()
            ' Entry 0 is always the 1001 application-name group, so caller values start at index
            ' 1.
            rb.Add(New TypedValue(1001, appname))
            Xdatas.Append(rb, objs)

            Return rb
        End Function
        Public Sub Append(rb As ResultBuffer, ParamArray objs As Object())
            ' Each value becomes one entry, in order: Nothing or String as 1000 text (Nothing as
            ' an empty string), Guid as text, Integer as 1070, Double as 1040, Point3d as 1010,
            ' and Handle or ObjectId as a 1005 handle. A value of any other type is dropped, which
            ' moves every later value down one index.
            For Each d In objs
                If (d Is Nothing OrElse TypeOf d Is String) Then
                    rb.Add(New TypedValue(1000, If(d Is Nothing, "", d.ToString())))
                ElseIf (TypeOf d Is Guid) Then
                    rb.Add(New TypedValue(1000, d.ToString()))
                ElseIf (TypeOf d Is Integer) Then
                    rb.Add(New TypedValue(1070, d))
                ElseIf (TypeOf d Is Double) Then
                    rb.Add(New TypedValue(1040, d))
                ElseIf (TypeOf d Is Autodesk.AutoCAD.Geometry.Point3d) Then
                    rb.Add(New TypedValue(1010, d))
                ElseIf (TypeOf d Is Handle) Then
                    rb.Add(New TypedValue(1005, d))
                ElseIf (TypeOf d Is ObjectId) Then
                    rb.Add(New TypedValue(1005, CType(d, ObjectId).Handle))
                End If
            Next
        End Sub
        Public Sub AddRegApp(appname As String)
            Dim db = HostApplicationServices.WorkingDatabase
            ' Uses its own transaction on the working database and commits whether or not a record
            ' was added.
            Using tr = db.TransactionManager.StartTransaction()
                Dim rat = DirectCast(tr.GetObject(db.RegAppTableId, OpenMode.ForRead, False), RegAppTable)
                If (Not rat.Has(appname)) Then
                    rat.UpgradeOpen()
                    Dim ratr = New RegAppTableRecord()
                    ratr.Name = appname
                    rat.Add(ratr)
                    tr.AddNewlyCreatedDBObject(ratr, True)
                End If
                tr.Commit()
            End Using
        End Sub
        Public Function IDNth(db As DBObject, nth As Integer, Optional appname As String = "") As ObjectId
            Dim id As ObjectId = ObjectId.Null
            ' With an application name, the buffer starts at that application's 1001 entry, so
            ' nth=0 is the name itself. An empty or Nothing name reads the object's whole XData.
            Dim rb = If(appname IsNot Nothing AndAlso appname <> "", db.GetXDataForApplication(appname), db.XData)
            If (rb IsNot Nothing) Then
                Dim tvs = rb.AsArray()
                ' Returns ObjectId.Null when there is no data or fewer than nth+1 entries.
                If (tvs.Length > nth) Then : id = tvs(nth).Value.ToString().GetObjectId(Nothing) : End If
            End If
            Return id
        End Function

    End Module
End Namespace
