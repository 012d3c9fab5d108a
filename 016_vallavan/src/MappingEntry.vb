''' <summary>
''' Holds a source and destination block pair, shown as "source → destination" text.
''' </summary>
Public Class MappingEntry
    Public Property SrcBlock As String
    Public Property DstBlock As String
    Public Overrides Function ToString() As String
        Return SrcBlock & " → " & DstBlock
    End Function
End Class
