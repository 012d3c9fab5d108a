' Adds InsertOrAppend to List: indices below Count insert there, and larger ones append at the
' end.
Namespace DuToan
Module ListExtensions
    <System.Runtime.CompilerServices.Extension()>
    Public Sub InsertOrAppend(Of T)(ByVal list As List(Of T), idx As Integer, ByVal item As T)
        If idx < list.Count Then
            list.Insert(idx, item)
        Else
            list.Add(item)
        End If
    End Sub
End Module
End Namespace
