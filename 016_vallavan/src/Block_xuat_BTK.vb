Imports System.Runtime.InteropServices
Imports Autodesk.AutoCAD.Internal
Imports Autodesk.AutoCAD.DatabaseServices

Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
''' <summary>
''' Lớp mô tả thông tin của một BlockReference
''' </summary>
Public Class Block_xuat_BTK
    ''' <summary>
    ''' Tham chiếu đến khối trong AutoCAD
    ''' </summary>
    Public BlockReference As BlockReference

    ''' <summary>
    ''' Danh sách các Attribute
    ''' </summary>
    Public Attributes As Dictionary(Of String, String)

    ''' <summary>
    ''' Danh sách ObjectId của các Attribute để cập nhật/ghi đè giá trị khi cần
    ''' </summary>
    Public AttributeIDs As Dictionary(Of String, ObjectId)

    ''' <summary>
    ''' Values stay as the raw attribute text; none are parsed as numbers.
    ''' </summary>
    Public Property STT As String
    Public Property DuongKinh As String 
    Public Property ChieuDai As String
    Public Property OneCK As String
    Public Property ToanBo As String
    Public Property TongChieuDai As String
    Public Property TrongLuong As String

    ''' <summary>
    ''' Đọc các giá trị trong BlockReference
    ''' </summary>
    ''' <param name="br">Khối cần đọc</param>
    ''' <param name="tr">Giao dịch cần đọc</param>
    Sub New(br As BlockReference, tr As Transaction)
        ' Tag lookups in both dictionaries ignore case.
        Attributes = New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        AttributeIDs = New Dictionary(Of String, ObjectId)(StringComparer.OrdinalIgnoreCase)

        BlockReference = br

        ' 1. Đọc Attribute của Block
        For Each attId As ObjectId In br.AttributeCollection
            ' Objects that are not attribute references are skipped. tr must be an open
            ' transaction on br's database.
            Dim ar As AttributeReference = TryCast(tr.GetObject(attId, OpenMode.ForRead), AttributeReference)
            If ar IsNot Nothing Then
                ' If a block repeats a tag, only the first attribute with that tag is kept.
                If Not Attributes.ContainsKey(ar.Tag) AndAlso
                       Not AttributeIDs.ContainsKey(ar.Tag) Then

                    Attributes.Add(ar.Tag, ar.TextString)
                    AttributeIDs.Add(ar.Tag, attId)
                End If
            End If
        Next

        ' Each property has two alias tags. If a block has both, the one enumerated later
        ' overwrites the first. A property with no matching tag stays Nothing.
        For Each key In Attributes.Keys
            Select Case key
                Case "SH", "SHT"
                    STT = Attributes.Item(key)
                Case "DK"
                    DuongKinh = Attributes.Item(key)
                Case "DAI", "L"
                    ChieuDai = Attributes.Item(key)
                Case "SL1", "SCK"
                    OneCK = Attributes.Item(key)
                Case "SLA", "TSL"
                    ToanBo = Attributes.Item(key)
                Case "DT", "TCD"
                    TongChieuDai = Attributes.Item(key)
                Case "TL", "TKL"
                    TrongLuong = Attributes.Item(key)
            End Select
        Next

    End Sub

End Class
