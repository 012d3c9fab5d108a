' Helpers for drawing input. Get_Num pulls the chosen number out of free text. GetRectanglePoints
' asks the user to select lightweight polylines in the active AutoCAD drawing and returns the four
' corners of the first one shaped as an axis-aligned rectangle.
Imports System.Text.RegularExpressions
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Module mdl_vallavan


    ''' <summary>
    ''' Hàm lấy số thứ num trong 1 chuỗi Text
    ''' </summary>
    ''' <param name="input"></param>
    ''' <param name="num"></param>
    ''' <returns></returns>
    Public Function Get_Num(input As String, num As Integer) As Double

        ' Null or empty text yields 0, the same result as asking for a number that is not there.
        If String.IsNullOrEmpty(input) Then
            Return 0
        End If

        ' Matches unsigned integers or dot decimals, counted from 1. For "h=300, b=220.5" with
        ' num=2 the result is 220.5, while "-5" reads as 5 and "1,5" as two numbers.
        Dim pattern As String = "\d+(\.\d+)?" ' Regular expression pattern
        Dim matches As MatchCollection = Regex.Matches(input, pattern)

        If matches.Count >= num Then
            Return Double.Parse(matches(num - 1).Value, System.Globalization.CultureInfo.InvariantCulture)
        End If

        Return 0
    End Function

    Public Function GetRectanglePoints() As List(Of Point3d)
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim ed = doc.Editor
        Dim db = doc.Database
        ' Select a rectangle
        Dim selResult As PromptSelectionResult = ed.GetSelection(New SelectionFilter({New TypedValue(0, "LWPOLYLINE")}))

        ' A cancelled selection gives Nothing, as does a selection with no rectangle.
        If selResult.Status <> PromptStatus.OK Then Return Nothing

        Dim points = New List(Of Point3d)()

        For Each entId In selResult.Value.GetObjectIds()
            Dim pts = New List(Of Point3d)()
            Using trans = db.TransactionManager.StartTransaction()
                Dim poly = TryCast(trans.GetObject(entId, OpenMode.ForRead), Polyline)
                If poly Is Nothing Then Continue For

                For i = 0 To poly.NumberOfVertices - 1
                    pts.Add(poly.GetPoint3dAt(i))
                Next

                ' Remove last point if duplicated
                If pts.Count > 1 AndAlso pts(0).IsEqualTo(pts.Last()) Then
                    ' An outline whose end vertex repeats its start then counts four vertices, not
                    ' five.
                    pts.RemoveAt(pts.Count - 1)
                End If

                trans.Commit()
            End Using

            If pts.Count <> 4 Then Continue For ' skip non-rectangles

            Dim minX, minY, maxX, maxY As Double
            minX = pts.Min(Function(p) p.X)
            minY = pts.Min(Function(p) p.Y)
            maxX = pts.Max(Function(p) p.X)
            maxY = pts.Max(Function(p) p.Y)
            ' Under half the shorter side, so a short side does not give two corners the same point.
            Dim tolerance As Double = Math.Min(10.0, Math.Min(maxX - minX, maxY - minY) / 2)

            ' For a 2000 by 15 outline, the tolerance is min(10, 7.5) = 7.5. Each corner is the
            ' first vertex within that distance of a bounding-box corner in both X and Y, so a
            ' rotated rectangle finds no match and is skipped.
            Dim pP1 = pts.FindIndex(Function(p) Math.Abs(p.X - minX) < tolerance AndAlso Math.Abs(p.Y - minY) < tolerance) ' bottom-left
            Dim pP2 = pts.FindIndex(Function(p) Math.Abs(p.X - minX) < tolerance AndAlso Math.Abs(p.Y - maxY) < tolerance) ' top-left
            Dim pP3 = pts.FindIndex(Function(p) Math.Abs(p.X - maxX) < tolerance AndAlso Math.Abs(p.Y - maxY) < tolerance) ' top-right
            Dim pP4 = pts.FindIndex(Function(p) Math.Abs(p.X - maxX) < tolerance AndAlso Math.Abs(p.Y - minY) < tolerance) ' bottom-right
            If pP1 < 0 OrElse pP2 < 0 OrElse pP3 < 0 OrElse pP4 < 0 Then Continue For

            ' Corners are returned bottom-left, top-left, top-right, bottom-right, whatever order
            ' the polyline stores them in.
            points.Add(pts(pP1))
            points.Add(pts(pP2))
            points.Add(pts(pP3))
            points.Add(pts(pP4))
            ' Only the first qualifying polyline is used. Later selected ones are ignored.
            Exit For
        Next

        Return If(points.Count = 4, points, Nothing)
    End Function
End Module
