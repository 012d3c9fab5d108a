' Sends command sequences to AutoCAD through the native acedCmd entry point. Command passes a
' caller-built ResultBuffer through unchanged, while CommandOld builds a buffer from loose
' arguments, typing each by its runtime type name, sends it, then disposes it.
Imports System.Runtime.InteropServices
Imports System.Security
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput

Module mdl_command_khung
    ''' <summary>
    ''' C calling convention; it takes a pointer to a result-buffer chain.
    ''' </summary>
    <DllImport("accore.dll", CallingConvention:=CallingConvention.Cdecl, EntryPoint:="acedCmd", CharSet:=CharSet.Unicode), SuppressUnmanagedCodeSecurity()> _
    Private Function acedCmd(ByVal resbuf As IntPtr) As Integer
    End Function

    ''' <summary>
    ''' Only the unmanaged pointer is passed, so the caller keeps ownership of args.
    ''' </summary>
    Public Sub Command(ByVal args As ResultBuffer)
        acedCmd(args.UnmanagedObject)
    End Sub
    Public Sub CommandOld(ByVal ed As Editor, ByVal ParamArray args() As Object)
        Using rb As New ResultBuffer
        For Each arg As Object In args
            ' Matching is by type name, so a Long or Single throws and Nothing fails at GetType;
            ' ("_.LINE", Point3d, Point3d, "") yields Text, Point3d, Point3d, Text.
            Dim argType As String = arg.GetType.Name
            Select Case argType
                Case "String"
                    rb.Add(New TypedValue(LispDataType.Text, arg))
                Case "Int16"
                    rb.Add(New TypedValue(LispDataType.Int16, arg))
                Case "Int32"
                    rb.Add(New TypedValue(LispDataType.Int32, arg))
                Case "Double"
                    rb.Add(New TypedValue(LispDataType.Double, arg))
                Case "Point2d"
                    rb.Add(New TypedValue(LispDataType.Point2d, arg))
                Case "Point3d"
                    rb.Add(New TypedValue(LispDataType.Point3d, arg))
                Case "ObjectId"
                    rb.Add(New TypedValue(LispDataType.ObjectId, arg))
                Case "ObjectId[]" '- collection of Objects
                    For Each obj As ObjectId In DirectCast(arg, ObjectId())
                        rb.Add(New TypedValue(LispDataType.ObjectId, obj))
                    Next
                Case "ObjectIdCollection" '- collection of Objects
                    For Each obj As ObjectId In DirectCast(arg, ObjectIdCollection)
                        rb.Add(New TypedValue(LispDataType.ObjectId, obj))
                    Next
                Case "SelectionSetDelayMarshalled", "SelectionSetFullyMarshalled" '- selection set
                    rb.Add(New TypedValue(LispDataType.SelectionSet, arg))
                Case Else
                    ' Throwing inside the loop means acedCmd is never reached, so nothing is sent.
                    Throw New InvalidOperationException("Unsupported type in Command() method")
            End Select
        Next
        acedCmd(rb.UnmanagedObject)
        End Using
    End Sub

End Module
