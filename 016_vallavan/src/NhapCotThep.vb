''' <summary>
''' Plain data holder of auto-implemented properties, mostly Double plus one String and one Boolean,
''' alongside a class that only nests a four-value enum.
''' </summary>
Public Class CotDocInfo
    Public Property Htang As Double
    Public Property Xcot As Double
    Public Property Ycot As Double
    Public Property Hdam As Double
    Public Property Hsan As Double
    Public Property fa As Double
    Public Property fabs As Double
    Public Property slfax As Double
    Public Property slfay As Double
    Public Property faDai As Double
    Public Property Adai2Dau As Double
    Public Property AdaiGiua As Double
    Public Property AdaiBS As Double
    Public Property AdaiChan As Double
    Public Property TenCK As String
    Public Property SLCK As Double
    Public Property KieuNoi As Double
    Public Property CotGiua As Boolean
    Public Property DNoi As Double
    Public Property L2DoanNoi As Double
End Class

Public Class NoiCot
    ''' <summary>
    ''' Values start at 1, so an unassigned variable of this type holds 0, which matches no named
    ''' member.
    ''' </summary>
    Public Enum KieuNoiEnum
        NoiSoleChanCot = 1
        NoiSoleGiuaCot = 2
        NoiChanCot = 3
        NoiGiuaCot = 4
    End Enum
End Class
