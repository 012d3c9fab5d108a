Imports System
Imports System.Drawing
Imports System.Windows.Forms
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Colors
Imports sxcad.molFunc

Imports System.Net
Imports System.IO
Imports System.Security.Cryptography
Imports System.Diagnostics
Imports Newtonsoft.Json
Imports sxcad.mdl_sxcad_chung
Public Class Command
    Private URL_VERSION As String = "http://updates.cadsoft.example/update/version.sxc"
    Private URL_LOCAL_VERSION As String = Return_App_Path() & "version.sxc"
    Public DuoiFile1 As String = "pfd"
    Public DuoiFile2 As String = "ccd"
    Public DuoiFile3 As String = "cbd"

    <CommandMethod("TEST_THONGBAO")> Public Sub Dang_Ky1()
        Dim frmTB As New FrmThongNorlazo(
        "Phiên bản mới!",
        "sxCAD v3.0 đã sẵn sàng với nhiều tính năng mới.",
        "Nhấn cập nhật để trải nghiệm ngay.",
        "Cập nhật ngay",
        "Bỏ qua"
    )
        ' The handler is attached before ShowDialog, so the main button opens the link while the
        ' dialog is still up.
        frmTB.OnBtnChinhClick = Sub() OpenShell("https://www.cadsuite.example")

        frmTB.ShowDialog()
    End Sub

    <CommandMethod("KiemTraDoLechHW")>
    Public Sub KiemTraDoLechHW()
        Dim s1 = MyHelpers.HDD_SERIAL
        Dim m1 = AESHelper.GetAllMacAddresses()
        Dim s2 = VallavanGuardWrapper.GetHDDSerial()
        Dim m2 = VallavanGuardWrapper.GetMacAddresses()

        ' This uses plain string equality, so values that differ only in case or separators are
        ' reported as a mismatch.
        Dim result = "--- HDD SERIAL ---" & vbCrLf &
                 "VB.NET: " & s1 & vbCrLf &
                 "C++   : " & s2 & vbCrLf &
                 "Khớp không? " & (s1 = s2).ToString() & vbCrLf &
                 "------------------" & vbCrLf &
                 "--- MAC ADDR ---" & vbCrLf &
                 "VB.NET: " & m1 & vbCrLf &
                 "C++   : " & m2 & vbCrLf &
                 "Khớp không? " & (m1 = m2).ToString()

        Autodesk.AutoCAD.ApplicationServices.Core.Application.ShowAlertDialog(result)
    End Sub
    <CommandMethod("DANGKY_SXCAD")>
    Public Sub Dang_Ky()
        Try
            Dim formKichHoat As New Active_main()
            ' ShowModalDialog blocks until the form closes, so the help copy and the @sxCAD.exe
            ' launch only happen after the registration dialog is dismissed.
            Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(formKichHoat)
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            MsgBox("Không thể mở bảng đăng ký: " & ex.Message)
        End Try

        ' Sao chép file help và mở công cụ @sxCAD.exe
        Try
            StartHelp()
            Dim currentPath As String = IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location)
            Dim ietcdPath As String = IO.Path.Combine(currentPath, "@sxCAD.exe")

            If IO.File.Exists(ietcdPath) Then
                OpenShell(ietcdPath)
            End If
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try
    End Sub

    Public Sub Update_moi()
        Dim enter As String = vbLf
        Dim mWeb As New System.Net.WebClient()
        ' The remote file is downloaded before the local check. When the server cannot be
        ' reached, the user is told so and nothing else is done.
        Dim data_version As String
        Try
            data_version = mWeb.DownloadString(URL_VERSION)
        Catch ex As WebException
            MessageBox.Show("Không thể kết nối đến máy chủ cập nhật.", "Thông báo!")
            Exit Sub
        End Try
        ' Tách nội dung thành các dòng
        Dim lines As String() = data_version.Split(New String() {Environment.NewLine, enter}, StringSplitOptions.RemoveEmptyEntries)
        Dim item1 As String = lines(0) ' Lấy giá trị từ lines(0)

        ' Check file local có tồn tại không
        If Not System.IO.File.Exists(URL_LOCAL_VERSION) Then
            ' Nếu file local không tồn tại -> mở Update.exe để cập nhật
            Dim updateExePath As String = Return_App_Path() & "Update.exe"
            If Not System.IO.File.Exists(updateExePath) Then
                MessageBox.Show("Không tìm thấy file: " & updateExePath, "Lỗi", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Else
                Try
                    ' Tạo ProcessStartInfo với WorkingDirectory
                    Dim psi As New ProcessStartInfo()
                    psi.FileName = updateExePath
                    ' The updater starts in the add-in folder instead of inheriting the host's
                    ' current directory.
                    psi.WorkingDirectory = Path.GetDirectoryName(updateExePath) ' Thư mục gốc của sxCAD
                    ' With UseShellExecute False, FileName must be an executable, and it is
                    ' started directly rather than through the shell.
                    psi.UseShellExecute = False
                    Process.Start(psi)
                Catch ex As System.Exception
                    MessageBox.Show("Lỗi khi mở Update.exe: " & ex.Message, "Lỗi", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End Try
            End If
            Exit Sub
        End If

        Dim strInput As String = System.IO.File.ReadAllText(URL_LOCAL_VERSION)
        Dim linesversion As String() = strInput.Split(New String() {Environment.NewLine, enter}, StringSplitOptions.RemoveEmptyEntries)
        Dim item2 As String = linesversion(0) ' Lấy giá trị từ lines(0)
        ' The local version is passed first, so a positive result means the local version is older
        ' than the remote one.
        Dim comparisonResult As Integer = CompareVersions(item2, item1)

        ' Zero or negative means the local version is equal to or newer than the remote one.
        If comparisonResult <= 0 Then
            MessageBox.Show($"Phiên bản: {item2} của bạn hiện đang mới nhất.", "Thông báo!")
        Else
            Dim info As String = $"Có phiên bản V{item1} mới hơn. Click 'OK' để mở form cập nhật."
            MessageBox.Show(info, "Thông báo!")
            Dim updateExePath As String = Return_App_Path() & "Update.exe"
            If Not System.IO.File.Exists(updateExePath) Then
                MessageBox.Show("Không tìm thấy file: " & updateExePath, "Lỗi", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If

            Try
                ' Tạo ProcessStartInfo với WorkingDirectory
                Dim psi As New ProcessStartInfo()
                psi.FileName = updateExePath
                psi.WorkingDirectory = Path.GetDirectoryName(updateExePath) ' Thư mục gốc của sxCAD
                psi.UseShellExecute = False
                Process.Start(psi)
            Catch ex As System.Exception
                MessageBox.Show("Lỗi khi mở Update.exe: " & ex.Message, "Lỗi", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End If
    End Sub
    ''' <summary>
    ''' This follows the same flow as Update_moi, but hands Update.exe to OpenShell without checking
    ''' that it exists.
    ''' </summary>
    Public Sub Update_moi1()
        Dim enter As String = vbLf
        Dim mWeb As New System.Net.WebClient()
        Dim data_version As String = mWeb.DownloadString(URL_VERSION)
        ' Tách nội dung thành các dòng
        Dim lines As String() = data_version.Split(New String() {Environment.NewLine, enter}, StringSplitOptions.RemoveEmptyEntries)
        Dim item1 As String = lines(0) ' Lấy giá trị từ lines(0)

        ' Check file local có tồn tại không
        If Not System.IO.File.Exists(URL_LOCAL_VERSION) Then
            ' Nếu file local không tồn tại -> mở Update.exe để cập nhật
            Dim updateExePath As String = Return_App_Path() & "Update.exe"
            OpenShell(updateExePath)
            Exit Sub
        End If

        Dim strInput As String = System.IO.File.ReadAllText(URL_LOCAL_VERSION)
        Dim linesversion As String() = strInput.Split(New String() {Environment.NewLine, enter}, StringSplitOptions.RemoveEmptyEntries)
        Dim item2 As String = linesversion(0) ' Lấy giá trị từ lines(0)
        Dim comparisonResult As Integer = CompareVersions(item2, item1)

        If comparisonResult <= 0 Then
            MessageBox.Show($"Phiên bản: {item2} của bạn hiện đang mới nhất.", "Thông báo!")
        Else
            Dim info As String = $"Có phiên bản V{item1} mới hơn. Click 'OK' để mở form cập nhật."
            MessageBox.Show(info, "Thông báo!")
            Dim updateExePath As String = Return_App_Path() & "Update.exe"
            OpenShell(updateExePath)

        End If
    End Sub
    ''' <summary>
    ''' Parts are compared as numbers, so "1.10" is newer than "1.9". Missing parts count as 0, so
    ''' "1.2" equals "1.2.0". The result is 1 when v1 is older. A non-numeric part such as "1.2a"
    ''' makes Integer.Parse throw.
    ''' </summary>
    Private Function CompareVersions(v1 As String, v2 As String) As Integer
        ' So sánh phiên bản đơn giản: v1 < v2 -> 1, v1 > v2 -> -1, v1 = v2 -> 0
        Dim parts1() As String = v1.Split("."c)
        Dim parts2() As String = v2.Split("."c)
        Dim count As Integer = Math.Max(parts1.Length, parts2.Length)
        For i As Integer = 0 To count - 1
            Dim num1 As Integer = If(i < parts1.Length, Integer.Parse(parts1(i)), 0)
            Dim num2 As Integer = If(i < parts2.Length, Integer.Parse(parts2(i)), 0)
            If num1 < num2 Then Return 1
            If num1 > num2 Then Return -1
        Next
        Return 0
    End Function

    <CommandMethod("VERSION_SXCAD")>
    Public Sub VERSION()
        Update_moi()
    End Sub

    <CommandMethod("GIAHAN_SXCAD")> Public Sub Gia_Han_ban_quyen()
        OpenShell(Module_vallavan.link_Gia_Han_ban_quyen)
    End Sub

    <CommandMethod("ZALO_SXCAD")> Public Sub Zalo_Group()
        OpenShell(Module_vallavan.link_ZL)
    End Sub
    <CommandMethod("ZLA_SXCAD")> Public Sub Zalo_Admin()
        OpenShell(Module_vallavan.link_ZL_m)
    End Sub

    <CommandMethod("KCT_ZCAD_SXCAD")> Public Sub web_Zcad()
        OpenShell(Module_vallavan.link_web_Zcad)
    End Sub
    <CommandMethod("HUONGDAN_SXCAD")> Public Sub DocHelp()
        MoLink(Module_vallavan.link_Excel_huong_dan)
    End Sub

    Public Sub MoLink(url As String)
        ' UseShellExecute True lets Windows open the URL with its default handler. On .NET it
        ' defaults to False, and a URL is not a valid executable.
        Process.Start(New ProcessStartInfo(url) With {.UseShellExecute = True})
    End Sub

    ' Hàm sao chép file help từ thư mục Data\Icoin ra ổ C:\sxCAD\
    Public Sub StartHelp()
        Try
            ' This is a fixed absolute folder, independent of where the add-in is installed.
            Dim destinationFolder As String = "C:\sxCAD" ' Đường dẫn thư mục đích
            ' Tạo thư mục đích nếu chưa tồn tại
            If Not Directory.Exists(destinationFolder) Then
                Directory.CreateDirectory(destinationFolder)
            End If
            ' Danh sách các file help (chỉ copy những file này)
            Dim helpFiles As String() = {"cot1.bmp", "cot2.bmp", "dam1.bmp", "dam2.bmp", "dangky.bmp",
                "giang_mong.bmp", "help.bmp", "melronia.bmp", "Mong_bang.bmp", "Mong_coc.bmp", "Mong_Don.bmp",
                "san1.bmp", "san2.bmp", "thang_bo.bmp", "thog_ke_thep.bmp", "update.bmp", "zalo.bmp"}

            Dim sourceFolder As String = Return_App_Path() & "Data\Icoin\"

            ' Sao chép từng file help
            For Each helpFile In helpFiles
                Dim sourceFilePath As String = Path.Combine(sourceFolder, helpFile)
                Dim destinationFilePath As String = Path.Combine(destinationFolder, helpFile)

                ' Missing source files are skipped silently, and existing copies in the
                ' destination are overwritten.
                If File.Exists(sourceFilePath) Then
                    File.Copy(sourceFilePath, destinationFilePath, True) ' ghi đè file nếu đã tồn tại
                End If
            Next
        Catch ex As System.Exception
        End Try
    End Sub

    <CommandMethod("SXC_SXCAD")> Public Sub APPMINI_OPEN()
        Dim Path_Root As String = Return_App_Path() ' Lấy thư mục gốc sxcad
        Dim file_miniapp As String = Path_Root & "miniapp.exe" ' Lấy thư mục miniapp chứa tất cả ứng dụng sxcad
        OpenShell(file_miniapp) ' Mở tool miniapp
    End Sub

    Public Function Return_App_Path() As String
        Return_App_Path = System.Reflection.Assembly.GetExecutingAssembly().Location
        Return_App_Path = System.IO.Path.GetDirectoryName(Return_App_Path)
        ' The trailing backslash lets callers append names such as "Data\..." directly.
        If Right(Return_App_Path, 1) <> "\" Then
            Return_App_Path = Return_App_Path + "\"
        End If
    End Function
    Public Sub Ghiregedit()
        Try
            Dim ppath As String = Return_App_Path() & "pfd.exe"

            ' Define our file type extension
            If DuoiFile1.StartsWith(".") = False Then
                DuoiFile1 = "." + DuoiFile1
            End If
            ' ".pfd" becomes "pfd", and that bare name is the class key the extension points to.
            Dim ftype As String = DuoiFile1.Substring(1, DuoiFile1.Length - 1)

            ' Insert the file type key
            Ghi_Khoa(DuoiFile1, ftype)

            ' Insert open command for our filetype
            Ghi_Khoa(ftype & "\shell\open\command", Chr(34) & ppath & Chr(34) & " " & Chr(34) & "%l" & Chr(34) & " ")

            ' Set the default icon
            Ghi_Khoa(ftype & "\DefaultIcon", ppath & ",0")
            'BMH
            Dim cpath As String = Return_App_Path() & "ccd.exe"

            ' Define our file type extension
            If DuoiFile2.StartsWith(".") = False Then
                ' These are the same steps as above, for the second file type.
                DuoiFile2 = "." + DuoiFile2
            End If
            Dim [ctype] As String = DuoiFile2.Substring(1, DuoiFile2.Length - 1)

            ' Insert the file type key
            Ghi_Khoa(DuoiFile2, [ctype])

            ' Insert open command for our filetype
            Ghi_Khoa([ctype] & "\shell\open\command", Chr(34) & cpath & Chr(34) & " " & Chr(34) & "%l" & Chr(34) & " ")

            ' Set the default icon
            Ghi_Khoa([ctype] & "\DefaultIcon", cpath & ",0")
            'Cot Be Tong
            Dim bpath As String = Return_App_Path() & "cbd.exe"

            ' Define our file type extension
            If DuoiFile3.StartsWith(".") = False Then
                ' These are the same steps as above, for the third file type.
                DuoiFile3 = "." + DuoiFile3
            End If
            Dim btype As String = DuoiFile3.Substring(1, DuoiFile3.Length - 1)

            ' Insert the file type key
            Ghi_Khoa(DuoiFile3, btype)

            ' Insert open command for our filetype
            Ghi_Khoa(btype & "\shell\open\command", Chr(34) & bpath & Chr(34) & " " & Chr(34) & "%l" & Chr(34) & " ")

            ' Set the default icon
            Ghi_Khoa(btype & "\DefaultIcon", bpath & ",0")
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try
    End Sub

    ' Writes the default value of a key under HKEY_CLASSES_ROOT and closes the key.
    Private Sub Ghi_Khoa(ByVal subKey As String, ByVal value As String)
        Using k As Microsoft.Win32.RegistryKey = My.Computer.Registry.ClassesRoot.CreateSubKey(subKey)
            k.SetValue("", value, Microsoft.Win32.RegistryValueKind.String)
        End Using
    End Sub

End Class
