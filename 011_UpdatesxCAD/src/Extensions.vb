Module Extensions
    ''' <summary>
    ''' A byte count as whole kilobytes in English number format, e.g. 1536000 gives "1,500 KB".
    ''' </summary>
    <Extension()>
    Public Function ToEnglishKb(bytes As Long) As String
        Return (bytes / 1024).ToString("N0", CultureInfo.GetCultureInfo("en-US")) & " KB"
    End Function
End Module
