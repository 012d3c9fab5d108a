' Puts one piece of text into a grid cell, given the grid line coordinates, and for dimension text
' works out its alignment inside that cell. The lookups treat lpylist as ordered top to bottom and
' lpxlist as left to right.
Imports Microsoft.Office.Interop.Excel
Imports vallavan.Mat_Bang_Dam.TimGiaoCat
Namespace Tao_Thep
Public Class CellInfor
    Public Property Order As Integer
    Public Property Rpos As Integer
    Public Property Cpos As Integer
    Public TextList As New List(Of TextInfor)
    Public Property Used As Boolean

    Public Sub New(ByVal t As TextInfor, ByVal lpxlist As List(Of Double), ByVal lpylist As List(Of Double))
        Me.TextList = New TextInfor() {t}.ToList
        Used = False
        Dim pt = t.Center
        Rpos = Math.Max(0, lpylist.Where(Function(x) x > pt.Y).Count - 1)
        Cpos = Math.Max(0, lpxlist.Where(Function(x) x < pt.X).Count - 1)
        Dim TyLe As Double = 0.15
        ' Alignment needs lines on both sides of the cell, so text in the last row or column keeps
        ' its current alignment.
        If t.IsDimension AndAlso Rpos < lpylist.Count - 1 AndAlso Cpos < lpxlist.Count - 1 Then
            Dim top As Double = lpylist(Rpos)
            Dim bot As Double = lpylist(Rpos + 1)
            Dim ym = (top + bot) * 0.5
            Dim lef As Double = lpxlist(Cpos)
            Dim rig As Double = lpxlist(Cpos + 1)
            Dim xm = (lef + rig) * 0.5
            ' Maths.Eq gets a tolerance of 15% of the cell height, 3 units for a 20-high cell;
            ' centres above that band are Top, and all others are Bottom.
            If Maths.Eq(t.Center.Y, ym, TyLe * (top - bot).Abs) Then
                t.VAlign = XlVAlign.xlVAlignCenter
            ElseIf t.Center.Y > ym + TyLe * (top - bot).Abs Then
                t.VAlign = XlVAlign.xlVAlignTop
            Else
                t.VAlign = XlVAlign.xlVAlignBottom
            End If
            ' The same rule applies horizontally, using 15% of the cell width, with anything right
            ' of the band mapped to Right.
            If Maths.Eq(t.Center.X, xm, TyLe * (lef - rig).Abs) Then
                t.HAlign = XlHAlign.xlHAlignCenter
            ElseIf t.Center.X > xm + TyLe * (lef - rig).Abs Then
                t.HAlign = XlHAlign.xlHAlignRight
            Else
                t.HAlign = XlHAlign.xlHAlignLeft
            End If
        End If
    End Sub
End Class
End Namespace
