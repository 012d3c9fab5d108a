' Holds one bar's properties and stores them as XData under the application name XName on a
' database object. SaveTo writes SH, DK, SL and A in that order, and ReadFrom reads them back from
' positions 1 to 4, because an XData list begins with the application name.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports vallavan.Mat_Bang_Dam
Imports vallavan.PR_Tool

Namespace Shop_Thep_Dam

Public Class SteelItem
    Public Const XName As String = "vallaVan.SteelItem.Curve"
    Public Const XNote As String = "MIVELIA.TTH.NOTE"
    Public Property DK As Integer = 1
    Public Property SL As Integer = 1
    Public Property SH As String = ""
    Public Property A As Double = 150

    Public Property ObjectIds As New List(Of ObjectId)
    Public Property Point3ds As New List(Of Point3d)
    Public Sub SaveTo(d As DBObject)
        Xdatas.AddXdata(d, XName, SH, DK, SL, A)
    End Sub

    ''' <summary>
    ''' SL is copied into both SL1 and SLA; A is not copied.
    ''' </summary>
    Sub Update(pp As Mat_Bang_Dam.SteelInfor, Optional ByVal suffix As String = "")
        pp.SH = Me.SH & suffix
        pp.DK = Me.DK
        pp.SL1 = Me.SL
        pp.SLA = Me.SL

    End Sub

    Sub Update(pp As PR_Tool.PointProfile)
        Update(pp.SteelInfor, "")
    End Sub

    Public Shared Function ReadFrom(d As DBObject) As SteelItem
        Dim kq As ResultBuffer = d.GetXDataForApplication(XName)
        If kq IsNot Nothing Then
            Dim v = kq.AsArray
            ' With no XData or fewer than five values, defaults are returned; a non-numeric entry
            ' makes CInt or CDbl throw.
            If v.Length < 5 Then
                Return New SteelItem()
            End If
            Dim n As New SteelItem With {
            .SH = v(1).Value.ToString(),
            .DK = CInt(v(2).Value.ToString()),
            .SL = CInt(v(3).Value.ToString()),
            .A = CDbl(v(4).Value.ToString())
            }
            Return n
        End If
        Return New SteelItem
    End Function

    ''' <summary>
    ''' The clone gets new empty ObjectIds and Point3ds lists.
    ''' </summary>
    Friend Function Clone() As SteelItem
        Dim n As New SteelItem
        n.A = Me.A
        n.DK = Me.DK
        n.SH = Me.SH
        n.SL = Me.SL

        Return n
    End Function
End Class

End Namespace
