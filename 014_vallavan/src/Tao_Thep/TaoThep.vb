' Supports turning drawn tables into spreadsheet data by placing drawing texts into grid cells,
' joining the texts of merged ranges and giving each range a spreadsheet-style address. Curves are
' broken into straight Ln3d segments held by LineInfor, and Ln3d segments can be written back to
' the current space as Line entities. The Intersect2dExtension helpers do the 2D geometry for
' this: segment crossing, projection and point-to-segment distance, all ignoring Z. CellInfor
' objects must be built from the grid line positions before MergeCellInfor.Contents reads them,
' and Contents sets their Used flag.
Imports vallavan.EXDataProvider
Imports Autodesk.AutoCAD.Internal
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.GraphicsInterface
Imports Autodesk.AutoCAD.Runtime
Imports System.Runtime.InteropServices

Namespace Tao_Thep
    Friend Class CauKienInfor
        Public BlockReference As BlockReference
        Public Property TenCK As String
        Public Property SoluongCK As String
        Public Property Steels As List(Of SteelInfor)
    End Class
    ''' <summary>
    ''' One grid cell holding the texts placed in it, with zero-based row and column indexes taken
    ''' from the grid line positions.
    ''' </summary>
    Public Class CellInfor
        Public Property Order As Integer
        Public Property Rpos As Integer
        Public Property Cpos As Integer
        Public Property Used As Boolean
        Public TextList As List(Of TextInfor) = New List(Of TextInfor)
        ''' <summary>
        ''' Row index is the number of y positions above the text centre minus one, and column index
        ''' is the number of x positions left of it minus one, both clamped at 0. For example, y
        ''' positions 30, 20, 10 and a text at y = 15 give two values above, so Rpos = 1, and the
        ''' cell lies between lpylist(1) = 20 and lpylist(2) = 10 when the list runs top to bottom.
        ''' </summary>
        Sub New(ByVal t As TextInfor, ByVal lpxlist As List(Of Double), ByVal lpylist As List(Of Double))
            Dim yt As Point3d = t.Center
            Me.Rpos = Math.Max(0, lpylist.Where(Function(x As Double) x > yt.Y).Count - 1)
            Me.Cpos = Math.Max(0, lpxlist.Where(Function(x As Double) x < yt.X).Count - 1)
            Me.TextList = New List(Of TextInfor) From {t}
            Me.Used = False
            If t.IsDimension Then
                ' The bounds read are Rpos and Rpos + 1, so texts in the last row or column, or
                ' outside the grid, keep their existing alignment.
                If Me.Rpos < lpylist.Count - 1 AndAlso Me.Cpos < lpxlist.Count - 1 Then
                    Dim y1 As Double = lpylist.Item(Me.Rpos)
                    Dim y2 As Double = lpylist.Item(Me.Rpos + 1)
                    Dim yc As Double = 0.5 * (y1 + y2)
                    Dim x1 As Double = lpxlist.Item(Me.Cpos)
                    Dim x2 As Double = lpxlist.Item(Me.Cpos + 1)
                    Dim xc As Double = 0.5 * (x1 + x2)
                    ' The band is 15% of the cell height around its midline. With y1 = 20 and y2 =
                    ' 10, yc = 15 and the band is 1.5, so a centre at 17 is above 16.5 and becomes
                    ' top-aligned.
                    If Eq(t.Center.Y, yc, 0.15 * (Abs(y1 - y2))) Then
                        t.VAlign = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
                    ElseIf t.Center.Y > yc + 0.15 * (Abs(y1 - y2)) Then
                        t.VAlign = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignTop
                    Else
                        t.VAlign = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignBottom
                    End If

                    ' Same 15% rule across the cell width, choosing right above the band and left
                    ' below it.
                    If Eq(t.Center.X, xc, 0.15 * (Abs(x1 - x2))) Then
                        t.HAlign = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
                    ElseIf t.Center.X > xc + 0.15 * (Abs(x1 - x2)) Then
                        t.HAlign = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                    Else
                        t.HAlign = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                    End If
                End If

            End If
        End Sub
    End Class
    Friend Module Intersect2dExtension

        <System.Runtime.CompilerServices.Extension>
        Public Function Dist2d(ByVal pt As Point3d, ByVal p1 As Point3d, ByVal p2 As Point3d, ByRef outval As Double) As Boolean
            Dim projection As Point3d = New Point3d
            Dim check As Boolean = Project2d(pt, p1, p2, projection)
            outval = If(check, Coords.Dist2d(projection, pt), 0)
            Return check
        End Function
        <System.Runtime.CompilerServices.Extension>
        Public Function Project2d(ByVal pt As Point3d, ByVal p1 As Point3d, ByVal p2 As Point3d, ByRef outpt As Point3d) As Boolean
            Dim R As Double = 5 * Math.Max(pt.DistanceTo(p1), pt.DistanceTo(p2))
            Dim pf1 As Point3d = Coords.Polar(pt, Coords.GetAngleTo(p1, p2) + Math.PI / 2, R)
            Dim pf2 As Point3d = Coords.Polar(pt, Coords.GetAngleTo(p1, p2) - Math.PI / 2, R)
            Dim check As Boolean = CrossP(pf1, pf2, p1, p2, outpt)
            Return check
        End Function
        <System.Runtime.CompilerServices.Extension>
        Public Function Cross(ByVal p As Point3d, ByVal p2 As Point3d, ByVal q As Point3d, ByVal q2 As Point3d, Optional ByVal tp As Intersect = Intersect.OnBothOperands) As Point3d()
            Dim intersection As Point3d = New Point3d

            Dim check As Boolean = CrossP(p, p2, q, q2, intersection, tp)
            Return If(check, New Point3d() {intersection}, Nothing)
        End Function
        <System.Runtime.CompilerServices.Extension>
        Public Function CrossP(ByVal p As Point3d, ByVal p2 As Point3d, ByVal q As Point3d, ByVal q2 As Point3d, Optional ByVal tp As Intersect = Intersect.OnBothOperands, Optional ByVal considerCollinearOverlapAsIntersect As Boolean = False) As Boolean
            Dim intersection As Point3d = New Point3d
            Return CrossP(p, p2, q, q2, intersection, tp, considerCollinearOverlapAsIntersect)
        End Function
        <System.Runtime.CompilerServices.Extension>
        Public Function CrossP(ByVal p As Point3d, ByVal p2 As Point3d, ByVal q As Point3d, ByVal q2 As Point3d, ByRef intersection As Point3d, Optional ByVal tp As Intersect = Intersect.OnBothOperands, Optional ByVal considerCollinearOverlapAsIntersect As Boolean = False) As Boolean
            Dim vcross As Vector = New Vector
            Dim check As Boolean = LineSegementsIntersect(p.ToVector, p2.ToVector, q.ToVector, q2.ToVector, vcross, tp, considerCollinearOverlapAsIntersect)
            intersection = vcross.ToPoint3d
            Return check
        End Function
        ''' <summary>
        ''' Returns True as soon as any segment of lsA crosses any segment of lsB within both
        ''' segments' ends.
        ''' </summary>
        Private Function IntersVector(ByVal lsA As List(Of VectorLine), ByVal lsB As List(Of VectorLine)) As Boolean
            For Each la As VectorLine In lsA
                For Each lb As VectorLine In lsB
                    Dim xtmp As Vector = New Vector
                    Dim check As Boolean = LineSegementsIntersect(la.Start, la.End, lb.Start, lb.End, xtmp)
                    If check Then
                        Return True
                    End If
                Next
            Next
            Return False
        End Function
        <System.Runtime.CompilerServices.Extension>
        Public Function ToVector(ByVal p As Point3d) As Vector
            Return New Vector(p.X, p.Y)
        End Function
        <System.Runtime.CompilerServices.Extension>
        Public Function ToPoint3d(ByVal p As Vector) As Point3d
            Dim rt As Point3d = New Point3d(p.X, p.Y, 0)
            Return rt
        End Function
        ''' <summary>
        ''' Solves p + t·r = q + u·s, using Cross as the 2D cross product and * as the dot product.
        ''' For example, p = (0,0), p2 = (2,0), q = (1,-1) and q2 = (1,1) give r = (2,0), s = (0,2)
        ''' and rxs = 4. Then t = 2/4 = 0.5 and u = 2/4 = 0.5, so the intersection is (1,0).
        ''' </summary>
        Private Function LineSegementsIntersect(ByVal p As Vector, ByVal p2 As Vector, ByVal q As Vector, ByVal q2 As Vector, ByRef intersection As Vector, Optional ByVal tp As Intersect = Intersect.OnBothOperands, Optional ByVal considerCollinearOverlapAsIntersect As Boolean = False) As Boolean
            intersection = New Vector
            Dim r As Vector = p2 - p
            Dim s As Vector = q2 - q
            Dim rxs As Double = r.Cross(s)
            Dim qpxr As Double = (q - p).Cross(r)
            ' Collinear case. With the flag set, an overlap returns True, but intersection stays
            ' the zero vector, so callers get no meaningful point here.
            If rxs.IsZero() AndAlso qpxr.IsZero() Then
                If considerCollinearOverlapAsIntersect Then
                    If (0 <= (q - p) * r AndAlso (q - p) * r <= r * r) OrElse (0 <= (p - q) * s AndAlso (p - q) * s <= s * s) Then
                        Return True
                    End If
                End If
                Return False
            End If
            ' Parallel lines that are not collinear never meet.
            If rxs.IsZero() AndAlso Not qpxr.IsZero() Then
                Return False
            End If
            Dim t As Double = (q - p).Cross(s) / rxs
            Dim u As Double = (q - p).Cross(r) / rxs

            Dim check As Boolean = True
            ' The Intersect mode picks which parameters must lie in [0,1]. ExtendThis bounds only
            ' u, the q segment, so p-p2 acts as an infinite line. ExtendArgument, the Else branch,
            ' bounds only t.
            If tp = Intersect.OnBothOperands Then
                check = (0 <= t AndAlso t <= 1 AndAlso 0 <= u AndAlso u <= 1)
            ElseIf tp = Intersect.ExtendBoth Then
                check = True
            ElseIf tp = Intersect.ExtendThis Then
                check = (0 <= u AndAlso u <= 1)
            Else
                check = (0 <= t AndAlso t <= 1)
            End If
            If Not rxs.IsZero() AndAlso check Then
                intersection = p + t * r
                Return True
            End If
            Return False


        End Function
    End Module

    ''' <summary>
    ''' Record of one curve: its id, bounds, centre, vertices, layer, a clone of the curve and the
    ''' straight pieces it explodes into.
    ''' </summary>
    Public Class LineInfor
        Public ObjectId As ObjectId
        Public Extents3d As Extents3d
        Public Layer As String = ""
        Public PTS As List(Of Point3d)
        Public LNS As New List(Of Ln3d)
        Public Center As Point3d
        Public Curve As Curve = Nothing

        Sub New(ByVal db As Curve)
            Me.Curve = TryCast(db.Clone, Curve)
            Me.ObjectId = db.ObjectId
            ' Bounds is a nullable value, so reading Value throws for a curve without extents.
            Me.Extents3d = db.Bounds.Value
            Me.Center = Coords.Center(Me.Extents3d)
            Me.PTS = Curves.ToList(Coords.Coordinates(db))

            Me.Layer = db.Layer
            Dim en As Line = Nothing
            ' Only Line pieces become Ln3d entries; arc and other pieces add no segment. Each
            ' exploded object is disposed once its endpoints are copied.
            For Each obj As Object In Ents.Explode(db)
                en = TryCast(obj, Line)
                If en IsNot Nothing Then
                    Me.LNS.Add(New Ln3d(en.StartPoint, en.EndPoint))
                End If
                If TypeOf obj Is DBObject Then
                    DirectCast(obj, DBObject).Dispose()
                End If
            Next

        End Sub
    End Class
    Friend Module LineInforExtensions

        <System.Runtime.CompilerServices.Extension>
        Public Sub AddCurve(ByVal lns As List(Of LineInfor), ByVal cv As Curve)
            For Each obj As Curve In Ents.Explode(cv)
                Dim lst As New LineInfor(obj)
                lns.Add(lst)
                obj.Dispose()
            Next
        End Sub
        <System.Runtime.CompilerServices.Extension>
        Public Sub AddCurve(ByVal lns As List(Of LineInfor), ByVal cvs As List(Of Entity))
            Dim en As Curve = Nothing
            For Each obj As Entity In cvs
                en = TryCast(obj, Curve)
                If Not en Is Nothing Then
                    AddCurve(lns, en)
                End If
            Next
        End Sub
    End Module

    Public Class Ln3d
        Public Property Length As Double

        Public Property StartPoint As Point3d

        Public Property EndPoint As Point3d
        ''' <summary>
        ''' Length is set only here; later assignments to StartPoint or EndPoint do not recompute
        ''' it.
        ''' </summary>
        Sub New(ByVal p1 As Point3d, ByVal p2 As Point3d)
            Me.StartPoint = p1
            Me.EndPoint = p2
            Me.Length = Me.StartPoint.DistanceTo(Me.EndPoint)
        End Sub
        ''' <summary>
        ''' Walks from StartPoint in steps of Length / n and stops once the next step would pass
        ''' Length by more than a tenth of a step. EndPoint is appended if the last sample is more
        ''' than 0.1·dL from it. For example, Length 10 and n 4 give dL = 2.5 and samples at 0, 2.5,
        ''' 5, 7.5 and 10, since 10 is below 10.25. A zero-length segment or n &lt; 2 returns just
        ''' the two endpoints.
        ''' </summary>
        Public Function GetSamplePoints(n As Integer) As List(Of Point3d)
            Dim pts As New List(Of Point3d)
            If Maths.Eq(StartPoint.DistanceTo(EndPoint), 0, 0.000000001) OrElse n < 2 Then
                pts = New List(Of Point3d) From {StartPoint, EndPoint}
            Else
                Dim dL As Double = Me.Length / n
                Dim v As Vector3d = Me.StartPoint.GetVectorTo(Me.EndPoint).GetNormal() * dL
                Dim i As Integer = 0
                Dim curr As Point3d = Me.StartPoint
                pts.Add(curr)
                While (curr + v).DistanceTo(Me.StartPoint) < Me.Length + 0.1 * dL
                    curr = curr + v
                    pts.Add(curr)
                    i += 1
                End While
                If pts.Last.DistanceTo(Me.EndPoint) > 0.1 * dL Then
                    pts.Add(Me.EndPoint)
                End If
            End If

            Return pts
        End Function
        Public Function CrossP(ByVal thatl3d As Ln3d, ByVal tp As Intersect) As Boolean
            Return Intersect2dExtension.CrossP(Me.StartPoint, Me.EndPoint, thatl3d.StartPoint, thatl3d.EndPoint, tp)
        End Function
        ''' <summary>
        ''' Returns Double.MaxValue when the perpendicular foot lies beyond either end, so points
        ''' past the ends are not measured against the endpoints.
        ''' </summary>
        Public Function Dist2d(ByVal pt As Point3d) As Double
            Dim val As Double = Double.MaxValue
            Dim outval As Double = 0
            If Intersect2dExtension.Dist2d(pt, Me.StartPoint, Me.EndPoint, outval) Then
                val = Math.Min(val, outval)
            End If
            Return val
        End Function

        Public Overrides Function ToString() As String
            Return Me.StartPoint.ToString + " " + Me.EndPoint.ToString
        End Function
        ''' <summary>
        ''' Appends one Line to the current space of the working database in its own committed
        ''' transaction and returns its id.
        ''' </summary>
        Public Function ToDatabase() As ObjectId
            Dim rs As ObjectId = ObjectId.Null
            Dim acCurDb As Database = HostApplicationServices.WorkingDatabase

            Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
                ' Open the current space block table record for write
                Dim acBlkTblRec As BlockTableRecord
                acBlkTblRec = TryCast(acTrans.GetObject(acCurDb.CurrentSpaceId,
                                                OpenMode.ForWrite), BlockTableRecord)

                Dim acLine As Line = New Line(StartPoint, EndPoint)
                rs = acBlkTblRec.AppendEntity(acLine)
                acTrans.AddNewlyCreatedDBObject(acLine, True)

                ' Save the changes and dispose of the transaction
                acTrans.Commit()
            End Using
            Return rs
        End Function
    End Class
    Friend Module Ln3dExtensions
        <System.Runtime.CompilerServices.Extension>
        Public Function ToDatabase(ByVal lns As List(Of Ln3d)) As ObjectIdCollection
            Dim rs As New ObjectIdCollection
            Dim acCurDb As Database = HostApplicationServices.WorkingDatabase
            Dim acBlkTblRec As BlockTableRecord
            Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
                ' Open the current space block table record for write
                acBlkTblRec = TryCast(acTrans.GetObject(acCurDb.CurrentSpaceId,
                                                OpenMode.ForWrite), BlockTableRecord)
                For Each lng3d As Ln3d In lns
                    Dim acLine As Line = New Line(lng3d.StartPoint, lng3d.EndPoint)
                    rs.Add(acBlkTblRec.AppendEntity(acLine))
                    acTrans.AddNewlyCreatedDBObject(acLine, True)
                Next
                ' Save the changes and dispose of the transaction
                acTrans.Commit()
            End Using
            Return rs
        End Function
    End Module
    ''' <summary>
    ''' Rectangular range of zero-based grid rows and columns that form one merged spreadsheet cell.
    ''' </summary>
    Public Class MergeCellInfor
        Public Property StartRow As Integer

        Public Property StartColumn As Integer

        Public Property EndRow As Integer

        Public Property EndColumn As Integer
        Public Function Address() As String
            ' Columns are looked up in AllColumns by zero-based index, and rows are shifted to
            ' one-based. For example, StartRow 0, StartColumn 0, EndRow 1 and EndColumn 2 give
            ' AllColumns(0) + "1:" + AllColumns(2) + "2".
            Return AllColumns(StartColumn) + CStr(1 + StartRow) + ":" + AllColumns(EndColumn) + CStr(1 + EndRow)
        End Function
        ''' <summary>
        ''' Marks every cell found in the range as Used and gathers their texts. rot ends up as the
        ''' rotation of the first text in the last non-empty cell visited, and it is left unchanged
        ''' when the range holds no text.
        ''' </summary>
        Public Function Contents(ByVal table As List(Of CellInfor), ByRef rot As Double) As String
            Dim tmp As New List(Of TextInfor)
            Dim ext As Extents3d

            For row As Integer = Me.StartRow To Me.EndRow
                For col As Integer = Me.StartColumn To Me.EndColumn
                    ' When several cells share a position, only the first one is marked and read.
                    If table.Any(Function(x As CellInfor) x.Rpos = row AndAlso x.Cpos = col) Then
                        Dim c As CellInfor = table.FirstOrDefault(Function(x As CellInfor) x.Rpos = row AndAlso x.Cpos = col)
                        c.Used = True
                        If c.TextList.Any Then
                            tmp.Add(c.TextList)
                            rot = c.TextList.FirstOrDefault.Rotation
                        End If

                    End If
                Next
            Next
            If tmp.Any Then
                ext = tmp.FirstOrDefault.Extents3d
            Else
                Return ""
            End If
            ' The tolerance comes from the first text's extents. For example, a width of 80 and a
            ' height of 20 give 0.000625 × 100 = 0.0625. Texts are sorted by X rounded up to that
            ' step, then top to bottom, and joined with line feeds.
            Dim tol As Double = 0.000625 * (ext.Width() + ext.Height())
            Return String.Join(vbLf, tmp.OrderBy(Function(x As TextInfor) x.Center.X.RoundUp(tol)).ThenBy(Function(x As TextInfor) (-1.0 * x.Center.Y.RoundUp(tol))).Select(Function(x As TextInfor) x.TextString.RemoveWildcard))
        End Function

    End Class

End Namespace
