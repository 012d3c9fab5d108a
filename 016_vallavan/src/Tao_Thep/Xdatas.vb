' Attaches extended entity data (xdata) to drawing objects and reads single values back by
' position, building on whichever CAD platform the compile symbols select. InitXdata first
' registers the application name in the working database through AddRegApp, then starts a result
' buffer with that name and lets Append turn each supplied value into a typed entry. AddXdata
' stores such a buffer on an object. Nth reads one entry back by index, either from an open object
' or from an ObjectId inside its own transaction.
#If nanoCAD Then
Imports nanoCAD
Imports ITworx
#ElseIf gcadCAD Then
Imports Gssoft.Gscad.ApplicationServices
Imports Gssoft.Gscad.DatabaseServices
Imports Gssoft.Gscad.EditorInput
Imports Gssoft.Gscad.Colors
Imports Gssoft.Gscad.Geometry
#Else
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.Geometry
#End If


Namespace Tao_Thep


Module Xdatas
    <System.Runtime.CompilerServices.Extension()>
    Public Sub AddXdata(e As DBObject, appname As String, ParamArray objs() As Object)
        ' The object must already be open for write. The application name is registered before the
        ' buffer is built.
        e.XData = InitXdata(appname, objs)
    End Sub


    Public Function Nth(db As DBObject, pNth As Integer, appname As String) As Object
        ' An empty or Nothing appname reads the xdata of all applications. Otherwise only that
        ' application's group is returned.
        Dim rb As ResultBuffer = If(String.IsNullOrEmpty(appname), db.XData, db.GetXDataForApplication(appname))
        If rb IsNot Nothing Then
            Dim values As TypedValue() = rb.AsArray()
            ' Index 0 holds the application name, so the first value written by Append is at index
            ' 1. An index past the end, or no xdata at all, gives Nothing.
            If values.Length > pNth Then
                Return values(pNth).Value
            End If
        End If
        Return Nothing
    End Function

    Public Function Nth(id As ObjectId, pNth As Integer, appname As String) As Object
        Dim rs As Object = Nothing

        ' Opens the object read-only in a short transaction of its own, so the caller needs no
        ' open transaction.
        Using tr As Transaction = id.Database.TransactionManager.StartTransaction()
            Dim db As DBObject = tr.GetObject(id, OpenMode.ForRead)
            rs = Nth(db, pNth, appname)
            tr.Commit()
        End Using
        Return rs
    End Function


    Public Function InitXdata(appname As String, ParamArray objs() As Object) As ResultBuffer
        AddRegApp(appname)
        Dim rb As ResultBuffer
        rb = New ResultBuffer
        ' The registered application name must lead the buffer.
        rb.Add(New TypedValue(CType(DxfCode.ExtendedDataRegAppName, Integer), appname))
        Append(rb, objs)
        Return rb
    End Function

    Public Sub Append(rb As ResultBuffer, ParamArray objs() As Object)
        ' Unsupported types are skipped silently, which shifts later indexes. For example,
        ' Append(rb, "a", True, 2.0) puts 2.0 at index 2, not 3.
        For Each obj As Object In objs
            Dim tv As TypedValue
            If obj Is Nothing Then
                tv = New TypedValue(DxfCode.ExtendedDataAsciiString, "")
            ElseIf TypeOf obj Is String Then
                tv = New TypedValue(DxfCode.ExtendedDataAsciiString, obj)
            ElseIf TypeOf obj Is Guid Then
                tv = New TypedValue(DxfCode.ExtendedDataAsciiString, obj.ToString())
            ElseIf TypeOf obj Is Integer Then
                ' Integer is written under the 16-bit integer code, and under the 32-bit code (1071)
                ' only when it lies outside the 16-bit range.
                tv = New TypedValue(If(CInt(obj) < Short.MinValue OrElse CInt(obj) > Short.MaxValue, 1071, CType(DxfCode.ExtendedDataInteger16, Integer)), obj)
            ElseIf TypeOf obj Is Double Then
                tv = New TypedValue(DxfCode.ExtendedDataReal, obj)
            ElseIf TypeOf obj Is Point3d Then
                tv = New TypedValue(DxfCode.ExtendedDataXCoordinate, obj)
            ElseIf TypeOf obj Is Handle Then
                tv = New TypedValue(DxfCode.ExtendedDataHandle, obj)
            ElseIf TypeOf obj Is ObjectId Then
                ' An ObjectId is stored as its Handle, so Nth returns a Handle for it.
                tv = New TypedValue(DxfCode.ExtendedDataHandle, CType(obj, ObjectId).Handle)
            Else
                Continue For
            End If
            rb.Add(tv)
        Next

    End Sub


    Public Sub AddRegApp(appname As String)
        Dim db As Database = HostApplicationServices.WorkingDatabase

        Using tr As Transaction = db.TransactionManager.StartTransaction()
            Dim rat As RegAppTable = DirectCast(tr.GetObject(db.RegAppTableId, OpenMode.ForRead, False), RegAppTable)

            ' The table is upgraded to write only when the name is missing.
            If Not rat.Has(appname) Then
                rat.UpgradeOpen()
                Dim ratr As RegAppTableRecord = New RegAppTableRecord()

                ratr.Name = appname
                rat.Add(ratr)
                tr.AddNewlyCreatedDBObject(ratr, True)
            End If

            ' Without the commit, the new record would be discarded.
            tr.Commit()
        End Using


    End Sub

End Module
End Namespace
