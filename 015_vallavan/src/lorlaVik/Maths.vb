' General numeric and string helpers: angle constants, tolerance comparison and range tests,
' parsing with defaults, rounding to a step, and two string incrementers. Increase steps the last
' run of digits in a text and keeps zero-padding where it can. NextKeyCode steps an ASCII code in
' which digits roll over into letters. The helpers share no state apart from the single Random
' instance used by GetRandomNumber.
Imports System.Text
Imports System.Runtime.CompilerServices

Namespace lorlaVik

Module Maths

    Public Const PI = Math.PI
    '/** The value of PI divided by two. (π/2 radians, 90 degrees) */
    Public Const Pi05 = PI / 2
    '/** The value of PI divided by four. (π/4 radians, 45 degrees) */
    Public Const Pi45 = PI / 4
    '/** The value of PI multiplied by three, divided by four. (3/4*π radians, 135 degrees) */
    Public Const Pi135 = Pi45 * 3
    '/** The value of PI multiplied by three, divided by two. (3/2*π radians, 270 degrees) */
    Public Const Pi15 = Pi05 * 3
    '/** The value of PI multiplied by two. (2*π radians, 360 degrees) */
    Public Const Pi2 = PI * 2

    ''' <summary>
    ''' A single shared generator, so repeated GetRandomNumber calls do not reseed it.
    ''' </summary>
    Private ReadOnly random As New System.Random()

    Public Function Max(ParamArray values As Double()) As Double
        ' LINQ Max throws InvalidOperationException when no values are passed; Min does the same.
        Return (From v In values
                Select v).Max
    End Function

    Public Function Min(ParamArray values As Double()) As Double
        Return (From v In values
                Select v).Min
    End Function

    Public Function Inside(ByVal a As Double, ByVal val1 As Double, ByVal val2 As Double) As Boolean
        ' Inclusive test that works whichever bound is larger. For example, Inside(5, 10, 2) is
        ' True.
        Return a <= (If(val1 > val2, val1, val2)) AndAlso a >= (If(val1 < val2, val1, val2))
    End Function

    Public Function Eq(ByVal a As Double, ByVal value As Double, Optional epxilon As Double = 0.1) As Boolean
        ' Both bounds are exclusive, so Eq(0.1, 0) is False with the default epsilon.
        Return a > value - epxilon AndAlso a < value + epxilon
    End Function

    ''' <summary>
    ''' Return the absolute value
    ''' </summary>
    Public Function Abs(ByVal d As Double) As Double
        Return Math.Abs(d)
    End Function

    Public Function GetRandomNumber(ByVal minimum As Double, ByVal maximum As Double) As Double
        ' The result lies in [minimum, maximum), because NextDouble never returns 1.
        Return random.NextDouble() * (maximum - minimum) + minimum
    End Function

    Public Function IsDouble(obj As Object) As Boolean
        Dim a As Double = 0
        ' Calling ToString means obj must not be Nothing.
        Return Double.TryParse(obj.ToString, a)
    End Function

    Public Function IsInteger(obj As Object) As Boolean
        Dim a As Integer = 0
        Return Integer.TryParse(obj, a)
    End Function

    Public Function Increase(ByVal text As String, Optional increment As Integer = 1) As String
        Dim leadZero As String = text
        ' A text with no digits gets "1" appended. This check runs before the zero-increment
        ' check, so "AB" becomes "AB1" even when increment is 0.
        If (From c In leadZero Where Char.IsNumber(c)).Count = 0 Then
            Return text + "1"
        End If
        Dim reversed As String
        Dim prefix As String
        Dim lead As String
        Dim zeros As String
        Dim suffix As String
        Dim number As Integer
        Dim value As String
        If increment = 0 Then
            Return text
        End If
        ' The text is worked on reversed. prefix holds the trailing non-digits, lead the last run
        ' of digits in normal order, zeros that run's leading zeros excluding its final digit, and
        ' suffix everything before the run.
        reversed = New String(text.Reverse().ToArray)
        prefix = New String((From c In reversed Select c Take While Not Char.IsNumber(c)).ToArray)
        lead = New String((From c In reversed Skip prefix.Length Select c Take While Char.IsNumber(c)).Reverse().ToArray)
        zeros = New String((From c In lead.Substring(0, lead.Length - 1) Select c Take While c.Equals("0"c)).ToArray)
        suffix = reversed.Substring(prefix.Length + lead.Length)
        ' A digit run beyond Integer range makes Integer.Parse throw.
        number = Integer.Parse(lead)
        Dim leadNext As Integer = number + increment
        ' Decrements are clamped at 0.
        If (leadNext < 0) Then
            leadNext = 0
        End If
        lead = leadNext.ToString()
        Dim leadNew As StringBuilder
        leadNew = New StringBuilder
        leadNew.Append(prefix)
        leadNew.Append(New String(lead.Reverse().ToArray))
        Dim dl As Integer = (lead.Length - number.ToString().Length)
        ' A longer number uses up padding zeros: "A009" + 1 gives "A010". A shorter one adds zeros
        ' back: "A10" − 1 gives "A09".
        If dl > 0 Then
            If zeros.Length > 0 Then
                zeros = zeros.Remove(0, If(zeros.Length < dl, zeros.Length, dl))
            End If
        ElseIf dl < 0 Then
            For i = 0 To (number.ToString().Length - leadNext.ToString().Length - 1)
                zeros = zeros + "0"
            Next
        End If
        leadNew.Append(zeros)
        leadNew.Append(suffix)
        ' Reversing again restores the normal order.
        value = New String(leadNew.ToString().Reverse().ToArray)
        Return value
    End Function


    Public Function CFloat(ByVal obj As Object, ByVal def As Single) As Single
        Dim b As Single = def
        ' Nothing and unparsable text both yield def.
        If ReferenceEquals(obj, Nothing) Then
            Return def
        End If
        Try
            If Not Single.TryParse(obj.ToString(), b) Then b = def
        Catch
        End Try
        Return b
    End Function

    Private Function CDouble(obj As Object, Optional ByVal def As Double = 0.0) As Double
        If ReferenceEquals(obj, Nothing) Then
            Return def
        End If
        Try
            Dim b As Double = def
            If Not Double.TryParse(obj.ToString(), b) Then b = def
            Return b
        Catch
        End Try
        Return def
    End Function

    Public Function ToDouble(obj As String, Optional ByVal def As Double = 0.0) As Double
        If ReferenceEquals(obj, Nothing) Then
            Return def
        End If
        Dim b As Double = def
        Try
            If Not Double.TryParse(obj, b) Then b = def
        Catch
        End Try
        Return b
    End Function


    Public Function [CInt](ByVal str As Object, Optional def As Integer = 0) As Integer
        Dim value As Integer = def
        ' str must not be Nothing, because ToString is called on it.
        If Not Integer.TryParse(str.ToString(), value) Then value = def
        Return value
    End Function

    Public Function ToInt(ByVal str As String, Optional def As Integer = 0) As Integer
        Dim value As Integer = def
        ' Integer.TryParse returns False for Nothing, so Nothing yields def.
        If Not Integer.TryParse(str, value) Then value = def
        Return value
    End Function

    Public Function Princ(ByVal obj As Object) As String
        Dim text = ""
        ' Only String, Integer and Double give text; any other type gives "", and Nothing throws
        ' on GetType.
        If obj.GetType() = GetType(String) Then
            text = obj
        ElseIf obj.GetType() = GetType(Integer) Then
            text = obj.ToString
        ElseIf obj.GetType() = GetType(Double) Then
            text = obj.ToString
        End If
        Return text
    End Function

    Public Sub Swap(ByRef a As Double, ByRef b As Double)
        Dim t As Double = a
        a = b
        b = t
    End Sub


    Public Sub Swap(Of T)(ByVal list As Global.System.Collections.Generic.IList(Of T), ByVal indexA As Integer, ByVal indexB As Integer)
        ' Both indices must be valid for list.
        Dim tmp As T = list(indexA)
        list(indexA) = list(indexB)
        list(indexB) = tmp
    End Sub


    Public Function GetDecimal(ByVal number As String) As Integer
        ' Counts the characters after the first "."; "3.140" gives 3. This is not culture-aware.
        If number.IndexOf(".") < 0 Then Return 0
        Return number.Substring(number.IndexOf(".") + 1).Length
    End Function

    <Extension>
    Public Function Round(ByVal d As Double, ByVal percent As Double) As Double
        If percent = 0 Then
            Return d
        End If
        ' Snaps d to the nearest multiple of percent: Round(7.3, 0.5) is 15 × 0.5 = 7.5.
        ' Math.Round rounds halves to even.
        Return (Math.Round(d / percent, 0) * percent)
    End Function


    Public Function NextKeyCode(KeyCode As String) As String
        ' -------------------------------------------------
        '  This calculates the next key
        ' -------------------------------------------------
        Dim ResultCode As Byte()
        Dim KeyCodeCount As Integer
        Dim ZerosEndsWith As Boolean
        Dim NinesEndsWith As Boolean
        ' KeyCode must not be empty, because its last byte is indexed. Non-ASCII characters become
        ' '?' when converted to bytes.
        Dim I As Integer
        ' Get code
        ResultCode = Encoding.ASCII.GetBytes(KeyCode)

        ' Get Length
        KeyCodeCount = ResultCode.Length
        ' increment code

        ZerosEndsWith = True
        ' Example: "Z9" has only 'Z' before its last character, so the '9' becomes '@' and then
        ' steps to 'A', giving "ZA".
        NinesEndsWith = True
        ' determine if code ends with 'Z' and
        ' set those characters before the ending one to '0'
        For I = 0 To KeyCodeCount - 1 - 1
            ' 1)If not = 'Z' then codes doesn't start with 'Z'
            If Not (ResultCode(I) = 90) Then
                ZerosEndsWith = False
                Exit For
            End If
        Next I
        ' Code ends with üZ? then reset to '@'
        If ZerosEndsWith AndAlso ResultCode(KeyCodeCount - 1) = 57 Then
            ResultCode(KeyCodeCount - 1) = 64
        End If
        '3rd check if All characters return '9' '99', '999'
        For index = 0 To KeyCodeCount - 1
            '3a)If not = '9' then codes doesn't end with ?9?
            If Not (ResultCode(index) = 57) Then
                ' If every character is '9' the code is reset before incrementing, so "99" becomes
                ' "A/" and then "A0".
                NinesEndsWith = False
                Exit For
            End If
        Next index

        ' Code ends with ?99?, ?999?, etc
        If NinesEndsWith Then
            ' reset last character
            ResultCode(KeyCodeCount - 1) = 47
            'reset first character
            ResultCode(0) = 65
            ' Set all middle characters to üzero?(0)
            For index = 1 To KeyCodeCount - 1 - 1
                ResultCode(index) = 48
            Next

        End If

        ' The last byte is incremented once; the carry then moves leftward while a position
        ' overflows past '9' or 'Z'.
        For index = KeyCodeCount To 1 Step -1

            ' Increment last character of code
            If index - KeyCodeCount = 0 Then
                ' Example: "A9" makes the '9' ':', which becomes '0' and carries, giving "B0".
                ResultCode(index - 1) += 1
            End If
            ' 11: 0 equivalent of '9+1'
            If ResultCode(index - 1) = Asc(":") Then
                ' Code ends with '9'
                ' Set current last character to üzero? (0)
                ResultCode(index - 1) = 48
                ' Increment next last character
                If index - 2 = -1 Then Exit For
                ' A carry out of the first character stops the loop, leaving it incremented
                ' without wrapping.
                ResultCode(index - 2) += 1
                ' 12: 'A', equivalent of 'Z+1'
            ElseIf ResultCode(index - 1) = Asc("[") Then
                ' A 'Z' overflow wraps to 'A' and carries, so "AZ" becomes "BA".
                ResultCode(index - 1) = 65
                ' Increment next last character
                If index - 2 = -1 Then Exit For
                ResultCode(index - 2) += 1
            Else
                ' No 0 or 9 ending, no other increment, exit
                Exit For
            End If
        Next index

        ' Convert byte values to string.
        KeyCode = Encoding.ASCII.GetString(ResultCode)

        Return KeyCode
    End Function


End Module

End Namespace
