Imports Autodesk.AutoCAD.DatabaseServices

Namespace Shop_Thep_Dam
''' <summary>
''' The single-id clone that MienChiuLucExts and cmdAddSteelManual call: a copy kept out of the drawing.
''' </summary>
Partial Public Module GroupObjects
    ''' <summary>A clone of the object of id, or Nothing when it is not a T.</summary>
    <System.Runtime.CompilerServices.Extension>
    Public Function Clone(Of T As DBObject)(id As ObjectId) As T
        Return TryCast(MIVELIA_Clone.MIVELIA.Clone(id), T)
    End Function
End Module
End Namespace
