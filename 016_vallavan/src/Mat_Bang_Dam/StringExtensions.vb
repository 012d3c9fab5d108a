Imports System.Runtime.CompilerServices

Namespace Mat_Bang_Dam
''' <summary>
''' Text helpers the plan, rebar and shop code calls as Mat_Bang_Dam.StringExtensions or as extensions of
''' String. Comparisons ignore case.
''' </summary>
Public Module StringExtensions
    ''' <summary>The text contains one of strs, ignoring case.</summary>
    <Extension()>
    Public Function Any(str As String, ParamArray strs As Object()) As Boolean
        Return ThuVienScale.ThuVien_Scale.Any(str, strs)
    End Function

    ''' <summary>Removes every occurrence of each of strs.</summary>
    <Extension()>
    Public Function [Rem](str As String, ParamArray strs As String()) As String
        If str Is Nothing Then Return Nothing
        For Each s In strs.Where(Function(x) Not String.IsNullOrEmpty(x))
            str = str.Replace(s, "")
        Next
        Return str
    End Function

    <Extension()>
    Public Function Left(str As String, n As Integer) As String
        Return Strings.Left(If(str, ""), n)
    End Function

    <Extension()>
    Public Function Right(str As String, n As Integer) As String
        Return Strings.Right(If(str, ""), n)
    End Function

    <Extension()>
    Public Function Join(strs As IEnumerable(Of String), separator As String) As String
        Return String.Join(separator, If(strs, New String() {}))
    End Function

    ''' <summary>The digits at the end of the text: "A-12" gives "12", "D16" gives "16"; none gives "".</summary>
    <Extension()>
    Public Function GetIncrement(str As String) As String
        Return Text.RegularExpressions.Regex.Match(If(str, ""), "\d+$").Value
    End Function

    ''' <summary>ThuVien_Scale.SplitDefault with its default separators (X, x, *, comma, space).</summary>
    <Extension()>
    Public Function SplitDefault(str As String, Optional so As StringSplitOptions = StringSplitOptions.None) As List(Of String)
        Return ThuVienScale.ThuVien_Scale.SplitDefault(str, so)
    End Function

    Public Function Mid(str As String, start As Integer, Optional length As Integer = -1) As String
        Return If(length < 0, Strings.Mid(If(str, ""), start), Strings.Mid(If(str, ""), start, length))
    End Function

    ''' <summary>
    ''' The numbers between the separators (or, with none given, between spaces, commas, semicolons and x):
    ''' "16a200".SplitToDouble("a") gives 16, 200. A part that is no number gives 0.
    ''' </summary>
    <Extension()>
    Public Function SplitToDouble(str As String, ParamArray separators As String()) As List(Of Double)
        Return Parts(str, separators).Select(Function(x) Val(x)).ToList()
    End Function

    ''' <summary>As SplitToDouble, but parts that hold no number are left out.</summary>
    <Extension()>
    Public Function SplitToDoubleExtra(str As String, ParamArray separators As String()) As List(Of Double)
        Return Parts(str, separators).Where(Function(x) IsNumeric(x)).Select(Function(x) CDbl(x)).ToList()
    End Function

    Private Function Parts(str As String, separators As String()) As IEnumerable(Of String)
        Dim seps = If(separators Is Nothing OrElse separators.Length = 0, {" ", ",", ";", "x", "X"}, separators)
        Return If(str, "").Split(seps, StringSplitOptions.RemoveEmptyEntries).Select(Function(x) x.Trim())
    End Function
    ''' <summary>The bar-cutting reporter's jalviRen IsTrue: the text holds "true", "yes", "y" or "1", ignoring case (the
    ''' Yes/No boxes and the 0/1 xdata flags).</summary>
    <Extension()>
    Public Function IsTrue(str As String) As Boolean
        Return jalviRen.Regs.IsTrue(str)
    End Function

    ''' <summary>String.Split by a whole separator text, as str.Split(vbTab, StringSplitOptions.None) is called.</summary>
    <Extension()>
    Public Function Split(str As String, separator As String, options As StringSplitOptions) As String()
        Return If(str, "").Split({separator}, options)
    End Function
    <Extension()>
    Public Function NotNullOrEmptyString(str As String) As Boolean
        Return Not String.IsNullOrEmpty(str)
    End Function
End Module
End Namespace
