Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Colors

Imports talvoVik.TCLcomlib

Imports System.Math
Imports Autodesk.AutoCAD.GraphicsInterface


Module Xdatas

    ''' <summary>
    ''' This replaces whatever this app stored on the object before. The object must be open for
    ''' write.
    ''' </summary>
    Public Sub AddXdata(e As DBObject, appname As String, ParamArray objs As Object())
        e.XData = InitXdata(appname, objs)
    End Sub
    ''' <summary>
    ''' Khởi tạo một mảng Xdata với app name và các param truyển vào
    ''' 
    ''' </summary>
    ''' <param name="appname"></param> 
    ''' <param name="objs"> String: 1000, 'Guid: 1001, 'Int: 1070, 'Double: 1040,'  1 kieu Point3d: 1010, 'ObjectId, Handle: 1005</param>
    ''' <returns></returns>
    Public Function InitXdata(appname As String, ParamArray objs As Object()) As ResultBuffer
        ' The name must be in the RegAppTable before XData under it is attached, or AutoCAD
        ' rejects the XData.
        AddRegApp(appname)
        Dim Xdata As New ResultBuffer
        ' This 1001 entry opens the block, so readers find the values from index 1 on.
        Xdata.Add(New TypedValue(1001, appname))
        Append(Xdata, objs)
        Return Xdata
    End Function
    ''' <summary>
    ''' Thêm Xdata vào 1 ResultBuffer với các param truyển vào: 
    ''' </summary>
    ''' <param name="rb"></param>
    ''' <param name="objs">        String: 1000,        Guid: 1001,        Int: 1070,        Double: 1040,  || 1 kiểu Point3d: 1010,        ObjectId, Handle: 1005</param>
    Public Sub Append(rb As ResultBuffer, ParamArray objs As Object())
        For Each obj As Object In objs
            ' Nothing, and any type not listed below, is dropped silently. Every later value then
            ' moves down one index for readers that go by position.
            If obj Is Nothing Then
            ElseIf TypeOf obj Is String Then
                rb.Add(New TypedValue(1000, obj))
            ElseIf TypeOf obj Is Guid Then
                ' A Guid goes in as a 1000 string, because a 1001 entry would read as the start of
                ' another app's block.
                rb.Add(New TypedValue(1000, obj.ToString()))
            ElseIf TypeOf obj Is Integer Then
                ' 1070 is a 16-bit integer code, so only values in the Short range fit; others take
                ' the 32-bit code 1071.
                rb.Add(New TypedValue(If(obj < Short.MinValue OrElse obj > Short.MaxValue, 1071, 1070), obj))
            ElseIf TypeOf obj Is Double Then
                rb.Add(New TypedValue(1040, obj))
            ElseIf TypeOf obj Is Point3d Then
                rb.Add(New TypedValue(1010, obj))
            ElseIf TypeOf obj Is Handle Then
                rb.Add(New TypedValue(1005, obj))
            ElseIf TypeOf obj Is ObjectId Then
                rb.Add(New TypedValue(1005, CType(obj, ObjectId).Handle))
            End If
        Next
    End Sub
    ''' <summary>
    ''' Đăng ký 1 app không qua namespace: Autodesk.AutoCAD
    ''' </summary>
    ''' <param name="appname">_codesVallaVan</param>
    Public Sub AddRegApp(appname As String)
        ' Registers in the working database, which must be the one that owns the object receiving
        ' the XData.
        Dim db As Database = HostApplicationServices.WorkingDatabase
        Using tr As Transaction = db.TransactionManager.StartTransaction()
            Dim rat As RegAppTable = DirectCast(tr.GetObject(db.RegAppTableId, OpenMode.ForRead, False), RegAppTable)
            If Not rat.Has(appname) Then
                rat.UpgradeOpen()
                Dim ratr As New RegAppTableRecord()
                ratr.Name = appname
                rat.Add(ratr)
                tr.AddNewlyCreatedDBObject(ratr, True)
            End If
            tr.Commit()
        End Using
    End Sub

End Module
