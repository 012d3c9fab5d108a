' Extension helpers for Double: rounding to a step or to a number of decimal places, tolerance
' comparisons, and formatting decimal degrees as a D.MMSS string. Each function is a pure
' calculation on its arguments. Only IsZero uses the shared Epsilon constant.
Namespace Tao_Thep
Module DoubleExtensions
    ' Define a constant for epsilon
    Private Const Epsilon As Double = 1.0E-10
    <System.Runtime.CompilerServices.Extension()>
    Public Function Remain(ByVal a As Double, ByVal b As Double) As Double
        ' Subtracts the nearest whole multiple of b, so the result falls between -b/2 and b/2.
        ' Remain(370, 360) gives 10 and Remain(190, 360) gives -170. Math.Round's default sends a
        ' ratio of exactly .5 to the even neighbour, so Remain(180, 360) stays 180.
        Return a - b * Math.Round(a / b)
    End Function
    ' Check if a double is zero
    <System.Runtime.CompilerServices.Extension()>
    Public Function IsZero(ByVal d As Double) As Boolean
        ' The comparison is strict, so a magnitude of exactly 1E-10 does not count as zero.
        Return Math.Abs(d) < Epsilon
    End Function
    <System.Runtime.CompilerServices.Extension()>
    Public Function HasValue(ByVal value As Double) As Boolean
        ' False for NaN and for either infinity, true for every finite number.
        Return Not Double.IsNaN(value) AndAlso Not Double.IsInfinity(value)
    End Function
    <System.Runtime.CompilerServices.Extension()>
    Public Function ToDegMinSec(ByVal decimal_degrees As Double) As String
        Dim min As Double
        Dim sec As Double
        ' Example: 12.5125 gives 30.75 minutes, then 45 seconds. After flooring, min*100+sec is
        ' 3045, so the result is "12.3045", with minutes and seconds packed into four digits.
        min = (decimal_degrees - Math.Floor(decimal_degrees)) * 60.0
        sec = (min - Math.Floor(min)) * 60.0
        min = Math.Floor(min)
        sec = Math.Floor(sec)
        Return Math.Floor(decimal_degrees).ToString & "." & (min * 100.0 + sec).ToString("0000")
    End Function
    <System.Runtime.CompilerServices.Extension()>
    Public Function RoundByNumber(ByVal d As Double, Optional ByVal n As Double = 1) As Double
        ' A step of 0 returns d unchanged; otherwise d snaps to the nearest multiple of n, e.g. 17
        ' with n=5 gives Round(3.4)*5 = 15.
        If n = 0 Then Return d
        Return Math.Round(d / n) * n
    End Function
    <System.Runtime.CompilerServices.Extension()>
    Public Function RoundDown(ByVal d As Double, Optional ByVal n As Double = 1) As Double
        ' A step of 0 falls back to a plain floor; with n=5, 17 gives 15 and -17 gives
        ' Floor(-3.4)*5 = -20.
        If n = 0 Then Return Math.Floor(d)
        Return Math.Floor(d / n) * n
    End Function
    <System.Runtime.CompilerServices.Extension()>
    Public Function RoundUp(ByVal d As Double, Optional ByVal n As Double = 1) As Double
        ' A step of 0 falls back to a plain ceiling; 17 with n=5 gives Ceiling(3.4)*5 = 20.
        If n = 0 Then Return Math.Ceiling(d)
        Return Math.Ceiling(d / n) * n
    End Function
    <System.Runtime.CompilerServices.Extension()>
    Public Function ToString(ByVal d As Double, ByVal n As Integer) As String
        Return Math.Round(d, n).ToString
    End Function
    <System.Runtime.CompilerServices.Extension()>
    Public Function Sqr(ByVal d As Double) As Double
        Return d * d
    End Function
    <System.Runtime.CompilerServices.Extension()>
    Public Function Floor(ByVal d As Double) As Double
        Return Math.Floor(d)
    End Function
    <System.Runtime.CompilerServices.Extension()>
    Public Function Ceiling(ByVal d As Double) As Double
        Return Math.Ceiling(d)
    End Function
    <System.Runtime.CompilerServices.Extension()>
    Public Function Abs(ByVal d As Double) As Double
        Return Math.Abs(d)
    End Function
    <System.Runtime.CompilerServices.Extension()>
    Public Function Abs(ByVal d As Integer) As Double
        Return Math.Abs(d)
    End Function
    <System.Runtime.CompilerServices.Extension()>
    Public Function RoundTo(ByVal d As Double, ByVal i As Integer) As Double
        ' A negative i rounds to tens, hundreds and so on: i=-2 gives n=100, so 1234 becomes
        ' Round(12.34)*100 = 1200.
        If i >= 0 Then Return Math.Round(d, i)
        Dim n As Double = 10 ^ (-i)
        Return Math.Round(d / n, 0) * n
    End Function
    <System.Runtime.CompilerServices.Extension()>
    Public Function Simple(ByVal d As Double, ByVal i As Integer) As String
        Return Math.Round(d, i).ToString()
    End Function
    <System.Runtime.CompilerServices.Extension()>
    Public Function EqualWith(ByVal a As Double, ByVal value As Double, Optional ByVal epxilon As Double = 0.1) As Boolean
        ' The interval is open: with the default tolerance 0.1, 5.05 counts as equal to 5 while
        ' 5.2 does not, and a value exactly epxilon away is not equal.
        EqualWith = a > (value - epxilon) AndAlso a < value + epxilon
    End Function
End Module
End Namespace
