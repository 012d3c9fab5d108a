' Provides numeric and text helpers: angle constants, tolerant comparisons, lenient parsing that
' falls back to a default, rounding to a step, and two functions that produce the next label in a
' sequence. Increase bumps the last run of digits inside a text. NextKeyCode advances a code of
' digits and capital letters with carries, like an odometer. The parsing helpers differ in how
' they handle Nothing and exceptions, as noted on each.
Imports System

Namespace Tao_Thep
Module Maths

    'Double function 
    Public Const Pi05 As Double = Math.PI / 2
    ''' <summary>
    ''' Pi45, Pi135, Pi15 and Pi2 are 45°, 135°, 270° and 360° in radians.
    ''' </summary>
    Public Const Pi45 As Double = Math.PI / 4
    Public Const Pi135 As Double = 3 * Math.PI / 4
    Public Const Pi15 As Double = 3 * Math.PI / 2
    Public Const Pi2 As Double = 2 * Math.PI
    Const Epsilon As Double = 0.0000000001

    Private ReadOnly random As Random = New Random()

    Function Inside(a As Double, val1 As Double, val2 As Double) As Boolean
        ' The check is inclusive at both ends and ignores the order of the bounds, so Inside(5,
        ' 10, 0) is True.
        Return a <= Math.Max(val1, val2) AndAlso a >= Math.Min(val1, val2)
    End Function

    ''' <summary>Two texts equal ignoring case (Mat_Bang_Dam.Maths.Eq), as the bar and block names are compared.</summary>
    <System.Runtime.CompilerServices.Extension()>
    Function Eq(a As String, b As String) As Boolean
        Return Mat_Bang_Dam.Maths.Eq(a, b)
    End Function
    <System.Runtime.CompilerServices.Extension()>
    Function Eq(a As Double, value As Double, Optional epxilon As Double = 0.1) As Boolean
        ' This is an open interval: a must differ from value by strictly less than epxilon. So
        ' Eq(2.0, 2.05) is True, but a gap of exactly the tolerance counts as unequal.
        Return a > (value - epxilon) AndAlso a < (value + epxilon)
    End Function

    Function GetRandomNumber(ByVal minimum As Double, ByVal maximum As Double) As Double
        ' The result is uniform over [minimum, maximum), drawn from one shared Random instance.
        Return random.NextDouble() * (maximum - minimum) + minimum

    End Function
    Function IsDouble(obj As Object) As Boolean
        Dim value As Double = 0
        Return Double.TryParse(obj.ToString(), value)
    End Function
    Function IsInteger(obj As Object) As Boolean
        Dim value As Integer = 0
        Return Integer.TryParse(CStr(obj), value)
    End Function

    Function Increase(text As String, Optional increment As Integer = 1) As String
        Dim result = text
        ' Text with no digit gets "1" appended. Otherwise only the last run of digits changes, and
        ' an increment of 0 returns the text unchanged.
        If result.Where(Function(n) Char.IsNumber(n)).Count() = 0 Then
            Return text & "1"
        ElseIf increment = 0 Then
            Return text
        End If
        Dim tmp As String
        ' On the reversed text, text1 is the suffix after the last digit run and text2 is that run
        ' read forwards. text2_1 holds the run's leading zeros, excluding its last digit, and
        ' text3 is everything before the run.
        tmp = New String(text.Reverse.ToArray)
        Dim text1 As String = New String(tmp.TakeWhile(Function(n) Not Char.IsNumber(n)).ToArray())
        Dim text2 As String = New String(tmp.Skip(text1.Length).TakeWhile(Function(n) Char.IsNumber(n)).Reverse.ToArray)
        Dim text2_1 As String = New String(text2.Substring(0, text2.Length - 1).TakeWhile(Function(n) n.Equals("0"c)).ToArray())
        Dim text3 As String = tmp.Substring(text1.Length + text2.Length)

        Dim Value As Integer = Integer.Parse(text2)
        Dim Value_inc As Integer = Value + increment
        ' A result below zero is clamped to 0.
        If Value_inc < 0 Then Value_inc = 0
        text2 = Value_inc.ToString()

        Dim str_result As Text.StringBuilder = New Text.StringBuilder
        str_result.Append(text1)
        str_result.Append(New String(text2.Reverse.ToArray))

        ' num is how many digits the number gained or lost, and leading zeros are dropped or
        ' padded to keep the width. For example, "A09B" with +1 gives 10, one digit more, so the
        ' single zero is consumed and the result is "A10B". "X100" with -1 gives 99, so one zero
        ' is added and the result is "X099".
        Dim num As Integer = text2.Length - Value.ToString.Length
        If num > 0 Then
            If text2_1.Length > 0 Then text2_1 = text2_1.Remove(0, Math.Min(text2_1.Length, num))
        ElseIf num < 0 Then
            For i As Integer = 0 To Value.ToString.Length - Value_inc.ToString.Length - 1
                text2_1 &= "0"
            Next
        End If
        str_result.Append(text2_1)

        str_result.Append(text3)

        Return New String(str_result.ToString.Reverse.ToArray)
    End Function

    Function CFloat(ByVal obj As Object, def As Single) As Single
        Dim value As Single
        value = def
        Try
            ' TryParse sets value to 0 when it fails, so def has to be restored; the Catch turns
            ' ToString on Nothing into def.
            If Not Single.TryParse(obj.ToString, value) Then value = def
        Catch
        End Try
        Return value
    End Function

    Function CDouble(ByVal obj As Object, Optional def As Double = 0) As Double
        ' Nothing returns def before ToString is reached.
        If obj Is Nothing Then Return def
        Dim value As Double = def
        Try
            If Not Double.TryParse(obj.ToString, value) Then value = def
        Catch
        End Try
        Return value
    End Function
    <System.Runtime.CompilerServices.Extension()>
    Function ToDouble(ByVal obj As String, Optional def As Double = 0) As Double
        Dim value As Double = def
        Try
            ' A Nothing string throws on ToString, and the Catch turns that into def.
            If Not Double.TryParse(obj.ToString, value) Then value = def
        Catch
        End Try
        Return value
    End Function

    Function [CInt](str As Object, Optional def As Integer = 0) As Integer
        Dim result As Integer = def
        ' There is no Try here, so the argument must not be Nothing.
        If Not Integer.TryParse(str.ToString, result) Then result = def
        Return result
    End Function
    Function ToInt(str As String, Optional def As Integer = 0) As Integer
        Dim result As Integer = def
        ' Integer.TryParse returns False for Nothing, so a missing string yields def.
        If Not Integer.TryParse(str, result) Then result = def
        Return result
    End Function

    Function Princ(obj As Object) As String
        Dim result As String = ""
        ' Only String, Integer and Double produce text; any other type yields an empty string.
        If obj.GetType = GetType(String) Then
            result = CStr(obj)
        ElseIf obj.GetType = GetType(Integer) Then
            result = obj.ToString
        ElseIf obj.GetType = GetType(Double) Then
            result = obj.ToString
        End If
        Return result
    End Function

    Sub Swap(ByRef a As Double, ByRef b As Double)
        Dim t = a
        a = b
        b = t
    End Sub

    Sub Swap(Of T)(ByVal list As IList(Of T), ByVal indexA As Integer, ByVal indexB As Integer)
        Dim tmp As T = list(indexA)
        list(indexA) = list(indexB)
        list(indexB) = tmp
    End Sub

    Function Round(d As Double, percent As Double) As Double
        ' Rounds to the nearest multiple of percent, with 0 meaning no rounding and avoiding a
        ' division by zero. Math.Round sends halves to the even value, so Round(1234, 50) is 1250
        ' but Round(1225, 50) is 1200.
        If percent = 0 Then
            Return d
        Else
            Return Math.Round(d / percent, 0) * percent
        End If
    End Function

    Function NextKeyCode(KeyCode As String) As String
        Dim a2() As Byte
        ' KeyCode must be a non-empty ASCII string made of digits and capital letters.
        a2 = System.Text.Encoding.ASCII.GetBytes(KeyCode)

        Dim chieudai As Integer = a2.Length
        Dim bAll_9 As Boolean = True

        Dim bAll_Z As Boolean = True
        ' bAll_Z checks every character except the last. When they are all Z and the last is 9,
        ' the last becomes @ so the step below turns it into A: "Z9" gives "ZA", and a lone "9"
        ' gives "A".
        For i As Integer = 0 To chieudai - 1 - 1
            If a2(i) <> 90 Then
                bAll_Z = False
                Exit For
            End If
        Next

        If bAll_Z Then
            If a2(chieudai - 1) = 57 Then
                a2(chieudai - 1) = 64
            End If
        End If

        For i As Integer = 0 To chieudai - 1
            If a2(i) <> 57 Then
                bAll_9 = False
                Exit For
            End If
        Next

        ' An all-9 code restarts as A followed by zeros. For example, "999" becomes "A0/", and the
        ' increment below turns the slash into 0, giving "A00".
        If bAll_9 Then
            a2(chieudai - 1) = 47
            a2(0) = 65
            For i As Integer = 1 To chieudai - 1 - 1
                a2(i) = 48
            Next
        End If
        ' Adds one to the last character and carries leftward: a digit past 9 wraps to 0, a letter
        ' past Z wraps to A, and a carry out of the first character is lost. So "A9" gives "B0"
        ' and "AZ9" gives "BA0".
        For i As Integer = chieudai To 1 Step -1
            If (i - chieudai) = 0 Then
                a2(i - 1) += 1
            End If
            If a2(i - 1) = 58 Then
                a2(i - 1) = 48
                If (i - 2) = -1 Then
                    Exit For
                End If
                a2(i - 2) += 1
            Else
                If a2(i - 1) = 91 Then
                    a2(i - 1) = 65
                    If (i - 2) = -1 Then
                        Exit For
                    End If
                    a2(i - 2) += 1
                Else
                    Exit For
                End If
            End If
        Next
        KeyCode = System.Text.Encoding.ASCII.GetString(a2)

        Return KeyCode
    End Function


End Module
End Namespace
