' Collects drawing content into rectangular regions bounded by grid X and Y values, each held as a
' SteelProfile with its entities and texts. The Add extension walks consecutive Y grid values as
' bands. For each band it takes the line entities whose centers fall inside, finds the X grid
' values on either side of the first one, and gathers the texts within that rectangle. TextInfor
' snapshots a text entity's id, bounds, string, height, color and rotation.
Imports System.Math
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Namespace Tao_Thep
Public Class SteelProfile
    Public Property MergeCellInfor As MergeCellInfor
    ''' <summary>
    ''' d0 and d1 are the X bounds of the region, and h0 and h1 are its Y bounds.
    ''' </summary>
    Public Entities As New List(Of Entity)
    Public TXTS As New List(Of TextInfor)
    Public Property SteelExtents As Extents3d
    Public Property d0 As Double
    Public Property d1 As Double
    Public Property h0 As Double
    Public Property h1 As Double
    Sub New()

    End Sub
    Sub New(ByVal br As BlockReference)
    End Sub
End Class

Module SteelProfileExtensions
    <Runtime.CompilerServices.Extension>
    Sub Add(ss As List(Of SteelProfile), ents As List(Of LineInfor), txts As List(Of TextInfor), lpxlist As List(Of Double), lpylist As List(Of Double))
        ' The loop runs over adjacent pairs of Y values: {0,10,20} gives the bands 0–10 and 10–20.
        For i = 0 To lpylist.Count - 1 - 1
            Dim ents_row = ents.Where(Function(x) Maths.Inside(x.Center.Y, lpylist(i), lpylist(i + 1))).ToList
            If ents_row.Count > 0 Then
                ents.Remove(ents_row)
                Dim ss_1 As New SteelProfile
                ' The X bounds bracket the first entity's center by list order. With {0,50,100}
                ' and a center X of 60, d0=50 and d1=100; a missing neighbour gives 0.
                ss_1.d0 = lpxlist.LastOrDefault(Function(x) x < ents_row(0).Center.X)
                ss_1.d1 = lpxlist.FirstOrDefault(Function(x) x > ents_row(0).Center.X)
                ss_1.h0 = lpylist(i)
                ss_1.h1 = lpylist(i + 1)
                ss_1.Entities = ents_row.Select(Function(x) CType(x.Curve, Entity)).ToList
                ss_1.SteelExtents = New Extents3d(New Point3d(ss_1.d0, ss_1.h1, 0), New Point3d(ss_1.d1, ss_1.h0, 0))
                ' Texts are assigned by center point, so one text can match several regions if
                ' regions overlap.
                ss_1.TXTS = txts.Where(Function(x) Maths.Inside(x.Center.X, ss_1.d0, ss_1.d1) AndAlso Maths.Inside(x.Center.Y, ss_1.h1, ss_1.h0)).ToList
                ss.Add(ss_1)
            End If
        Next
    End Sub
End Module
''' <summary>
''' Class chứ thông tin text
''' </summary>
Public Class TextInfor
    Public ObjectId As ObjectId
    Public Extents3d As Extents3d
    Public TextString As String = ""
    Public Property Center As Point3d
    Public Height As Double = 0
    Public Property IsDimension As Boolean
    Public Property HAlign As Microsoft.Office.Interop.Excel.XlHAlign
    Public Property VAlign As Microsoft.Office.Interop.Excel.XlVAlign
    Public Rotation As Double = 0
    Public ColorIndex As Integer = 7
    ''' <summary>
    ''' db.Bounds.Value throws when the entity has no bounds, so only entities with extents can be
    ''' passed in.
    ''' </summary>
    Sub New(ByVal db As Entity)
        ObjectId = db.ObjectId
        Extents3d = db.Bounds.Value
        TextString = Ents.Textstring(db, Nothing)
        Center = Extents3d.Center
        Height = Ents.TextHeight(db, 0)
        ColorIndex = db.ColorIndex
        Dim t As DBText = Nothing
        Dim m As MText = Nothing
        t = TryCast(db, DBText)
        ' Rotation is read from DBText or MText and otherwise stays 0. Both alignments default to
        ' centered.
        If t IsNot Nothing Then
            Rotation = t.Rotation
        Else

            m = TryCast(db, MText)
            If m IsNot Nothing Then
                Rotation = m.Rotation
            End If

        End If
        HAlign = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
        VAlign = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
    End Sub
End Class
End Namespace
