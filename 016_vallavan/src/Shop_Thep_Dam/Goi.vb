' Describes a support located at an X coordinate, together with its extents and width. The width
' comes from the combined extents of polylines, is zero for a single point, or is left unset.
' IsCot treats wider supports as columns, and DrawGoi draws only those.
Imports Adb = Autodesk.AutoCAD.DatabaseServices
Imports Aga = Autodesk.AutoCAD.Geometry

Namespace Shop_Thep_Dam
''' <summary>
''' Tọa độ gối
''' </summary>
Public Class Goi
  ''' <summary>
  ''' Tọa độ gối X
  ''' </summary>
  Public Property Xvalue As Double

  ''' <summary>
  ''' Miền cột
  ''' </summary>
  Public Property Extents As Adb.Extents3d

  Public Property Length As Double

  Public ReadOnly Property IsCot As Boolean
    Get
      ' For example, a Length of 4 counts as a column, while 3 does not.
      Return Length > 3
    End Get
  End Property

  Sub New(ls As List(Of Adb.Polyline))
    ' Length is the combined width of the polylines, and Xvalue is the X of their centre.
    Dim ext = ls.GetExtentsAll
    Extents = ext
    Length = Mat_Bang_Dam.GeometryExtensions.Width(ext)
    Xvalue = Extents3dExt.GetCenter(ext).X
  End Sub

  Sub New()
  End Sub

  ''' <summary>
  ''' A point gives zero-size extents and Length 0, so IsCot is False and DrawGoi returns Nothing.
  ''' </summary>
  Sub New(pt As Aga.Point3d)
    Xvalue = pt.X
    Extents = New Adb.Extents3d(pt, pt)
    Length = 0
  End Sub

  Public Shared xBearing As String = "vallaVan.Bearing"
  Public Shared Layer As String = "vallaVan.Bearing"

  Public Function DrawGoi() As Adb.Polyline
    Dim plot As Adb.Polyline = Nothing
    If IsCot Then
      plot = New Adb.Polyline
      ' The two vertices are the min and max corners flattened onto the XY plane, giving a
      ' diagonal across the extents, drawn in color 2 on layer "0".
      plot.AddVertexAt(0, Extents.MinPoint.Convert2d(New Aga.Plane), 0, 0, 0)
      plot.AddVertexAt(1, Extents.MaxPoint.Convert2d(New Aga.Plane), 0, 0, 0)
      plot.ColorIndex = 2
      plot.Layer = "0"
    End If
    Return plot
  End Function

End Class
End Namespace
