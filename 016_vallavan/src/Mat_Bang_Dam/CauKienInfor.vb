' Groups a block reference with its name text, quantity text and list of SteelInfor entries.
Imports Autodesk.AutoCAD.DatabaseServices
Namespace Mat_Bang_Dam
Public Class CauKienInfor
    Public BlockReference As BlockReference
    Public Property TenCK As String
    Public Property SoluongCK As String
    Public Property Steels As List(Of SteelInfor)

End Class
End Namespace
