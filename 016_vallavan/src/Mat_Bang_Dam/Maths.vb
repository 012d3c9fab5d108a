Imports System.ComponentModel

Namespace Mat_Bang_Dam
Public Module Maths
    Public Const HALFPI As Double = Math.PI / 2

    Public Const PI = 3.141592653589793
    Public Const Pi05 = PI / 2
    Public Const Pi45 = PI / 4
    Public Const Pi135 = PI * 3 / 4
    Public Const Pi15 = PI * 3 / 2
    Public Const Pi2 = 2.0 * PI

    Const Epsilon As Double = 1E-10

    Private ReadOnly random As New Random()

    ''' <summary>
    ''' Đánh giá dữ liệu có rỗng
    ''' </summary>
    ''' <param name="d"></param>
    ''' <returns></returns>
    <System.Runtime.CompilerServices.Extension>
    Public Function IsZero(d As Double) As Boolean
        ' Absolute test against 1E-10, so it does not scale with the size of d. Eq uses its own
        ' tolerance instead.
        Return Math.Abs(d) < Epsilon
    End Function

    ''' <summary>
    ''' Lấy giá trị lớn nhất
    ''' </summary>
    ''' <param name="values"></param>
    ''' <returns></returns>
    Public Function Max(ParamArray values() As Double) As Double
        ' An empty call makes the LINQ Max throw InvalidOperationException. Min below behaves the
        ' same way.
        Return values.Max
    End Function

    ''' <summary>
    ''' Lấy giá trị nhỏ nhất
    ''' </summary>
    ''' <param name="values"></param>
    ''' <returns></returns>
    Public Function Min(ParamArray values() As Double) As Double
        Return values.Min
    End Function

    ''' <summary>
    ''' Kiểm tra giá trị a có nằm giữa val1 và val2 không
    ''' </summary>
    ''' <param name="a"></param>
    ''' <param name="val1"></param>
    ''' <param name="val2"></param>
    ''' <returns></returns>
    <System.Runtime.CompilerServices.Extension>
    Public Function Inside(a As Double, val1 As Double, val2 As Double) As Boolean
        ' Both ends are inclusive, and the bounds may be given in either order.
        Return a <= Math.Max(val1, val2) AndAlso a >= Math.Min(val1, val2)
    End Function

    ''' <summary>
    ''' Kiểm tra giá trị có bằng value hay không
    ''' </summary>
    ''' <param name="a">giá trị chính</param>
    ''' <param name="value">giá trị so sánh</param>
    ''' <param name="epxilon">sai số</param>
    ''' <returns></returns>
    <System.Runtime.CompilerServices.Extension>
    Public Function Eq(a As Double, value As Double, Optional epxilon As Double = 0.1) As Boolean
        ' Both ends are open, so Eq(2.5, 2, 0.5) is False. The default tolerance is 0.1, not
        ' Epsilon.
        Return a > value - epxilon AndAlso a < value + epxilon
    End Function

    ''' <summary>Text equal ignoring case; Nothing equals only Nothing.</summary>
    <System.Runtime.CompilerServices.Extension>
    Public Function Eq(a As String, b As String) As Boolean
        Return String.Equals(a, b, StringComparison.OrdinalIgnoreCase)
    End Function

    ''' <summary>
    ''' Lấy giá trị tuyệt đối
    ''' </summary>
    ''' <param name="d"></param>
    ''' <returns></returns>
    <System.Runtime.CompilerServices.Extension>
    Public Function Abs(d As Double) As Double
        Return Math.Abs(d)
    End Function

    ''' <summary>
    ''' Lấy một số bất kỳ nằm trong khoảng từ minimumđến maximum.
    ''' </summary>
    ''' <param name="minimum">min</param>
    ''' <param name="maximum">max</param>
    ''' <returns></returns>
    <System.Runtime.CompilerServices.Extension>
    Public Function GetRandomNumber(minimum As Double, maximum As Double) As Double
        ' NextDouble is in [0, 1), so the result lies in [minimum, maximum) when minimum <
        ' maximum.
        Return random.NextDouble() * (maximum - minimum) + minimum
    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Function IsDouble(obj As Object) As Boolean
        Dim out As Double = 0.0
        ' Nothing has no ToString, so this throws instead of returning False.
        Return Double.TryParse(obj.ToString, out)
    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Function IsInteger(obj As Object) As Boolean
        Dim out As Integer = 0
        Return Integer.TryParse(obj, out)
    End Function

    ''' <summary>
    ''' Tăng chuỗi số đếm của chuổi (vd: D1 --> D2, TG10 --> TG11, D001-->D002)
    ''' </summary>
    ''' <param name="text"></param>
    ''' <param name="increment">số lượng tăng/giảm</param>
    ''' <returns></returns>
    <System.Runtime.CompilerServices.Extension>
    Public Function Increase(text As String, Optional increment As Integer = 1) As String
        Dim _result = text
        ' Text with no digit gets "1" appended, even when increment is 0.
        If _result.Where(Function(n) Char.IsNumber(n)).Count = 0 Then
            Return text & "1"
        End If
        If increment = 0 Then
            Return text
        End If

        ' Working on the reversed text makes TakeWhile find the last digit run. For "A1B2" only
        ' the 2 changes.
        Dim rev As String = New String(text.Reverse().ToArray()) 'đảo ngược chuỗi
        Dim item As String = rev 'chuỗi đảo ngược
        ' These are the non-digits after the last number, still reversed.
        Dim _infix As String = New String(item.TakeWhile(Function(n) Not Char.IsNumber(n)).ToArray) 'chuỗi mặc định (D-->D1)
        Dim _approach As IEnumerable(Of Char) = rev.Skip(_infix.Length) 'số
        Dim _number1 As String = New String(_approach.TakeWhile(Function(n) Char.IsNumber(n)).Reverse.ToArray)
        Dim num_temp_N1 As String = _number1
        Dim pre As String = New String(num_temp_N1.Substring(0, num_temp_N1.Length - 1).TakeWhile(Function(n) n.Equals("0"c)).ToArray)
        ' This is everything before the digit run, still reversed, and it is copied back
        ' unchanged.
        Dim _hauto As String = rev.Substring(_infix.Length + _number1.Length)
        ' A digit run beyond the Integer range makes Parse throw.
        Dim _integer As Integer = Integer.Parse(_number1)
        Dim _integer_increase As Integer = _integer + increment
        ' Decrements stop at 0 rather than producing a minus sign.
        If _integer_increase < 0 Then
            _integer_increase = 0
        End If
        'Xử lý chuỗi số
        _number1 = _integer_increase.ToString
        'xây dựng chuỗi mới
        Dim str As Text.StringBuilder = New Text.StringBuilder
        str.Append(_infix)
        str.Append(New String(_number1.Reverse.ToArray))
        'Xử lý chuỗi số 0 đằng trước
        Dim gap = (_number1.Length - _integer.ToString.Length)
        If gap > 0 Then
            If pre.Length > 0 Then
                pre = pre.Remove(0, Math.Min(pre.Length, gap))
            End If
        ElseIf gap < 0 Then
            ' If the number loses digits, zeros are added to keep the width. For example, "TG10"
            ' with -1 becomes "TG09".
            For i = 0 To _integer.ToString.Length - _integer_increase.ToString.Length - 1
                pre &= "0"
            Next
        End If
        'xây dựng chuỗi mới
        str.Append(pre)
        str.Append(_hauto)

        ' The reversed pieces are joined and reversed back, so the final order is prefix, zeros,
        ' number, suffix.
        Return New String(str.ToString.Reverse.ToArray)
    End Function

    ''' <summary>
    ''' Chuyển đổi thành kiểu số thực (float)
    ''' </summary>
    ''' <param name="obj"></param>
    ''' <param name="def">giá trị mặc định khi chuyển đổi bị lỗi</param>
    ''' <returns></returns>
    Public Function CFloat(obj As Object, def As Single) As Single
        Dim out As Single = def
        Try
            ' TryParse writes 0 on failure, so def is put back. Parsing follows the current
            ' culture. The Catch turns Nothing into def.
            If Not Single.TryParse(obj.ToString, out) Then out = def
        Catch
        End Try

        Return out
    End Function

    ''' <summary>
    ''' Chuyển đổi thành kiểu số thực (double)
    ''' </summary>
    ''' <param name="obj"></param>
    ''' <param name="def">giá trị mặc định khi chuyển đổi bị lỗi</param>
    ''' <returns></returns>
    Public Function CDouble(obj As Object, Optional def As Double = 0.0) As Double
        Dim out As Double = def
        Try
            If Not Double.TryParse(obj.ToString, out) Then out = def
        Catch
        End Try
        Return out
    End Function

    ''' <summary>CDouble of a text, as an extension of String (an Object extension would take over bare CDouble calls in classes).</summary>
    <System.Runtime.CompilerServices.Extension>
    Public Function CDouble(str As String, Optional def As Double = 0.0) As Double
        Return CDouble(CObj(str), def)
    End Function
    ''' <summary>
    ''' Chuyển đổi thành kiểu số thực (double)
    ''' </summary>
    ''' <param name="obj"></param>
    ''' <param name="def">giá trị mặc định khi chuyển đổi bị lỗi</param>
    ''' <returns></returns>
    <System.Runtime.CompilerServices.Extension>
    Public Function ToDouble(obj As String, Optional def As Double = 0.0) As Double
        ' Nothing returns def before ToString can throw.
        If obj Is Nothing Then
            Return def
        End If
        Dim out As Double = def
        Try
            If Not Double.TryParse(obj.ToString, out) Then out = def
        Catch
        End Try
        Return out
    End Function

    ''' <summary>
    ''' Chuyển đổi thành kiểu số nguyên
    ''' </summary>
    ''' <param name="str"></param>
    ''' <param name="def">giá trị mặc định khi chuyển đổi bị lỗi</param>
    ''' <returns></returns>
    <System.Runtime.CompilerServices.Extension>
    Public Function [CInt](str As Object, Optional def As Integer = 0) As Integer
        Dim out As Integer = def
        ' There is no Try here, so Nothing throws, unlike ToInt.
        If Not Integer.TryParse(str.ToString, out) Then out = def
        Return out
    End Function

    ''' <summary>
    ''' Chuyển đổi thành kiểu số nguyên
    ''' </summary>
    ''' <param name="str"></param>
    ''' <param name="def">giá trị mặc định khi chuyển đổi bị lỗi</param>
    ''' <returns></returns>
    <System.Runtime.CompilerServices.Extension>
    Public Function ToInt(str As String, Optional def As Integer = 0) As Integer
        Dim out As Integer = def
        ' TryParse returns False for Nothing, so def is returned.
        If Not Integer.TryParse(str, out) Then out = def
        Return out
    End Function

    ''' <summary>
    ''' Lấy giá trị của object
    ''' </summary>
    ''' <param name="obj"></param>
    ''' <returns></returns>
    Private Function Princ(obj As Object) As String
        Dim s As String = ""
        ' Only String, Integer and Double give text. Any other type gives "", and Nothing throws.
        If obj.GetType() = GetType(String) Then
            s = CStr(obj)
        ElseIf obj.GetType() = GetType(Integer) Then
            s = obj.ToString()
        ElseIf obj.GetType() = GetType(Double) Then
            s = obj.ToString()
        End If
        Return s
    End Function

    ''' <summary>
    ''' Trao đổi vị trí của a và b
    ''' </summary>
    ''' <param name="a"></param>
    ''' <param name="b"></param>
    <System.Runtime.CompilerServices.Extension>
    Public Sub Swap(ByRef a As Double, ByRef b As Double)
        Dim temp As Double = a
        a = b
        b = temp
    End Sub

    ''' <summary>
    ''' Trao đổi vị trí của item trong đối tượng list
    ''' </summary>
    ''' <typeparam name="T">kiểu đối tượng</typeparam>
    ''' <param name="list">đối tượng IList</param>
    ''' <param name="indexA">vị trí thứ 1</param>
    ''' <param name="indexB">vị trí thứ 2</param>
    <System.Runtime.CompilerServices.Extension>
    Public Sub Swap(Of T)(ByVal list As IList(Of T), ByVal indexA As Integer, ByVal indexB As Integer)
        Dim temp As T = list(indexA)
        list(indexA) = list(indexB)
        list(indexB) = temp
    End Sub

    ''' <summary>
    ''' Lấy số lượng số phần thập phân của số
    ''' </summary>
    ''' <param name="number"></param>
    ''' <returns></returns>
    <System.Runtime.CompilerServices.Extension>
    Public Function GetDecimal(number As String) As Integer
        ' Counts everything after the first ".", trailing zeros included, so "1.250" gives 3.
        If number.IndexOf(".") < 0 Then Return 0
        Return number.Substring(number.IndexOf(".") + 1).Length
    End Function

    ''' <summary>
    ''' Làm tròn số theo phần trăm
    ''' </summary>
    ''' <param name="d"></param>
    ''' <param name="percent">tỷ lệ làm tròn phần trăm</param>
    ''' <returns></returns>
    <System.Runtime.CompilerServices.Extension>
    Public Function Round(ByVal d As Double, ByVal percent As Double) As Double
        ' A zero step would divide by zero.
        If percent = 0 Then
            Return d
        End If
        ' Snaps to the nearest multiple of percent, with midpoints going to the even multiple.
        ' Round(17, 5) is 15 and Round(12.5, 5) is 10.
        Return Math.Round(((d / percent)), 0) * percent
    End Function


    ''' <summary>
    ''' Tìm và trả về mã tiếp theo
    ''' </summary>
    ''' <param name="KeyCode"></param>
    ''' <returns></returns>
    <System.Runtime.CompilerServices.Extension>
    Public Function NextKeyCode(KeyCode As String) As String
        ' Each byte is the ASCII code of a character. Digits and capitals each roll over within
        ' their own range, for example "A9" becomes "B0" and "AZ" becomes "BA". An empty code has
        ' no last byte and throws.
        Dim kArr() As Byte = System.Text.Encoding.ASCII.GetBytes(KeyCode)
        Dim k_LENGTH As Integer = kArr.Length
        Dim isAllCharMax As Boolean = True
        Dim isAllNumMax As Boolean = True
        For i = 0 To k_LENGTH - 1 - 1
            If kArr(i) <> 90 Then
                isAllCharMax = False
                Exit For
            End If
        Next
        ' With only 'Z' before a final '9', the last byte is set just below 'A', so "ZZ9" becomes
        ' "ZZA".
        If isAllCharMax Then
            If kArr(k_LENGTH - 1) = 57 Then
                kArr(k_LENGTH - 1) = 64
            End If
        End If

        For i = 0 To k_LENGTH - 1
            If kArr(i) <> 57 Then
                isAllNumMax = False
                Exit For
            End If
        Next
        ' An all-'9' code restarts at 'A' followed by zeros, so "999" becomes "A00". The last byte
        ' is set just below '0' for the increment below.
        If isAllNumMax Then
            kArr(k_LENGTH - 1) = 47
            kArr(0) = 65
            For i = 1 To k_LENGTH - 1 - 1
                kArr(i) = 48
            Next
        End If

        For i = k_LENGTH To 1 Step -1
            If i - k_LENGTH = 0 Then
                kArr(i - 1) += 1
            End If
            ' A carry into the first byte that overflows wraps with nothing to carry into, so "ZZ"
            ' becomes "AA".
            If kArr(i - 1) = 58 Then
                kArr(i - 1) = 48
                If i - 2 = -1 Then
                    Exit For
                End If
                kArr(i - 2) += 1
            ElseIf kArr(i - 1) = 91 Then
                kArr(i - 1) = 65
                If i - 2 = -1 Then
                    Exit For
                End If
                kArr(i - 2) += 1
            Else
                Exit For
            End If
        Next
        KeyCode = System.Text.Encoding.ASCII.GetString(kArr)
        Return KeyCode
    End Function

End Module
End Namespace
