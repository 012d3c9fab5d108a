' Attaches extended data to drawing objects. The application name is first registered in the
' working database's RegAppTable. A ResultBuffer is then built that starts with that name and is
' followed by one typed value per supplied value, with the DXF code chosen from each value's
' runtime type.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Module Xdatas
    ''' <summary>
    ''' Replaces any XData e already carries under this call; e must be open for write.
    ''' </summary>
    Public Sub AddXdata(e As DBObject, appname As String, ParamArray objs As Object())
        e.XData = InitXdata(appname, objs)
    End Sub
    Public Function InitXdata(appname As String, ParamArray objs As Object()) As ResultBuffer
        ' Registration commits in its own transaction before the buffer is returned, so the name
        ' is known to the database when the buffer is assigned.
        AddRegApp(appname)
        Dim rb As New ResultBuffer
        rb.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, appname))
        Append(rb, objs)
        Return rb
    End Function
    Public Sub Append(ByVal rb As ResultBuffer, ParamArray objs As Object())
        For Each obj In objs
            ' Cases are tested in order and the first match wins; Nothing and any unlisted type
            ' add nothing, so such values simply vanish from the buffer.
            Select Case True
                Case obj Is Nothing
                Case TypeOf obj Is String
                    rb.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, obj))
                Case TypeOf obj Is Guid
                    rb.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, CType(obj, Guid).ToString))
                Case TypeOf obj Is Integer
                    ' Stored with a 16-bit code, or with the 32-bit code (1071) when outside that range.
                    rb.Add(New TypedValue(If(obj < Short.MinValue OrElse obj > Short.MaxValue, 1071, CType(DxfCode.ExtendedDataInteger16, Integer)), obj))


                Case TypeOf obj Is Boolean
                    ' True is written as 1 and False as 0 in a 16-bit entry, e.g. True gives
                    ' (1070, 1).
                    rb.Add(New TypedValue(DxfCode.ExtendedDataInteger16, If(obj = True, 1, 0)))
                Case TypeOf obj Is Decimal
                    rb.Add(New TypedValue(DxfCode.ExtendedDataReal, obj))
                Case TypeOf obj Is Double
                    rb.Add(New TypedValue(DxfCode.ExtendedDataReal, obj))
                Case TypeOf obj Is Point3d
                    rb.Add(New TypedValue(DxfCode.ExtendedDataXCoordinate, obj))
                Case TypeOf obj Is Handle
                    rb.Add(New TypedValue(DxfCode.ExtendedDataHandle, obj))
                Case TypeOf obj Is ObjectId
                    ' Object ids are stored by handle, the form XData uses for references, so
                    ' several objects can be linked in one buffer.
                    rb.Add(New TypedValue(DxfCode.ExtendedDataHandle, CType(obj, ObjectId).Handle))

                Case TypeOf obj Is List(Of ObjectId)
                    ' Lists add one entry per element in list order, with no count entry, so a
                    ' reader must know where each list ends.
                    For Each i As ObjectId In CType(obj, List(Of ObjectId))
                        rb.Add(New TypedValue(DxfCode.ExtendedDataHandle, i.Handle))
                    Next
                Case TypeOf obj Is List(Of Point3d)
                    For Each i As Point3d In CType(obj, List(Of Point3d))
                        rb.Add(New TypedValue(DxfCode.ExtendedDataXCoordinate, i))
                    Next

            End Select
        Next
    End Sub
    ''' <summary>
    ''' Uses the working database, so the object receiving the XData must belong to it; an already
    ''' registered name is left as is.
    ''' </summary>
    Public Sub AddRegApp(ByVal appname As String)
        Dim db As Database = HostApplicationServices.WorkingDatabase
        Using tr As Transaction = db.TransactionManager.StartTransaction
            Dim rat As RegAppTable = tr.GetObject(db.RegAppTableId, OpenMode.ForRead, False)
            If rat.Has(appname) = False Then
                rat.UpgradeOpen()
                Dim ratr As New RegAppTableRecord
                ratr.Name = appname
                rat.Add(ratr)
                tr.AddNewlyCreatedDBObject(ratr, True)
            End If
            tr.Commit()
        End Using

    End Sub


End Module
