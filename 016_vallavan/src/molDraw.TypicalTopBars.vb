' Draws the typical top bar of each enabled span, with coordinates taken as offsets from the given
' origin. For each enabled entry it draws a hooked end at both bar ends, each with its own label,
' then the main bar line carrying a key string.
Option Explicit On

Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports acadApp = Autodesk.AutoCAD.ApplicationServices.Application
Imports System.Windows.Forms
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.Geometry

Partial Module molDraw

    Public Sub Draw_Bar_Typical_Top(Xo As Double, Yo As Double)

        ' Entries 1 through Span_Num are read, so index 0 of the list is never drawn.
        For i = 1 To Span_Num
            With Bar_Typical_Top_List(i)
                If .B_Status Then
                    Dim x1, x2 As Decimal
                    Dim Y As Decimal
                    Dim strLabel As Integer
                    Dim temp As String
                    Dim s_Fi As Integer
                    x1 = Xo + Bar_Typical_Top_List(i).E_Shape.B_X1
                    x2 = Xo + Bar_Typical_Top_List(i).E_Shape.C_X2
                    Y = Yo + Bar_Typical_Top_List(i).E_Shape.D_Y1
                    strLabel = Bar_Typical_Top_List(i).A_Label
                    s_Fi = SYS_Bar_Typical_Top_Fi
                    ' Key is two-digit quantity, two-digit diameter, then label: quantity 4,
                    ' diameter 16, label 3 gives "04163".
                    temp = .D_Quantity.ToString("00") & .C_Fi.ToString("00") & CStr(.A_Label)
                    ' Left end: slope inward by MD_N and down by SYS_Bar_Ao1, then a vertical
                    ' leader up to the label point.
                    Add_Line(x1, Y, x1 + MD_N, Y - SYS_Bar_Ao1, LA_TC)
                    Add_Line(x1 + MD_N, Y - SYS_Bar_Ao1, x1 + MD_N, Y + SYS_Bar_Ao1 + SYS_DB_H5, LA_KHAC)
                    Add_Bar_Label(x1 + MD_N, Y + SYS_Bar_Ao1 + SYS_DB_H5, strLabel, s_Fi, 2, True)
                    ' Right end mirrors the left, stepping back from x2, so its label is drawn
                    ' with False instead of True.
                    Add_Line(x2, Y, x2 - MD_N, Y - SYS_Bar_Ao1, LA_TC)
                    Add_Line(x2 - MD_N, Y - SYS_Bar_Ao1, x2 - MD_N, Y + SYS_Bar_Ao1 + SYS_DB_H5, LA_KHAC)
                    Add_Bar_Label(x2 - MD_N, Y + SYS_Bar_Ao1 + SYS_DB_H5, strLabel, s_Fi, 2, False)
                    Add_Line_With_XData_And_Key(x1, Y, x2, Y, LA_MC, temp, 12)
                End If
            End With
        Next

    End Sub

End Module
