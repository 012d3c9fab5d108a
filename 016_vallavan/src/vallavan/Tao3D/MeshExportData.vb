Namespace Global.vallavan.Tao3D
''' <summary>
''' Plain holder with no validation; every property stays zero or Nothing until set.
''' </summary>
Public Class MeshExportData
    ' Identificador único de tipo (nombre del bloque para blocks, layer para muros)
    Public Property TypeKey As String

    ' Nivel
    Public Property LevelElevation As Double
    ''' <summary>
    ''' Set separately from LevelElevation; nothing here keeps the two consistent.
    ''' </summary>
    Public Property LevelName As String

    ' Nombre del componente (Proxy.Name del bloque)
    Public Property ElementName As String

    ' Centroide del elemento
    Public Property CenterX As Double
    Public Property CenterY As Double
    Public Property CenterZ As Double

    ' Dimensiones del elemento
    Public Property WidthX As Double  ' Ancho (dimensión en X)
    Public Property WidthY As Double  ' Profundidad (dimensión en Y)
    Public Property HeightZ As Double  ' Altura (dimensión en Z)

    ' Volumen total
    Public Property Volume As Double

    ' Área de encofrado
    Public Property FormworkArea As Double
End Class
End Namespace
