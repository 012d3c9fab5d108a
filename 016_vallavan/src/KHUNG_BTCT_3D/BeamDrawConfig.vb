' Holds a fixed set of integer, decimal, string and boolean settings as public auto-implemented
' properties, each starting at the default written beside it. The class has no methods or
' validation, so any value a caller assigns, including zero or negative numbers, is stored
' unchanged and nothing keeps the properties consistent with each other.
Namespace KHUNG_BTCT_3D
Public Class BeamDrawConfig

    ' Basic Drawing Settings
    Public Property DrawScale As Integer = 30

    Public Property CachTinhNeo As Integer = 1


    ' Cover and Length Settings
    Public Property LovTop As Integer = 30

    Public Property LovBottom As Integer = 30

    Public Property LocTop As Integer = 30

    Public Property LocBottom As Integer = 20

    Public Property LodTop As Integer = 30

    Public Property LodBottom As Integer = 20

    Public Property LoAdd As Integer = 10

    ' Bar Division Settings
    Public Property BarDivBottom As Integer = 8

    ''' <summary>
    ''' These three default to 3, 4 and 5, but nothing enforces that order once they are changed.
    ''' </summary>
    Public Property BarDivTop1 As Integer = 3

    Public Property BarDivTop2 As Integer = 4

    Public Property BarDivTop3 As Integer = 5


    ''' <summary>
    ''' Declared Decimal rather than Integer, so a fractional value such as 30.5 is kept exactly.
    ''' </summary>
    Public Property ChieuDaiNoiChong As Decimal = 30

    Public Property TruBTSan As Boolean = True

    ' Typical Bar Settings - Middle
    Public Property TypicalMidH As Integer = 600

    Public Property TypicalMidFi As Integer = 14

    Public Property TypicalMidLen As Integer = 100

    Public Property TypicalMidA As Integer = 400

    Public Property TypicalMidStirrupFi As Integer = 8

    Public Property TypicalMidStirrupA As Integer = 600

    Public Property TypicalTopFi As Integer = 14

    Public Property TypicalTopLen As Integer = 400

    Public Property StirrupSubFi As Integer = 8

    Public Property StirrupSubA As Integer = 600


    ' Other Length Settings
    Public Property ConkeFi As Integer = 25

    Public Property ConkeA1 As Integer = 2000

    Public Property HoopLengthMin As Integer = 150

    Public Property HungbarLeg As Integer = 200

    Public Property BreakAtLength As Integer = 150

    ''' <summary>
    ''' Also Decimal, unlike most of the other lengths here.
    ''' </summary>
    Public Property CoverAo As Decimal = 25

    ' Special Symbols and Notes
    Public Property ASymbol As String = "a"

    ''' <summary>
    ''' Any string is accepted; no set of allowed values is checked here.
    ''' </summary>
    Public Property GhiChuTheDai As String = "DUOI2"

    ' Boolean flags
    Public Property ChongPhinh As Boolean = False

    Public Property DimAddBottom As Boolean = True
End Class
End Namespace
