' Keeps one floor panel tied to a DBText label: name, thickness, prefix, note and boundary points.
' The constructor loads these from the label's extended data stored under XName, and SaveTo writes
' them back in the same order. IsMatchTo compares two panels' shapes by area, perimeter and
' shifted outline points.
Imports System.Collections.Generic
Imports System.Linq
Imports System.Runtime.InteropServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports sxcad.AutocadHelper
Imports sxcad.MathHelper
Imports acadApp = Autodesk.AutoCAD.ApplicationServices.Application
Namespace Mat_bang_dam
''' <summary>
''' Ô Sàn
''' </summary>
Public Class FloorInfor
    Inherits Object
    Public Const XName As String = "MIVELIA.CDS.FLO"
    Public Curve As Curve
    Public DBText As DBText

    Public Name As String = "S"
    Public Thick As Double = 0
    Public Prefix As String = "S"
    Public Note As String = ""

    Public Coordinates As New List(Of Point3d)
    Public Centroid As Point3d = Point3d.Origin
    Public Count As Integer = 1
    Friend Property Rectangle As Rectangle
    Public Drawn As Boolean = False
    Public IsCount As Boolean = False
    Public S As Double = 0
    Public P As Double = 0
    Public Sub New()
    End Sub
    Public Sub New(txt As DBText)
        DBText = txt
        Name = txt.TextString
        Dim rxb = txt.GetXDataForApplication(XName)
        If rxb IsNot Nothing Then
            Dim values = rxb.AsArray
            ' With fewer than eight entries no point can be present, so the whole record is
            ' ignored and the default values stay.
            If values.Length > 7 Then
                Thick = CDbl(values(1).Value)
                Prefix = CStr(values(2).Value)
                Note = CStr(values(3).Value)

                Coordinates = New List(Of Point3d)
                ' Every entry from index 7 on must hold a Point3d.
                For i = 7 To values.Length - 1
                    Coordinates.Add(DirectCast(values(i).Value, Point3d))
                Next
            End If
        End If
    End Sub
    Public Sub SaveTo(txt As DBText)
        txt.TextString = Name
        ' The three fixed strings fill the slots between the note and the points, which the
        ' constructor skips.
        Dim rbx As ResultBuffer = Xdatas.InitXdata(XName, Thick, _
          Prefix, Note,
          "A",
          "B",
          "C"
          )
        For Each pt In Coordinates
            rbx.Add(New TypedValue(1010, pt))
        Next
        txt.XData = rbx
    End Sub
    Public Function IsMatchTo(that As FloorInfor) As Boolean
        If Me Is that Then Return True
        If Maths.Eq(Me.Curve.Area, that.Curve.Area, 0.1) AndAlso Maths.Eq(Curves.Length(Curve), Curves.Length(that.Curve), 0.1) Then
            Dim vt = that.Centroid.GetVectorTo(Centroid)
            Dim m = Matrix3d.Displacement(vt)
            ' Each stored point of the other panel is moved by the centroid difference, so with
            ' that.Centroid at (0,0) and Centroid at (5,0) the point (1,1) becomes (6,1); any
            ' moved point farther than 1 from this curve rejects the match.
            Dim NotMatch = that.Coordinates.Any(Function(x) TimGiaoCat.MinDist(Me.Curve, x.TransformBy(m), False) > 1)
            If Not NotMatch Then Return True
        End If
        Return False
    End Function
End Class
End Namespace
