Namespace Mat_Bang_Dam
''' <summary>
''' Angle constant GiangMong turns its beam direction with (90 * cDegree is a right angle).
''' </summary>
Module sxMath
    ''' <summary>One degree in radians.</summary>
    Public Const cDegree As Double = Math.PI / 180
End Module
End Namespace
