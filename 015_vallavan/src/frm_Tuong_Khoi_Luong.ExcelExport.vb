' Adds export actions to the wall quantity form. Two buttons pass the Data123 grid to two
' different export routines, one copies the grid to the clipboard as tab-separated text, and one
' saves the DKL list as a JSON .esp file. Each grid action first runs the Active_main check; when
' it fails, it shows that dialog modally and stops. The wall and opening classes hold item
' dimensions and lists of deduction sizes, with helpers that total them.
Imports System.ComponentModel
Imports System.IO
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports vallavan.DuToan
Imports Newtonsoft.Json

Partial Public Class frm_Tuong_Khoi_Luong
    Inherits System.Windows.Forms.Form

#If False Then ' the built 016 frm_Tuong_Khoi_Luong.vb declares DKL
    Public DKL As List(Of [DinhMuc])
#End If

#Region "BTN Excel"
    Private Sub btn_excel_Link_Click(sender As Object, e As EventArgs) Handles btn_excel_Link.Click
        Dim ac As New Active_main
        ' When the check returns False, the dialog is shown inside AutoCAD and the export routine
        ' is not called.
        If ac.Kiem_Tra_Ban_Quyen99 = False Then
            Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(ac)
            Return
        End If

        Xuat_tl_excel_New260725(Data123)

        Dim ed9 As Editor = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor
        ed9.WriteMessage(vbLf & "vallaVan chúc bạn làm việc hiệu quả *_*")
    End Sub
#End Region

    Private Sub btn_xuat_excel_Click(sender As Object, e As EventArgs) Handles btn_xuat_excel.Click
        Dim ac As New Active_main
        If ac.Kiem_Tra_Ban_Quyen99 = False Then
            Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(ac)
            Return
        End If

        Xuat_tl_excel_New251224(Data123)

        Dim ed9 As Editor = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor
        ed9.WriteMessage(vbLf & "vallaVan chúc bạn làm việc hiệu quả *_*")
    End Sub


#Region "BTN Copy_Excel"
    Private Sub btn_copy_excel_Click(sender As Object, e As EventArgs) Handles btn_copy_excel.Click
        Dim ac As New Active_main
        If ac.Kiem_Tra_Ban_Quyen99 = False Then
            Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(ac)
            Return
        End If

        ' An empty grid produces nothing and shows no message.
        If Data123.Rows.Count = 0 Then Return

        ' Tạo danh sách tạm để chứa dữ liệu
        Dim clipBuilder As New List(Of String)

        ' Cells in a row are joined with tabs and rows with line feeds, a layout Excel splits into
        ' cells on paste; cells A, empty, 3 become A, tab, tab, 3.
        For Each row As DataGridViewRow In Data123.Rows
            Dim rowBuilder As New List(Of String)

            For Each cell As DataGridViewCell In row.Cells
                ' Lấy giá trị của từng ô và thêm vào danh sách
                rowBuilder.Add(If(cell.Value Is Nothing, "", cell.Value.ToString()))
            Next

            ' Thêm dòng hiện tại vào danh sách tạm, cách nhau bằng tab
            clipBuilder.Add(String.Join(vbTab, rowBuilder))
        Next

        ' Gắn dữ liệu vào Clipboard
        System.Windows.Clipboard.SetText(String.Join(vbLf, clipBuilder))

        System.Windows.MessageBox.Show("Bảng tiên lượng đã được Copy vào Clipboard. Mở Excel dùng Ctrl+V để Paste dữ liệu!", "Thông báo!")
        Dim ed As Editor = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor
        ed.WriteMessage(vbLf & "vallaVan chúc bạn làm việc hiệu quả *_*")
    End Sub


#End Region


    Private Sub btn_Ex_Espro_Click(sender As Object, e As EventArgs) Handles btn_Ex_Espro.Click
        ' Calling the quantity handler with Nothing arguments fills DKL when nothing has been
        ' gathered yet; if it is still empty, an empty JSON array is written.
        If DKL.Count = 0 Then btn_lay_khoi_luong_Click(Nothing, Nothing)

        Debug.Print(CStr(DKL.Count))
        Dim fileName As String = Files.GetSavePath(Me.[GetType]().FullName, "ExportPath", "", "", "ESPro quantity file (*.esp)|*.esp", True)
        ' A Nothing or empty path is treated as a cancel, so no file is touched.
        If fileName Is Nothing OrElse fileName = "" Then
            Return
        End If


        ' Any existing file is removed first so the write below creates it fresh.
        If File.Exists(fileName) Then
            File.Delete(fileName)

        End If

        If File.Exists(fileName) = False Then
            ' Json.NET serialises the whole DKL list with default settings.
            File.WriteAllText(fileName, JsonConvert.SerializeObject(DKL))

        End If
    End Sub

End Class

#If False Then ' a copy of 016 Shop_Tuong/KL_Tuong_Cua_Dong.vb, which the build takes
Namespace Shop_Tuong

    Public Class KLTuongDong
        Public KyHieu As String = ""
        Public TenVL As String = ""
        Public KyHieuVL As String = ""
        Public HatchPattern As String = ""
        Public SoLuong As Integer
        Public Dai, Cao, Day As Double
        ''' <summary>
        ''' Both arrays hold four entries, indices 0 to 3.
        ''' </summary>
        Public CaoTrat() As Double = New Double(3) {}
        Public ModeTrat() As String = New String(3) {}
        Public SLCua As Integer
        Public XayCua As New List(Of Double())
        Public TratCuaTrong As New List(Of Double())
        Public TratCuaNgoai As New List(Of Double())
        Public XayGiao As New List(Of Double())
        Public TratGiaoTrong As New List(Of Double())
        Public TratGiaoNgoai As New List(Of Double())
        Public DsHandle As New List(Of String)
    End Class

    Public Class KLCuaDong
        Public KyHieu As String = ""
        Public TenLoai As String = ""
        Public KyHieuLoai As String = ""
        Public SoLuong As Integer
        Public CaoBau, Rong, CaoCua As Double
        Public ViTri As New List(Of Point3d)
        Public TruXay As New List(Of Double())
        Public TruTratTrong As New List(Of Double())
        Public TruTratNgoai As New List(Of Double())
        Public TratMa As New List(Of Double())
        ''' <summary>
        ''' Each TruXay entry is read as three lengths whose product is summed; {1000, 200, 2100}
        ''' adds 420,000,000.
        ''' </summary>
        Public Function TruXayMm3() As Double
            Dim v As Double = 0
            For Each i In TruXay
                v += i(0) * i(1) * i(2)
            Next
            Return v
        End Function
        ''' <summary>
        ''' Only the first two values of each array count; {900, 2100} adds 1,890,000.
        ''' </summary>
        Public Shared Function TongMm2(lst As List(Of Double())) As Double
            Dim h As Double = 0
            For Each i In lst
                h += i(0) * i(1)
            Next
            Return h
        End Function
        ''' <summary>
        ''' Builds a new list on each call, inside entries first and then outside ones, so changing
        ''' the result leaves both source lists unchanged.
        ''' </summary>
        Public ReadOnly Property TruTrat As List(Of Double())
            Get
                Dim lst As New List(Of Double())(TruTratTrong)
                lst.AddRange(TruTratNgoai)
                Return lst
            End Get
        End Property

        ''' <summary>
        ''' Gives the same total as TongMm2(TruTrat) without building the combined list.
        ''' </summary>
        Public Function TruTratMm2() As Double
            Return TongMm2(TruTratTrong) + TongMm2(TruTratNgoai)
        End Function
    End Class

End Namespace
#End If
