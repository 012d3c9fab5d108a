''' <summary>
''' Holds one shared CadCanvasHelper reference, Nothing until code assigns it.
''' </summary>
Module veCanvas
    Public cad As CadCanvasHelper
End Module
