' Shared numeric and text helpers: angle constants, min/max and range tests, a tolerance
' comparison, parsers that fall back to a default, and two routines that produce the next value of
' a numbered or alphanumeric code. The only mutable module state is the single Random used by
' GetRandomNumber.
Namespace lorlaVik
Module Maths
    Public Const PI As Double = 3.1415926535897931
    ''' <summary>
    ''' Angles in radians: Pi05 is 90 degrees, Pi45 45, Pi135 135, Pi15 270 and Pi2 a full turn.
    ''' </summary>
    Public Const Pi05 As Double = PI / 2
    Public Const Pi45 As Double = PI / 4
    Public Const Pi135 As Double = 3 * PI / 4
    Public Const Pi15 As Double = 3 * PI / 2
    Public Const Pi2 As Double = 2 * PI


    ''' <summary>
    ''' Uses LINQ Max, so calling it with no arguments throws InvalidOperationException; Min behaves
    ''' the same.
    ''' </summary>
    Public Function Max( ByVal ParamArray values As Double()) As Double
        Return values.Max()
    End Function

    Public Function Min( ByVal ParamArray values As Double()) As Double
        Return values.Min
    End Function

    ''' <summary>
    ''' Inclusive on both ends and independent of bound order, so Inside(5, 10, 0) is True.
    ''' </summary>
    Public Function Inside(ByVal a As Double, ByVal val1 As Double, ByVal val2 As Double) As Boolean
        Return (a <= Math.Max(val1, val2)) AndAlso (a >= Math.Min(val1, val2))
    End Function

    ''' <summary>
    ''' Both bounds are strict, so the difference must be less than epxilon; with the default,
    ''' Eq(1.05, 1) is True.
    ''' </summary>
    Public Function Eq(ByVal a As Double, ByVal value As Double, Optional ByVal epxilon As Double = 0.1) As Boolean
        Return a > value - epxilon AndAlso a < value + epxilon
    End Function

    Public Function Abs(ByVal d As Double) As Double
        Return Math.Abs(d)
    End Function

    ''' <summary>
    ''' One generator is reused by every call instead of being created per call.
    ''' </summary>
    Private ReadOnly random As New Random()

    Public Function GetRandomNumber(ByVal minimum As Double, ByVal maximum As Double) As Double
        ' NextDouble lies in [0, 1), so the result lies in [minimum, maximum).
        Return random.NextDouble() * (maximum - minimum) + minimum
    End Function

    Public Function IsDouble( ByVal obj As Object) As [Boolean]
        Dim d As Double = 0
        ' A Nothing argument throws through ToString rather than returning False.
        Return Double.TryParse(obj.ToString(), d)
    End Function

    Public Function IsInteger( ByVal obj As Object) As [Boolean]
        Dim i As Integer = 0
        Return Integer.TryParse(obj, i)
    End Function

    ''' <summary>
    ''' Increments the last run of digits while keeping its zero-padded width, e.g. "A009B" gives
    ''' "A010B", "A10" with -1 gives "A09", and "ABC" (no digits) gives "ABC1". Results below zero
    ''' are clamped to 0.
    ''' </summary>
    Public Function Increase(ByVal text As String, Optional increment As Integer = 1) As String
        If (From n In text Where Char.IsNumber(n)).Count = 0 Then
            Return text & "1"
        End If
        If increment = 0 Then Return text

        ' Works on the reversed text so the trailing non-digit suffix (_text) and the digit run
        ' before it can be taken with TakeWhile.
        Dim tmp As String = New String(text.Reverse.ToArray)
        Dim _text As String = New String((From n In tmp.TakeWhile(Function(n) Char.IsNumber(n) = False) Select n).ToArray)
        Dim number_1 As String = New String((From n In tmp.Skip(_text.Length).TakeWhile(Function(n) Char.IsNumber(n)) Select n).Reverse.ToArray)
        ' Leading zeros of the run, never including its last digit, so "000" keeps a single "0" as
        ' the number.
        Dim number_zero As String = New String((From n In number_1.Substring(0, number_1.Length - 1) Take While n.Equals("0"c)).ToArray)
        Dim end_text As String = tmp.Substring(_text.Length + number_1.Length)

        ' A digit run too long for Integer makes Parse throw OverflowException.
        Dim cNumber As Integer = Integer.Parse(number_1)
        Dim cIncrease = cNumber + increment
        If cIncrease < 0 Then cIncrease = 0
        number_1 = cIncrease.ToString
        Dim _end As New System.Text.StringBuilder
        _end.Append(_text)
        _end.Append(New String(number_1.Reverse.ToArray))
        ' When the number gains digits (9 to 10) that many padding zeros are dropped; when it
        ' loses digits (10 to 9) zeros are added so the width stays the same.
        Dim dif = number_1.Length - cNumber.ToString.Length
        If dif > 0 Then
            If number_zero.Length > 0 Then number_zero = number_zero.Remove(0, Math.Min(number_zero.Length, dif))
        ElseIf dif < 0 Then
            For i As Integer = 0 To cNumber.ToString.Length - cIncrease.ToString.Length - 1
                number_zero &= "0"
            Next
        End If
        _end.Append(number_zero)
        _end.Append(end_text)
        Return New String(_end.ToString.Reverse.ToArray)
    End Function

    Public Function CFloat( ByVal obj As Object, ByVal def As Single) As Single
        Dim k As Single = def
        If obj Is Nothing Then Return def

        Try
            If Not Single.TryParse(obj.ToString, k) Then k = def
        Catch
        End Try

        Return k
    End Function
    Public Function CDouble(ByVal obj As Object, Optional ByVal def As Double = 0) As Double
        If obj Is Nothing Then Return def
        Try
            Dim k As Double = def
            If Not Double.TryParse(obj.ToString, k) Then k = def
            Return k
        Catch
            Return def
        End Try
    End Function
    Public Function ToDouble ( ByVal obj As String, Optional def As Double = 0) As Double
        If obj Is Nothing Then Return def
        Dim k As Double = def
        Try

            If Not Double.TryParse(obj.ToString, k) Then k = def

        Catch
        End Try
        Return k
    End Function

    Public Function [CInt](ByVal str As Object, Optional def As Integer = 0) As Integer
        Dim k As Integer = def
        ' Unlike CDouble, a Nothing argument is not checked and throws through ToString.
        If Not Integer.TryParse(str.ToString, k) Then k = def
        Return k
    End Function
    Public Function ToInt(ByVal str As String, Optional def As Integer = 0) As Integer
        Dim k As Integer = def
        If Not Integer.TryParse(str, k) Then k = def
        Return k
    End Function

    ''' <summary>
    ''' Only String, Integer and Double give text; every other type gives "", and Nothing throws at
    ''' GetType.
    ''' </summary>
    Public Function Princ( ByVal obj As Object) As String
        Dim r As String = ""
        If obj.GetType Is GetType(String) Then
            r = CStr(obj)
        ElseIf obj.GetType Is GetType(Integer) Then
            r = obj.ToString
        ElseIf obj.GetType Is GetType(Double) Then
            r = obj.ToString
        End If

        Return r
    End Function
    Public Sub Swap(ByRef a As Double, ByRef b As Double)
        Dim tmp As Double = a
        a = b
        b = tmp
    End Sub
    Public Sub Swap(Of T )(ByVal list As IList(Of T ), ByVal indexA As Int32, ByVal indexB As Int32)
        Dim tmp As T = list(indexA)
        list(indexA) = list(indexB)
        list(indexB) = tmp
    End Sub
    ''' <summary>
    ''' Counts the characters after the first ".", e.g. "12.50" gives 2; no dot gives 0.
    ''' </summary>
    Public Function GetDecimal(ByVal number As String) As Integer
        Dim i As Integer = number.IndexOf(".")
        If i < 0 Then Return 0
        Return number.Substring(i + 1).Length
    End Function
    ''' <summary>
    ''' Rounds to the nearest multiple of percent using Math.Round's default to-even midpoints, e.g.
    ''' Round(7.3, 0.5) is 14.6 rounded to 15, times 0.5, giving 7.5. Zero returns d unchanged
    ''' instead of dividing by zero.
    ''' </summary>
    Public Function Round(d As Double, percent As Double) As Double
        If percent = 0 Then Return d
        Return Math.Round(d / percent, 0) * percent
    End Function
    ''' <summary>
    ''' Increments an ASCII code like an odometer: the last byte goes up by one, and passing '9'
    ''' (58) wraps to '0' and passing 'Z' (91) wraps to 'A', carrying left until a byte does not
    ''' wrap, e.g. "A9" gives "B0". An empty code throws on b(len1 - 1).
    ''' </summary>
    Public Function NextKeyCode(KeyCode As String) As String
        Dim b() As Byte
        Dim len1 As Integer
        Dim Is0zzz As Boolean
        Dim All9 As Boolean
        Dim j As Integer
        b = System.Text.Encoding.ASCII.GetBytes(KeyCode)
        len1 = b.Length
        Is0zzz = True
        All9 = True
        For j = 0 To len1 - 1 - 1
            If b(j) <> 90 Then
                Is0zzz = False
                Exit For
            End If
        Next
        ' When every byte but the last is 'Z' and the last is '9', the last is set to '@' so the
        ' increment below turns it into 'A', e.g. "Z9" gives "ZA".
        If Is0zzz AndAlso b(len1 - 1) = 57 Then b(len1 - 1) = 64
        For j = 0 To len1 - 1
            If b(j) <> 57 Then
                All9 = False
                Exit For
            End If
        Next
        ' An all-'9' code restarts as 'A' followed by zeros: the last byte becomes '/', which the
        ' increment turns into '0', so "99" gives "A0".
        If All9 Then
            b(len1 - 1) = 47
            b(0) = 65
            For j = 1 To len1 - 1 - 1
                b(j) = 48
            Next
        End If
        For j = len1 To 1 Step -1
            If j - len1 = 0 Then
                b(j - 1) += 1
            End If
            If b(j - 1) = 58 Then
                b(j - 1) = 48
                ' A carry out of the first byte is dropped, so "ZZ" wraps to "AA".
                If j - 2 = -1 Then 'to avoid overflow.Array size can not be negative
                    Exit For
                Else
                    b(j - 2) += 1
                End If
            ElseIf b(j - 1) = 91 Then
                b(j - 1) = 65
                If j - 2 = -1 Then 'to avoid overflow.Array size can not be negative
                    Exit For
                Else
                    b(j - 2) += 1
                End If
            Else
                Exit For
            End If
        Next
        KeyCode = System.Text.Encoding.ASCII.GetString(b)
        Return KeyCode
    End Function
End Module
End Namespace
