Imports Aga = Autodesk.AutoCAD.Geometry

Namespace Shop_Thep_Dam
''' <summary>
''' Vùng chịu mômen dương
''' </summary>
Public Class Mienchiuluc
  ''' <summary>
  ''' Tọa độ X đầu
  ''' </summary>
  Public Property Start As Double
  ''' <summary>
  ''' Tọa độ X cuối
  ''' </summary>
  Public Property [End] As Double

  ''' <summary>
  ''' New zones count as negative-moment zones unless set otherwise.
  ''' </summary>
  Public Property IsMienAm As Boolean = True

  Public Property Start0 As Double

  Public Property End0 As Double

  Public Property Vitri0 As Double

  Public Property Vitri1 As Double

  Public Function PointInmien(pt As Aga.Point3d) As Boolean
    ' Unlike InMien, a point exactly at Start is outside. With Start 0, X 0 gives False here but
    ' InMien(0) gives True.
    Return pt.X > Start AndAlso pt.X <= [End]
  End Function

  Public Function InMien(x As Double) As Boolean
    Return x >= Start AndAlso x <= [End]
  End Function

End Class
End Namespace
