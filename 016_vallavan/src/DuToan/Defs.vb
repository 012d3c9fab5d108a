' Shared display settings: a caption, separator characters, and Excel number formats, where money
' shows no decimals and the others two or more.
Namespace DuToan
Class Defs
    Public Const Caption As String = "ESPRO dự toán 5 phút"
    Public Shared ThousandsSeparator As String = ","
    Public Shared DecimalSeparator As String = "."

    Public Shared MoneyNumberFormat As String = "#,##0"
    Public Shared DMNumberFormat As String = "#,##0.00###"
    Public Shared KLNumberFormat As String = "#,##0.00"

End Class
End Namespace
