' Holds slab cells; GetById returns the first cell with that Id, or Nothing.
Namespace KHUNG_BTCT_3D
Public Class SlabCellCollection
    Public Property Cells As New List(Of SlabCell)

    Public Function GetById(id As String) As SlabCell
        Return Cells.FirstOrDefault(Function(c) c.Id = id)
    End Function
End Class
End Namespace
