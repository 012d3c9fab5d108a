Imports System.Runtime.CompilerServices

''' <summary>
''' Reads an enum member back from its name (Khoi3d.Block, keywords, settings, xdata); a name that is
''' none of T's members gives def.
''' </summary>
Public Module EnumExtensions
    <Extension>
    Public Function ToEnum(Of T As Structure)(str As String, Optional def As T = Nothing) As T
        Dim r As T
        If [Enum].TryParse(str, True, r) AndAlso [Enum].IsDefined(GetType(T), r) Then Return r
        Return def
    End Function
End Module
