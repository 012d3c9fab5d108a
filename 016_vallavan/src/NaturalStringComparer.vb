' Orders strings so embedded digit runs compare by numeric value, putting "file9" before "file10";
' each string is split into text and digit pieces compared pairwise.
Imports System.Collections.Generic
Imports System.Text.RegularExpressions
Imports Microsoft.VisualBasic
Imports System
Public Class NaturalStringComparer
    Implements IComparer(Of String)
    ''' <summary>
    ''' The capture group makes Split keep each digit run as its own element: "file10" becomes
    ''' "file", "10", "".
    ''' </summary>
    Private Shared ReadOnly _regex As New Regex("([0-9]+)")
    Public Function Compare(a As String, b As String) As Integer Implements IComparer(Of String).Compare
        ' Nothing sorts before any string.
        If a Is Nothing AndAlso b Is Nothing Then Return 0
        If a Is Nothing Then Return -1
        If b Is Nothing Then Return 1

        Dim aParts() As String = _regex.Split(a)
        Dim bParts() As String = _regex.Split(b)
        Dim len As Integer = Math.Min(aParts.Length, bParts.Length)

        For i As Integer = 0 To len - 1
            If aParts(i) <> bParts(i) Then
                Dim aNum, bNum As Integer
                ' Digit runs too large for Integer fail TryParse and compare as text; equal values
                ' such as "007" and "7" move on.
                If Integer.TryParse(aParts(i), aNum) AndAlso Integer.TryParse(bParts(i), bNum) Then
                    If aNum <> bNum Then Return aNum.CompareTo(bNum)
                Else
                    Dim result As Integer = String.Compare(aParts(i), bParts(i), StringComparison.OrdinalIgnoreCase)
                    If result <> 0 Then Return result
                End If
            End If
        Next

        Dim lenResult As Integer = aParts.Length.CompareTo(bParts.Length)
        ' The ordinal tiebreak stops strings differing only in case or leading zeros from
        ' comparing equal.
        If lenResult = 0 Then Return String.Compare(a, b, StringComparison.Ordinal)
        Return lenResult
    End Function
End Class
