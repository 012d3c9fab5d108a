' Editor helpers for the active document: regenerating, writing labelled values to the command
' line, queueing a command string, and forwarding selection and coordinate-formatting calls to
' Mat_Bang_Dam.EDs. Debug output through Princ depends on a Developed flag, read from Regs once
' when the module is first used.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Public Module EDs
    ''' <summary>
    ''' Both fields read the same setting, so they stay opposite unless one is reassigned.
    ''' </summary>
    Public notdevelop As Boolean = Not Regs.GetTrueFalse("", "Developed", False)
    Public isDeveloper As Boolean = Regs.GetTrueFalse("", "Developed", False)
    Sub Regen()
        Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.Regen()
    End Sub
    Function DOC() As Document
        Return Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
    End Function
    ''' <summary>
    ''' Throws when no document is active, unlike Curs.Editor, which returns Nothing.
    ''' </summary>
    Function ED() As Editor
        Return Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor
    End Function
    Sub Princ(o As Object, Optional name As String = "")
        ' Prints only when the Developed setting is on, whereas WriteLine always prints.
        If notdevelop Then Exit Sub
        WriteLine(o, name)
    End Sub

    Sub WriteLine(o As Object, Optional name As String = "")
        Dim acEd As Editor = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor
        ' Dispatch is on the exact runtime type, so a null o throws at GetType and derived types
        ' fall to the last branch. Points print only X and Y: (1.5, 2, 7) named "p" prints "p:
        ' 1.5,2".
        If o.GetType = GetType(Point3d) Then
            Dim p As Point3d = o
            acEd.WriteMessage(vbLf & If(name <> "", name & ": ", "") & p.X.ToString & "," & p.Y.ToString)
        ElseIf o.GetType = GetType(Point3dCollection) Then
            Dim pc As Point3dCollection = DirectCast(o, Point3dCollection)
            If pc IsNot Nothing Then
                ' Prints one line per point, each carrying the same label.
                For Each p As Point3d In pc
                    acEd.WriteMessage(vbLf & If(name <> "", name & ": ", "") & p.X.ToString & "," & p.Y.ToString)
                Next
            End If
        ElseIf o.GetType = GetType(Integer) Then
            Dim i As Integer = o
            acEd.WriteMessage(vbLf & If(name <> "", name & ": ", "") & i.ToString)
        ElseIf o.GetType = GetType(Double) Then
            Dim d As Double = o
            acEd.WriteMessage(vbLf & If(name <> "", name & ": ", "") & d.ToString)
        ElseIf o.GetType = GetType(String) Then
            Dim s As String = o
            acEd.WriteMessage(vbLf & If(name <> "", name & ": ", "") & s)
        Else
            ' Any other type prints its ToString followed by a marker.
            acEd.WriteMessage(vbLf & If(name <> "", name & ": ", "") & o.ToString & " (UnKnown Type)")
        End If
    End Sub
    Async Sub RunCmdAsync(i As Windows.UIElement, Optional cmd As String = "")
        Dim dc As DocumentCollection = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager
        Dim acDoc As Document = dc.MdiActiveDocument
        If acDoc Is Nothing Then
            Exit Sub
        End If
        Dim acEd As Editor = acDoc.Editor
        ' Queues cmd to run on the active document without echoing it. As with typed input, the
        ' string needs a trailing space or newline to execute.
        acDoc.SendStringToExecute(cmd, False, False, False)

    End Sub
    ' Select, SelectAll and ToXY stand in Mat_Bang_Dam.EDs; callers outside that namespace find this module first.
    Function [Select](ed As Editor, ParamArray pairs() As Object) As List(Of ObjectId)
        Return Mat_Bang_Dam.EDs.Select(ed, pairs)
    End Function
    Function SelectAll(ed As Editor, ParamArray pairs() As Object) As List(Of ObjectId)
        Return Mat_Bang_Dam.EDs.SelectAll(ed, pairs)
    End Function
    Function ToXY(pt As Point3d, ParamArray pts() As Point3d) As String
        Return Mat_Bang_Dam.EDs.ToXY(pt, pts)
    End Function
    Function ToXY(pts As Point3dCollection) As String
        Return Mat_Bang_Dam.EDs.ToXY(pts)
    End Function
    Function ToXY(pts As IEnumerable(Of Point3d)) As String
        Return Mat_Bang_Dam.EDs.ToXY(pts)
    End Function
    Function ToXY(ent As Entity) As String
        Return Mat_Bang_Dam.EDs.ToXY(ent)
    End Function
End Module
