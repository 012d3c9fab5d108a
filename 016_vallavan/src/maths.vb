''' <summary>
''' Numeric and string helpers: angle constants, tolerant comparison, lenient parsing with defaults,
''' rounding to a step, and two counters that produce the next label in a sequence. Increase bumps
''' the last run of digits in a string while keeping its zero padding. NextKeyCode advances an ASCII
''' code of digits and capital letters, carrying from right to left. One shared Random serves
''' GetRandomNumber.
''' </summary>
Module Maths
    ''' <summary>
    ''' Angles in radians: π/2, π/4, 3π/4, 3π/2 and 2π.
    ''' </summary>
    Public Const Pi05 As Double = System.Math.PI / 2
    Public Const Pi45 As Double = System.Math.PI / 4
    Public Const Pi135 As Double = 3 * System.Math.PI / 4
    Public Const Pi15 As Double = 3 * System.Math.PI / 2
    Public Const Pi2 As Double = 2 * System.Math.PI
    Private ReadOnly random As New Random()
    Function Max(ParamArray values() As Double) As Double
        Return values.Max
    End Function
    Function Min(ParamArray values() As Double) As Double
        Return values.Min
    End Function
    ''' <summary>
    ''' True only strictly inside value ± epxilon, so Eq(1.0, 0.5, 0.5) is false.
    ''' </summary>
    Function Eq(ByVal a As Double, ByVal value As Double, Optional ByVal epxilon As Double = 0.1) As Boolean
        Return a > value - epxilon AndAlso a < value + epxilon
    End Function
    Function Abs(d As Double) As Double
        Return Math.Abs(d)
    End Function

    ''' <summary>
    ''' The result lies in [minimum, maximum), since NextDouble is always below 1.
    ''' </summary>
    Public Function GetRandomNumber(minimum As Double, maximum As Double) As Double
        Return random.NextDouble() * (maximum - minimum) + minimum
    End Function
    Public Function IsDouble(ByVal obj As Object) As Boolean
        Dim a As Double = 0
        Return Double.TryParse(obj.ToString(), a)
    End Function
    Public Function IsInteger(ByVal obj As Object) As Boolean
        Dim a As Integer = 0
        Return Integer.TryParse(obj, a)
    End Function
    ''' <summary>
    ''' Increments the last run of digits and keeps its width. Working on the reversed string,
    ''' letters is the text after that run, numeric is the run itself and suffix is everything
    ''' before it. For A09B, numeric is 09, i=9, j=10 and one padding zero is dropped, giving A10B;
    ''' decreasing A10 by one gives A09 because a zero is added back. Text without digits gets 1
    ''' appended, results below zero clamp to 0, and a digit run beyond Int32 range makes
    ''' Int32.Parse throw.
    ''' </summary>
    Function Increase(ByVal text As String, Optional ByVal increment As Integer = 1) _
        As String
        Dim inputString As String = text
        If inputString.Where(Function(n) Char.IsNumber(n)).Count = 0 Then
            Return text + "1"
        End If
        If increment = 0 Then
            Return text
        End If

        Dim x As String = New String(inputString.ToArray().Reverse().ToArray())
        Dim letters = New String(x.TakeWhile(Function(n) Not Char.IsNumber(n)).ToArray())

        Dim numeric = New String(x.Skip(letters.Length).TakeWhile(
                           Function(n) Char.IsNumber(n)).Reverse().ToArray())

        ' These are the run's leading zeros, not counting its last digit, so 00 keeps one zero and
        ' 0 keeps none.
        Dim numeric_Trailing_Zeros = New String(numeric.Substring(0, numeric.Length - 1).TakeWhile(Function(n) n.Equals("0"c)).ToArray())

        Dim suffix = x.Substring(letters.Length + numeric.Length)

        Dim i = Int32.Parse(numeric)
        Dim j = i + increment
        If j < 0 Then
            j = 0
        End If
        numeric = j.ToString()
        Dim str As Text.StringBuilder = New Text.StringBuilder
        str.Append(letters)
        str.Append(New String(numeric.ToArray().Reverse().ToArray()))

        ' diff compares the digit counts of the new and old numbers, so padding shrinks when the
        ' number gains digits and grows when it loses them.
        Dim diff = numeric.Length - (i.ToString().Length)
        If diff > 0 Then
            If numeric_Trailing_Zeros.Length > 0 Then
                numeric_Trailing_Zeros =
                    numeric_Trailing_Zeros.Remove(0,
                    Math.Min(numeric_Trailing_Zeros.Length, diff))
            End If
        ElseIf diff < 0 Then
            For ind As Integer = 0 To i.ToString().Length - j.ToString().Length - 1
                numeric_Trailing_Zeros = numeric_Trailing_Zeros + "0"
            Next
        End If
        str.Append(numeric_Trailing_Zeros)
        str.Append(suffix)

        Return New String(str.ToString.ToArray().Reverse().ToArray())
    End Function

    Function CFloat(ByVal obj As Object, ByVal def As Single) As Single
        Dim tmp As Single = def
        Try
            ' TryParse sets tmp to 0 on failure, so def is restored; the Catch absorbs exceptions
            ' from obj.ToString.
            If Not Single.TryParse(obj.ToString, tmp) Then tmp = def
        Catch

        End Try
        Return tmp
    End Function

    Function CDouble(ByVal obj As Object, ByVal def As Double) As Double
        ' Concatenating with an empty string turns Nothing into an empty string, so Nothing and
        ' empty input both return def.
        If String.IsNullOrEmpty(obj & "") Then
            Return def
        End If
        Dim tmp As Double = def
        Try
            If Not Double.TryParse(obj.ToString, tmp) Then tmp = def
        Catch

        End Try
        Return tmp
    End Function

    Function [CInt](str As String, def As Integer) As Integer
        Dim ret As Integer = def
        ' TryParse leaves ret at 0 on failure, so def has to be assigned again.
        If Not Integer.TryParse(str, ret) Then ret = def
        Return ret
    End Function
    ''' <summary>
    ''' Only String, Integer and Double are converted; any other type yields an empty string.
    ''' </summary>
    Function Princ(ByVal obj As Object) As String
        Dim Ret As String = ""
        If obj.GetType() Is GetType(String) Then
            Ret = obj
        ElseIf obj.GetType() Is GetType(Integer) Then
            Ret = obj.ToString
        ElseIf obj.GetType() Is GetType(Double) Then
            Ret = obj.ToString
        End If
        Return Ret
    End Function
    Sub Swap(ByRef a As Double, ByRef b As Double)
        Dim x As Double = a
        a = b
        b = x
    End Sub
    Sub Swap(Of T)(ByVal list As IList(Of T), indexA As Integer, indexB As Integer)
        Dim tmp As T = list(indexA)
        list(indexA) = list(indexB)
        list(indexB) = tmp
    End Sub
    ''' <summary>
    ''' Counts the characters after the first period, so 3.140 gives 3; a number without a period
    ''' gives 0.
    ''' </summary>
    Function GetDecimal(ByVal number As String) As Integer
        If number.IndexOf(".") < 0 Then Return 0
        Return number.Substring(number.IndexOf(".") + 1).Length
    End Function
    ''' <summary>
    ''' Snaps d to the nearest multiple of percent: Round(7.3, 0.5) computes 14.6, rounds it to 15
    ''' and returns 7.5. Math.Round without a mode rounds halves to even, and a zero step returns d
    ''' unchanged instead of dividing by zero.
    ''' </summary>
    Function Round(ByVal d As Double, ByVal percent As Double) As Double
        If percent = 0 Then
            Return d
        End If
        Return Math.Round(d / percent, 0) * percent
    End Function
    ''' <summary>
    ''' Advances a code of capital letters and digits by one, with the last byte as the lowest
    ''' place, so A9 becomes B0 and AZ becomes BA. ':' and '[' are the ASCII characters right after
    ''' '9' and 'Z', so reaching either means wrap and carry left; a carry out of the first byte is
    ''' dropped.
    ''' </summary>
    Function NextKeyCode(ByVal KeyCode As String) As String
        Dim temp As Byte() = System.Text.ASCIIEncoding.ASCII.GetBytes(KeyCode)
        Dim len As Integer = temp.Length
        Dim isFull As Boolean = True
        Dim isAllNine As Boolean = True
        'Check full capital letter.
        For i As Integer = 0 To len - 1 - 1
            If temp(i) <> Asc("Z") Then
                isFull = False
                Exit For
            End If
        Next
        ' When every character but the last is Z and the last is 9, the last becomes '@', just
        ' before A, so the increment below turns Z9 into ZA.
        If isFull AndAlso temp(len - 1) = Asc("9"c) Then
            temp(len - 1) = Asc("@"c)
        End If
        'Check full nine numbers.
        For i As Integer = 0 To len - 1
            If temp(i) <> Asc("9"c) Then
                isAllNine = False
                Exit For
            End If
        Next
        ' All nines roll over into a letter-led code: 999 becomes A0/ here, and the increment then
        ' makes it A00.
        If isAllNine Then
            temp(len - 1) = Asc("/"c)
            temp(0) = Asc("A"c)
            For i As Integer = 1 To len - 1 - 1
                temp(i) = Asc("0"c)
            Next
        End If
        For i As Integer = len To 1 Step -1
            If i - len = 0 Then
                temp(i - 1) += 1
            End If
            If temp(i - 1) = Asc(":"c) Then
                temp(i - 1) = Asc("0"c)
                If i - 2 = -1 Then Exit For
                temp(i - 2) += 1
            ElseIf temp(i - 1) = Asc("["c) Then
                temp(i - 1) = Asc("A"c)
                If i - 2 = -1 Then Exit For
                temp(i - 2) += 1
            Else
                Exit For
            End If
        Next
        KeyCode = System.Text.ASCIIEncoding.ASCII.GetString(temp)
        Return KeyCode
    End Function
End Module
