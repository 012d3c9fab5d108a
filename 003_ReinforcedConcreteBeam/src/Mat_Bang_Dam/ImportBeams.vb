Namespace Mat_Bang_Dam
Module ImportBeams
    Public Function ReadFromFolders() As List(Of BeamInfor)
        Dim directory As String = Reflection.Assembly.GetExecutingAssembly().Location
        directory = System.IO.Path.GetDirectoryName(directory)
        ' "\Beams\" is appended only when the assembly folder does not already end with a
        ' backslash.
        If (directory.Substring(directory.Length - 1) <> "\") Then
            directory &= "\Beams\"
        End If


        Dim d As New IO.DirectoryInfo(directory)
        Dim fs = d.GetFiles("*.txt")
        Dim result As New List(Of BeamInfor)
        For Each f In fs
            Dim name As String = System.IO.Path.GetFileNameWithoutExtension(f.Name)
            Dim nm = name
            ' Companion files are themselves enumerated as *.txt, so an "X.1" file is also tried
            ' as a base file and kept only if "X.1.1" exists.
            Dim f1 As IO.FileInfo = fs.FirstOrDefault(Function(x) System.IO.Path.GetFileNameWithoutExtension(x.Name) = nm & ".1")
            ' Đọc file SOLUONG (failure-safe)
            If (f1 Is Nothing) Then
                Continue For
            End If
            Dim count As Integer = 1
            Try
                Dim f8 As IO.FileInfo = fs.FirstOrDefault(Function(x) System.IO.Path.GetFileNameWithoutExtension(x.Name) = nm & ".Count")
                If (f8 IsNot Nothing) Then

                    ' A missing or non-numeric Count file leaves count at 1, because CInt's
                    ' exception is swallowed.
                    count = CInt(System.IO.File.ReadAllText(f8.FullName))
                End If
            Catch ex As Exception

            End Try


            Dim lines = IO.File.ReadAllLines(f.FullName)

            Dim lines1 = IO.File.ReadAllLines(f1.FullName)

            Dim beamsInfor As New BeamInfor() With {
                    .Name = nm,
                    .Items = New List(Of BeamInfor),
                    .Count = count
                }

            For i = 0 To lines.Length - 1
                Dim t = lines(i).Split(vbTab)

                ' Base row i uses companion rows i and i+1, so with 3 companion lines only base
                ' rows 0 and 1 are read.
                If (t.Length < 4) OrElse (i >= lines1.Length - 1) Then
                    Continue For
                End If
                Dim b As New BeamInfor With {.Name = nm}

                ' Passing Nothing as the default gives 0.0, so unparsable sizes become 0 and fail
                ' the positivity check below.
                b.L = ToDouble(t(0), Nothing)
                b.B = ToDouble(t(1), Nothing)
                b.H = ToDouble(t(2), Nothing)
                b.Dx = t(3)
                Dim s1 = lines1(i).Split(vbTab)
                Dim s2 = lines1(i + 1).Split(vbTab)

                If (s1.Length > 1) AndAlso (s2.Length > 1) Then
                    b.BA = ToDouble(s1(0), Nothing)
                    b.B1A = ToDouble(s1(1), Nothing)
                    b.BB = ToDouble(s2(0), Nothing)
                    b.B1B = ToDouble(s2(1), Nothing)

                    If (b.L > 0 AndAlso b.B > 0 AndAlso b.H > 0 AndAlso b.BA > 0 AndAlso b.BB > 0) Then
                        beamsInfor.Items.Add(b)
                    Else
                        MessageBox.Show(lines(i))
                    End If
                Else
                    MessageBox.Show(s1.Length & " " & s2.Length)
                End If

            Next
            result.Add(beamsInfor)
        Next
        ' The sort key is a zero-padded string, so "D2" and "D10" give "002" and "010" and sort
        ' numerically up to three digits. Names without digits give "000".
        result = result.OrderBy(Function(x) ToInt(GetIncrement(x.Name)).ToString("000")).ToList

        Dim t1 As New List(Of String)
        For Each x In result
            For Each y In x.Items
                t1.Add(y.Name & " BxH=" & y.BxH & " L=" & y.L)

            Next
        Next
        Return result
    End Function

    Public Function ToDouble(obj As String, Optional def As Double = 0.0) As Double
        If (obj Is Nothing) Then Return def

        Dim retval As Double = def
        Try
            ' On failure TryParse writes 0 into retval, so def is returned only for a Nothing
            ' input. Parsing follows the current culture.
            Double.TryParse(obj.ToString(), retval)
        Catch
        End Try
        Return retval
    End Function

    Public Function ToInt(ByVal str As String, Optional def As Integer = 0) As Integer
        Dim d As Integer = def
        ' A failed parse sets d to 0, not to def.
        Integer.TryParse(str, d)
        Return d
    End Function


    Public Function GetIncrement(ByVal text As String) As String
        ' Takes the last run of digits plus any non-digits after it. "D12" becomes "12", and
        ' "B12a" reversed is "a21B", giving hou "a", heu "21" and the result "12a".
        If (text.Where(Function(n) Char.IsNumber(n))).Count = 0 Then Return text
        Dim r = New String(text.Reverse.ToArray)
        Dim hou = New String(r.TakeWhile(Function(n) Not Char.IsNumber(n)).ToArray)
        Dim heu = New String(r.Skip(hou.Length).TakeWhile(Function(n) Char.IsNumber(n)).ToArray)

        Dim sb As New System.Text.StringBuilder()
        sb.Append(hou)
        sb.Append(heu)


        Return New String(sb.ToString.Reverse.ToArray)

    End Function
End Module
End Namespace
