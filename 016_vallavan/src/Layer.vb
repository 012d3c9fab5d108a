''' <summary>
''' Serializable record pairing a layer name with its colour.
''' </summary>
<Serializable>
Friend Class Layer
    Public Name As String
    Public Color As Color
    Public Sub New(ByVal _name As String, ByVal _color As Color)
        Name = _name
        Color = _color
    End Sub
End Class
