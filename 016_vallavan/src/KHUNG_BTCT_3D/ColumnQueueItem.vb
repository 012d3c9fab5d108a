' Plain data holder for one queued column, carrying its key, name, quantity, status text and
' per-story steel data.
Imports System
Imports System.Collections.Generic

Namespace KHUNG_BTCT_3D
Public Class ColumnQueueItem
    Public Property ColKey As String
    Public Property DisplayName As String
    Public Property Quantity As Integer
    Public Property TrangThai As String
    ''' <summary>
    ''' Nothing until assigned, so callers must create the dictionary before adding entries.
    ''' </summary>
    Public Property SteelByStory As Dictionary(Of String, SteelColumnStoryData)
End Class
End Namespace
