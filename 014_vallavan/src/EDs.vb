' Gives the rest of the program short access to the active drawing's document and editor, and
' prints values to the command line. WriteLine formats points, point collections, integers,
' doubles and strings, and falls back to ToString for any other type. Princ passes through to
' WriteLine only when the Developed flag is set.
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput

Module EDs
#Region "ED"
    ''' <summary>
    ''' Both flags come from the same GetTrueFalse lookup with default False, so they are always
    ''' opposites; as module fields they are read once, when the module is first used.
    ''' </summary>
    Public notdevelop As Boolean = Not GetTrueFalse("", "Developed", False)
    Public isDeveloper As Boolean = GetTrueFalse("", "Developed", False)
    Public Sub Regen()
        Dim doc As Autodesk.AutoCAD.ApplicationServices.Document = Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = doc.Editor
        ed.Regen()
    End Sub
    Public Function DOC() As Autodesk.AutoCAD.ApplicationServices.Document
        Return Application.DocumentManager.MdiActiveDocument
    End Function
    Public Function ED() As Editor
        Return Application.DocumentManager.MdiActiveDocument.Editor
    End Function
    Public Sub Princ(ByVal o As Object, Optional ByVal name As String = "")
        ' Debug output: nothing is printed unless the Developed flag was True.
        If notdevelop Then Exit Sub
        WriteLine(o, name)
    End Sub
    Public Sub WriteLine(ByVal o As Object, Optional ByVal name As String = "")
        Dim ed As Editor = Application.DocumentManager.MdiActiveDocument.Editor
        ' Each message starts a new line and carries an optional "name: " prefix; points print
        ' only X and Y, so Point3d(3,4,5) named P prints P: 3,4.
        If o.GetType = GetType(Point3d) Then
            Dim pt As Point3d = CType(o, Point3d)
            ed.WriteMessage(vbLf & (If(name <> "", name & ": ", "")) & pt.X.ToString & "," & pt.Y.ToString)
        ElseIf o.GetType = GetType(Point3dCollection) Then
            Dim ptc As Point3dCollection = CType(o, Point3dCollection)
            If ptc IsNot Nothing Then
                For Each pt As Point3d In ptc
                    ed.WriteMessage(vbLf & (If(name <> "", name & ": ", "")) & pt.X.ToString & "," & pt.Y.ToString)
                Next
            End If
        ElseIf o.GetType = GetType(Integer) Then
            Dim v As Integer = CType(o, Integer)
            ed.WriteMessage(vbLf & (If(name <> "", name & ": ", "")) & v.ToString)
        ElseIf o.GetType = GetType(Double) Then
            Dim v As Double = CType(o, Double)
            ed.WriteMessage(vbLf & (If(name <> "", name & ": ", "")) & v.ToString)
        ElseIf o.GetType = GetType(String) Then
            Dim v As String = CType(o, String)
            ed.WriteMessage(vbLf & (If(name <> "", name & ": ", "")) & v)
        Else
            ed.WriteMessage(vbLf & (If(name <> "", name & ": ", "")) & o.ToString & " (UnKnown Type)")
        End If

    End Sub
#End Region
End Module
