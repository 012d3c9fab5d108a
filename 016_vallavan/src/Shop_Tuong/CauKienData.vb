Option Strict Off
Imports System.Globalization

' =====================================================================
'  vallavan.Shop_Tuong.CauKienData  –  Dữ liệu 1 cấu kiện thạch cao
' =====================================================================
Namespace Shop_Tuong
Public Class CauKienData
    ' ── Constants ─────────────────────────────────────────────────────
    Public Const CK_TAG As String = "CK1"          ' marker prefix

    ' ── Properties ────────────────────────────────────────────────────
    Public Property Ten    As String = ""   ' "Vách 1"  "Trần 2"
    Public Property Loai   As String = ""   ' "Vách" | "Trần"

    ' Thông số chung (vách và trần đều có)
    Public Property Cao    As Double = 0
    Public Property Day    As Double = 0

    ' Thông số vách / vị trí thẳng đứng
    Public Property CaoDo  As Double = 0   ' Trần: cao độ sàn trên | Vách: cao độ đặt chân

    ' Thông số trần
    Public Property RongX      As Double = 0   ' Rộng theo X
    Public Property DienTich   As Double = 0   ' Diện tích bề mặt
    Public Property ChuVi      As Double = 0   ' Chu vi

    ' Thông số trát
    Public Property TratMode As String = ""   ' "" | "day" | "cao" | "day|cao"
    Public Property TratDay  As Double = 0
    Public Property TratCao  As Double = 0

    ' Ngàm Âm (nạo vữa)
    Public Property Ngam       As Double = 0

    ' ID Cửa  (AutoCAD Handle chuỗi, e.g. "1A3F")
    Public Property IdCua      As String = ""

    ' Cửa sổ
    Public Property CaoSan     As Double = 0
    Public Property TruSan     As Boolean = False ' Trừ vào diện tích tường?

    ' Chân tường
    Public Property CaoChan    As Double = 0

    ' ── Serialize → single lisp string ───────────────────────────────
    ' "CK1|Vách 1|Vách|3200|75|0|0|0|0|day|0|20|0||0|0|0"
    Public Function Serialize() As String
        ' Field order is the line format, because Deserialize reads by index. New fields must only
        ' be appended at the end, and a full line has 17 parts. A "|" inside a text field becomes
        ' "/" so the split stays aligned, but it does not turn back into "|" when read. Numbers
        ' use invariant culture so a comma decimal separator never appears.
        Return CK_TAG & "|" &
               (Ten  & "").Replace("|"c, "/"c) & "|" &
               (Loai & "").Replace("|"c, "/"c) & "|" &
               Cao.ToString(CultureInfo.InvariantCulture) & "|" &
               Day.ToString(CultureInfo.InvariantCulture) & "|" &
               CaoDo.ToString(CultureInfo.InvariantCulture) & "|" &
               RongX.ToString(CultureInfo.InvariantCulture) & "|" &
               DienTich.ToString(CultureInfo.InvariantCulture) & "|" &
               ChuVi.ToString(CultureInfo.InvariantCulture) & "|" &
               (TratMode & "").Replace("|"c, "/"c) & "|" &
               TratDay.ToString(CultureInfo.InvariantCulture) & "|" &
               TratCao.ToString(CultureInfo.InvariantCulture) & "|" &
               Ngam.ToString(CultureInfo.InvariantCulture) & "|" &
               (IdCua & "").Replace("|"c, "/"c) & "|" &
               CaoSan.ToString(CultureInfo.InvariantCulture) & "|" &
               (If(TruSan, "1", "0")) & "|" &
               CaoChan.ToString(CultureInfo.InvariantCulture)
    End Function

    ' ── Deserialize ────────────────────────────────────────────────────
    Public Shared Function Deserialize(s As String) As CauKienData
        ' Returns Nothing for a null line or one without the "CK1|" prefix.
        If s Is Nothing OrElse Not s.StartsWith(CK_TAG & "|") Then Return Nothing
        ' Split keeps empty entries, so an empty IdCua still holds its own slot.
        Dim parts() As String = s.Split("|"c)
        ' Minimum: marker + ten + loai + cao + day + caoDo = 6
        If parts.Length < 6 Then Return Nothing
        Dim ck = New CauKienData With {
            .Ten  = parts(1),
            .Loai = parts(2),
            .Cao  = PlasterSide.ParseD(parts(3), 0),
            .Day  = PlasterSide.ParseD(parts(4), 0),
            .CaoDo = PlasterSide.ParseD(parts(5), 0)
        }
        ' Extended fields (skip silently if absent – older saves compat)
        If parts.Length >= 12 Then
            ' Fields 6–11 are read only as a group. A line with 7 to 11 parts keeps all of them at
            ' their defaults.
            ck.RongX    = PlasterSide.ParseD(parts(6), 0)
            ck.DienTich = PlasterSide.ParseD(parts(7), 0)
            ck.ChuVi    = PlasterSide.ParseD(parts(8), 0)
            ck.TratMode = parts(9).Trim()
            ck.TratDay  = PlasterSide.ParseD(parts(10), 0)
            ck.TratCao  = PlasterSide.ParseD(parts(11), 0)
        End If
        ' Each later field is optional on its own, so older, shorter lines still load.
        If parts.Length >= 13 Then ck.Ngam  = PlasterSide.ParseD(parts(12), 0)
        If parts.Length >= 14 Then ck.IdCua = parts(13).Trim()
        If parts.Length >= 15 Then ck.CaoSan = PlasterSide.ParseD(parts(14), 0)
        ' Only the exact text "1" (after trimming) reads as True.
        If parts.Length >= 16 Then ck.TruSan = (parts(15).Trim() = "1")
        If parts.Length >= 17 Then ck.CaoChan = PlasterSide.ParseD(parts(16), 0)
        Return ck
    End Function

End Class
End Namespace
