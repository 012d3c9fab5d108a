Namespace DuToan
''' <summary>String helpers of the estimate: comparison ignoring case, and text without Vietnamese marks.</summary>
Module Strs
    ''' <summary>True when both are equal ignoring case and the spaces around them.</summary>
    Public Function Eq(a As String, b As String) As Boolean
        Return String.Equals((a & "").Trim, (b & "").Trim, StringComparison.OrdinalIgnoreCase)
    End Function

    ''' <summary>"Bê tông đá" gives "Be tong da".</summary>
    Public Function RemoveUnicode(s As String) As String
        Dim sb As New System.Text.StringBuilder
        For Each c As Char In (s & "").Normalize(System.Text.NormalizationForm.FormD)
            If Globalization.CharUnicodeInfo.GetUnicodeCategory(c) <> Globalization.UnicodeCategory.NonSpacingMark Then sb.Append(c)
        Next
        Return sb.ToString.Replace("đ"c, "d"c).Replace("Đ"c, "D"c)
    End Function
End Module
End Namespace
