' Holds an AutoCAD color index together with its display label and a WPF brush built from the
' given RGB bytes.
Imports Autodesk.AutoCAD.EditorInput
Imports System.Windows.Media

Public Class AciColorItem
    Public Property Index As Integer
    Public Property Label As String
    Public Property Brush As SolidColorBrush
    Public Sub New(idx As Integer, lbl As String, r As Byte, g As Byte, b As Byte)
        Index = idx : Label = lbl : Brush = New SolidColorBrush(Color.FromRgb(r, g, b))
    End Sub
End Class
