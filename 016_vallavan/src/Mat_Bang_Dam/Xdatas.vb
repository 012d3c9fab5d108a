' Writes and reads AutoCAD extended data (XData) on database objects. InitXdata registers the
' application name in the working database, starts a ResultBuffer with a 1001 group carrying that
' name, and then calls Append to turn each value into a typed group; AddXdata puts that buffer on
' an object. The read methods take either one application's XData or all of it and index into the
' TypedValue array. Index 0 is the 1001 name group, so stored values start at index 1.
Imports sxcad.Cad_Utils
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Namespace Mat_Bang_Dam
Module Xdatas
    <System.Runtime.CompilerServices.Extension>
    Public Sub AddXdata(e As DBObject, appname As String, ParamArray objs() As Object)
        e.XData = InitXdata(appname, objs)
    End Sub
    <System.Runtime.CompilerServices.Extension>
    Public Function InitXdata(appname As String, ParamArray objs() As Object) As ResultBuffer
        ' AutoCAD rejects XData whose 1001 name is not registered, so the name is registered
        ' before the buffer is built.
        AddRegApp(appname)
        Dim rb = New ResultBuffer()
        rb.Add(New TypedValue(1001, appname))
        Append(rb, objs)
        Return rb
    End Function
    <System.Runtime.CompilerServices.Extension>
    Public Sub Append(rb As ResultBuffer, ParamArray objs() As Object)
        For Each o In objs
            ' A Nothing value is written as an empty string, so the position of later values is
            ' kept.
            If o Is Nothing OrElse TypeOf o Is String Then
                rb.Add(New TypedValue(1000, If(o Is Nothing, "", o.ToString())))
            ElseIf TypeOf o Is Guid Then
                ' A Guid is stored as text, so reading it back gives a String, not a Guid.
                rb.Add(New TypedValue(1000, o.ToString()))
            ElseIf TypeOf o Is Integer Then
                ' Code 1070 holds a 16-bit integer, so only values from -32768 to 32767 fit; others
                ' take the 32-bit code 1071.
                rb.Add(New TypedValue(If(o < Short.MinValue OrElse o > Short.MaxValue, 1071, 1070), o))
            ElseIf TypeOf o Is Double Then
                rb.Add(New TypedValue(1040, o))
            ElseIf TypeOf o Is Point3d Then
                rb.Add(New TypedValue(1010, o))
            ElseIf TypeOf o Is Handle Then
                rb.Add(New TypedValue(1005, o))
            ElseIf TypeOf o Is ObjectId Then
                ' ObjectIds are written as handles (1005) because handles are kept in the saved
                ' drawing and ObjectIds are not.
                rb.Add(New TypedValue(1005, CType(o, ObjectId).Handle))
            ElseIf TypeOf o Is List(Of ObjectId) Then
                ' Each id gets its own group, so a list of three ids adds three 1005 groups one
                ' after another.
                For Each id As ObjectId In o
                    rb.Add(New TypedValue(1005, id.Handle))
                Next
            ElseIf TypeOf o Is [Enum] Then
                ' An enum is stored by its name. A value of any type not matched above falls
                ' through every branch and adds nothing.
                rb.Add(New TypedValue(1000, o.ToString()))
            End If
        Next
    End Sub
    <System.Runtime.CompilerServices.Extension>
    Public Sub AddRegApp(appname As String)
        Dim db As Database = HostApplicationServices.WorkingDatabase
        Using tr As Transaction = db.TransactionManager.StartTransaction()
            Dim rat As RegAppTable = CType(tr.GetObject(db.RegAppTableId, OpenMode.ForRead, False), RegAppTable)
            ' The record is added only when the name is missing, so repeated calls register the
            ' name once.
            If Not rat.Has(appname) Then
                rat.UpgradeOpen()
                Dim ratr = New RegAppTableRecord()
                ratr.Name = appname
                rat.Add(ratr)
                tr.AddNewlyCreatedDBObject(ratr, True)
            End If
            tr.Commit()
        End Using
    End Sub
    <System.Runtime.CompilerServices.Extension>
    Public Function IDNth(db As DBObject, nth As Integer, Optional appname As String = "") As ObjectId
        Dim value As ObjectId = ObjectId.Null
        ' An empty or Nothing appname reads the XData of every application on the object.
        Dim rb As ResultBuffer = If(appname IsNot Nothing AndAlso appname <> "", db.GetXDataForApplication(appname), db.XData)
        If rb IsNot Nothing Then
            Dim vals As TypedValue() = rb.AsArray()
            ' For example, with [1001 name, 1005 handle] the length is 2, so nth 1 converts the
            ' handle's text and nth 2 returns ObjectId.Null.
            If vals.Length > nth Then
                value = vals(nth).Value.ToString().GetObjectId(Nothing)
            End If
        End If
        Return value
    End Function
    <System.Runtime.CompilerServices.Extension>
    Public Function GetXdataIDs(db As DBObject, Optional nth As Integer = 0, Optional appname As String = "") As ObjectIdCollection
        Dim ids As New ObjectIdCollection()
        Dim rb As ResultBuffer = If(Not Object.Equals(appname, Nothing) AndAlso Not Object.Equals(appname, ""), db.GetXDataForApplication(appname), db.XData)
        If rb IsNot Nothing Then
            Dim vals As TypedValue() = rb.AsArray()
            ' The scan runs from nth to the end, and any result equal to ObjectId.Null is dropped.
            For i As Integer = nth To vals.Length - 1
                Dim id As ObjectId = vals(i).Value.ToString().GetObjectId(Nothing)
                If id <> ObjectId.Null Then ids.Add(id)
            Next
        End If
        Return ids
    End Function
    <System.Runtime.CompilerServices.Extension>
    Public Function Nth(id As ObjectId, pNth As Integer, appname As String) As Object
        Dim value As Object = Nothing
        ' Opens the object for reading in its own transaction and passes the work to the DBObject
        ' overload.
        Using tr As Transaction = id.Database.TransactionManager.StartTransaction()
            Dim obj As DBObject = tr.GetObject(id, OpenMode.ForRead)
            value = Nth(obj, pNth, appname)
            tr.Commit()
        End Using
        Return value
    End Function
    <System.Runtime.CompilerServices.Extension>
    Public Function Nth(db As DBObject, pNth As Integer, appname As String) As Object
        Dim rb As ResultBuffer = If(String.IsNullOrEmpty(appname), db.XData, db.GetXDataForApplication(appname))
        If rb IsNot Nothing Then
            Dim vals As TypedValue() = rb.AsArray()
            If vals.Length > pNth Then
                ' The raw value is returned, so a 1070 group comes back as a Short and a 1071
                ' group as an Integer. The method returns Nothing when there is no buffer or pNth
                ' is out of range.
                Return vals(pNth).Value
            End If
        End If
        Return Nothing
    End Function
End Module
End Namespace
