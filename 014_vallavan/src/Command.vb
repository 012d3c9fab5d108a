' Adds AutoCAD commands that check the license, check for updates, open help and launch helper
' executables, plus a routine that writes Windows file associations. Every helper executable and
' data file is found through Return_App_Path, which is the folder of the loaded assembly with a
' trailing backslash. VERSION_SXCAD goes through Update_moi, which compares the first lines of the
' remote and local version files with CompareVersions and starts Update.exe when the remote one is
' newer. DANGKY_SXCAD runs the two license checks in turn, may run setup, then copies icons into
' C:\sxCAD through StartHelp and starts @sxCAD.exe.
Imports System.Net
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.GraphicsInterface
Imports System.Runtime.InteropServices.ComTypes.ITypeInfo
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports Autodesk.AutoCAD.Interop.Common
Imports adWin = Autodesk.AutoCAD.Windows
Imports York_Ucs_Api
Imports System.Threading.Thread
Imports Microsoft.Win32
Public Class Command
    ''' <summary>
    ''' Update_moi uses only the first non-blank line of this remote file.
    ''' </summary>
    Dim URL_VERSION As String = "http://updates.example/sxcad/update/version.sxc"
    ''' <summary>
    ''' Set in a field initializer, so it follows whatever folder the assembly was loaded from.
    ''' </summary>
    Dim URL_LOCAL_VERSION As String = Return_App_Path() & "version.sxc"
    ''' <summary>
    ''' Stored without a leading dot. Ghiregedit adds the dot in place, so after one call these
    ''' fields hold ".pfd", ".ccd" and ".cbd", and a second call leaves them unchanged.
    ''' </summary>
    Public DuoiFile1 As String = "pfd"
    Public DuoiFile2 As String = "ccd"
    Public DuoiFile3 As String = "cbd"
    <Autodesk.AutoCAD.Runtime.CommandMethod("DANGKY_SXCAD")> _
    Public Sub Dang_Ky()
        ' The second license check runs only when the first returns False, and the Active_main
        ' dialog is shown only when both return False.
        If Kiem_Tra_Ban_Quyen() = True Then
            MsgBox("Bạn đang sử dụng bản quyền: Bản cố định trên 1 máy (Mã gửi qua email) !", MsgBoxStyle.Information, "Thông báo !")
        Else
            If Kiem_Tra_Ban_Quyen1() = True Then
                MsgBox("Bạn đang sử dụng bản quyền: Bản USB sử dụng vình viễn!", MsgBoxStyle.Information, "Thông báo !")
            Else
                Dim f As New Active_main()
                Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(f)
            End If
        End If

        ' Setup runs only when CheckRegistryValueIsEmpty returns False for the "RGB_BT" value. The
        ' Else branch does nothing.
        If CheckRegistryValueIsEmpty(mdl_mong_don_s.REGEDIT_MD, "RGB_BT") = False Then
            sxCAD_SETUP()
        Else
        End If

        ' From here to the end of the sub, errors are skipped. A failure inside StartHelp or in
        ' Process.Start does not stop the command and shows no message.
        On Error Resume Next
        Call StartHelp()
        ' The same folder computation as Return_App_Path, so @sxCAD.exe must sit beside the plugin
        ' assembly.
        Dim path As String = [Assembly].GetExecutingAssembly().Location
        path = IO.Path.GetDirectoryName(path)
        If Right(path, 1) <> "\" Then path &= "\"
        Dim a1 As String = path & "@sxCAD.exe"
        Process.Start(a1)
    End Sub

    Public Sub Update_moi()
        ' Splitting on both Environment.NewLine and a bare line feed handles CRLF and LF-only
        ' files. RemoveEmptyEntries drops blank lines, so index 0 is the first line that has text.
        Dim newline = Chr(10)
        Dim webpingclient As New WebClient
        Dim versionFromWeb As String
        Try
            ' Only a WebException is caught here, and it shows a message and returns. Any other
            ' exception goes to the caller.
            versionFromWeb = webpingclient.DownloadString(URL_VERSION)
        Catch ex As WebException
            MessageBox.Show("Không thể kết nối đến máy chủ cập nhật.", "Thông báo!", MessageBoxButtons.OK)
            Return
        End Try
        Dim arr1() As String = versionFromWeb.Split(New String() {Environment.NewLine, newline}, StringSplitOptions.RemoveEmptyEntries)
        Dim versionFromWebResult As String = arr1(0)

        ' When there is no local version file, no comparison is made and Update.exe starts
        ' straight away.
        If Not IO.File.Exists(URL_LOCAL_VERSION) Then
            Dim appPath As String = Return_App_Path() & "Update.exe"
            Process.Start(appPath) : Exit Sub
        End If

        Dim versionFromLocal = IO.File.ReadAllText(URL_LOCAL_VERSION)
        Dim arr2() As String = versionFromLocal.Split(New String() {Environment.NewLine, newline}, StringSplitOptions.RemoveEmptyEntries)
        Dim versionFromLocalResult As String = arr2(0)
        ' The local version goes first, so 1 means the local one is older. For example, local
        ' "2.1" against web "2.3" returns 1 at the second part, because 1 < 3. Equal versions or a
        ' newer local one give 0 or -1.
        Dim result As Integer = CompareVersions(versionFromLocalResult, versionFromWebResult)

        If result <= 0 Then
            MessageBox.Show(String.Format("Phiên bản: {0} của bạn hiện đang mới nhất.", versionFromLocalResult), "Thông báo!", MessageBoxButtons.OK)
            Return
        End If

        ' The box has only an OK button, so Update.exe starts however the box is closed.
        MessageBox.Show(String.Format("Có phiên bản V{0} mới hơn. Click 'OK' để mở form cập nhật.", versionFromWebResult), "Thông báo!", MessageBoxButtons.OK)
        Dim app As String = Return_App_Path() & "Update.exe"
        Process.Start(app)
    End Sub

    ''' <summary>
    ''' Returns 1 when v1 is older than v2, -1 when newer and 0 when equal, which is the reverse of
    ''' the usual Compare order. Each dotted part is compared as an integer, so "1.10" is newer than
    ''' "1.9". Only v1's parts are walked: "1.2" against "1.2.1" gives 0, and a part missing from
    ''' v2 counts as 0. A part that is not a number makes Integer.Parse throw.
    ''' </summary>
    Private Function CompareVersions(v1 As String, v2 As String) As Integer
        Dim b1 = v1.Split("."c)
        Dim b2 = v2.Split("."c)
        For i As Integer = 0 To b1.Length - 1
            Dim a = Integer.Parse(b1(i))
            Dim b = If(i < b2.Length, Integer.Parse(b2(i)), 0)
            If a < b Then Return 1
            If a > b Then Return -1
        Next
        Return 0
    End Function

    <Autodesk.AutoCAD.Runtime.CommandMethod("VERSION_SXCAD")> _
    Public Sub VERSION()
        ' The command only forwards to Update_moi.
        Call Update_moi()
    End Sub

    <Autodesk.AutoCAD.Runtime.CommandMethod("HOTROTUXA")> _
    Public Sub TEAMVIEWER()
        Dim Link As String = link_ZL
        ' The value of link_ZL is handed to Process.Start, so the shell opens it with whatever is
        ' registered for it.
        System.Diagnostics.Process.Start(Link)
    End Sub
    <Autodesk.AutoCAD.Runtime.CommandMethod("HUONGDAN_SXCAD")> _
      Public Sub DocHelp()
        Dim ffr As New Infor_sxCAD
        ' ShowDialog blocks, so @sxCAD.exe starts only after this form is closed.
        ffr.ShowDialog()
        ffr = Nothing

        Dim appaa As String = Return_App_Path() & "@sxCAD.exe"
        Process.Start(appaa)
    End Sub
    Public Sub StartHelp()
        Try


            ' The destination is a fixed folder on drive C:, whatever the install folder is.
            Dim level As String = "C:\sxCAD"
            If Not IO.Directory.Exists(level) Then
                IO.Directory.CreateDirectory(level)
            End If

            'copy tu
            Dim Hinh1 As String = Return_App_Path() & "Data\Icoin\cot1.bmp"
            Dim Hinh2 As String = Return_App_Path() & "Data\Icoin\cot2.bmp"
            Dim Hinh3 As String = Return_App_Path() & "Data\Icoin\dam1.bmp"
            Dim Hinh4 As String = Return_App_Path() & "Data\Icoin\dam2.bmp"
            Dim Hinh5 As String = Return_App_Path() & "Data\Icoin\dangky.bmp"
            Dim Hinh6 As String = Return_App_Path() & "Data\Icoin\giang_mong.bmp"
            Dim Hinh7 As String = Return_App_Path() & "Data\Icoin\help.bmp"
            Dim Hinh8 As String = Return_App_Path() & "Data\Icoin\melronia.bmp"
            Dim Hinh9 As String = Return_App_Path() & "Data\Icoin\Mong_bang.bmp"
            Dim Hinh10 As String = Return_App_Path() & "Data\Icoin\Mong_coc.bmp"
            Dim Hinh11 As String = Return_App_Path() & "Data\Icoin\Mong_Don.bmp"
            Dim Hinh12 As String = Return_App_Path() & "Data\Icoin\san1.bmp"
            Dim Hinh13 As String = Return_App_Path() & "Data\Icoin\san2.bmp"
            Dim Hinh14 As String = Return_App_Path() & "Data\Icoin\thang_bo.bmp"
            Dim Hinh15 As String = Return_App_Path() & "Data\Icoin\thog_ke_thep.bmp"
            Dim Hinh16 As String = Return_App_Path() & "Data\Icoin\update.bmp"
            Dim Hinh17 As String = Return_App_Path() & "Data\Icoin\zalo.bmp"

            'ra
            Dim HinhR1 As String = "C:\sxCAD\cot1.bmp"
            Dim HinhR2 As String = "C:\sxCAD\cot2.bmp"
            Dim HinhR3 As String = "C:\sxCAD\dam1.bmp"
            Dim HinhR4 As String = "C:\sxCAD\dam2.bmp"
            Dim HinhR5 As String = "C:\sxCAD\dangky.bmp"
            Dim HinhR6 As String = "C:\sxCAD\\giang_mong.bmp"
            Dim HinhR7 As String = "C:\sxCAD\help.bmp"
            Dim HinhR8 As String = "C:\sxCAD\melronia.bmp"
            Dim HinhR9 As String = "C:\sxCAD\Mong_bang.bmp"
            Dim HinhR10 As String = "C:\sxCAD\Mong_coc.bmp"
            Dim HinhR11 As String = "C:\sxCAD\Mong_Don.bmp"
            Dim HinhR12 As String = "C:\sxCAD\san1.bmp"
            Dim HinhR13 As String = "C:\sxCAD\san2.bmp"
            Dim HinhR14 As String = "C:\sxCAD\thang_bo.bmp"
            Dim HinhR15 As String = "C:\sxCAD\thog_ke_thep.bmp"
            Dim HinhR16 As String = "C:\sxCAD\update.bmp"
            Dim HinhR17 As String = "C:\sxCAD\zalo.bmp"

            ' File.Copy without an overwrite argument throws when the target already exists, and
            ' the remaining copies are then skipped. The Catch below handles only
            ' Autodesk.AutoCAD.Runtime.Exception, so that IOException leaves this sub. When the
            ' caller is Dang_Ky, its On Error Resume Next absorbs it.
            IO.File.Copy(Hinh1, HinhR1)
            IO.File.Copy(Hinh2, HinhR2)
            IO.File.Copy(Hinh3, HinhR3)
            IO.File.Copy(Hinh4, HinhR4)
            IO.File.Copy(Hinh5, HinhR5)
            IO.File.Copy(Hinh6, HinhR6)
            IO.File.Copy(Hinh7, HinhR7)
            IO.File.Copy(Hinh8, HinhR8)
            IO.File.Copy(Hinh9, HinhR9)
            IO.File.Copy(Hinh10, HinhR10)
            IO.File.Copy(Hinh11, HinhR11)
            IO.File.Copy(Hinh12, HinhR12)
            IO.File.Copy(Hinh13, HinhR13)
            IO.File.Copy(Hinh14, HinhR14)
            IO.File.Copy(Hinh15, HinhR15)
            IO.File.Copy(Hinh16, HinhR16)
            IO.File.Copy(Hinh17, HinhR17)


        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try
    End Sub
    <Autodesk.AutoCAD.Runtime.CommandMethod("SXC_SXCAD")> _
      Public Sub APPMINI_OPEN()
        ' miniapp.exe is looked up in the plugin folder and started as a separate process.
        Dim appAA As String = Return_App_Path() & "miniapp.exe"
        Process.Start(appAA)
    End Sub

    ''' <summary>
    ''' The trailing backslash lets callers append a file name directly, for example folder &amp;
    ''' "Update.exe".
    ''' </summary>
    Public Function Return_App_Path() As String
        Dim path As String = [Assembly].GetExecutingAssembly().Location
        path = IO.Path.GetDirectoryName(path)
        If Right(path, 1) <> "\" Then path &= "\"
        Return path
    End Function

    ''' <summary>
    ''' For each of the three extensions, writes HKEY_CLASSES_ROOT\.ext with the ProgID "ext" as its
    ''' default value. It then writes that ProgID's shell\open\command and DefaultIcon keys, both
    ''' pointing at the matching exe in the plugin folder.
    ''' </summary>
    Public Sub Ghiregedit()
        ' Kiểm tra định dạng file
        Try
            Dim Duong_dan1 As String = Return_App_Path() & "pfd.exe"
            ' A dot is added when missing, and Substring(1) removes it again to form the ProgID.
            ' For example, "pfd" becomes ".pfd" with ProgID "pfd".
            If DuoiFile1.StartsWith(".") = False Then
                DuoiFile1 = "." & DuoiFile1
            End If
            Dim dinhdangfile1 As String = DuoiFile1.Substring(1, DuoiFile1.Length - 1)
            My.Computer.Registry.ClassesRoot.CreateSubKey(DuoiFile1).SetValue("", dinhdangfile1, RegistryValueKind.String)
            ' The command is the exe path followed by a quoted %l, which Windows replaces with the
            ' long path of the opened file. ",0" in DefaultIcon selects the first icon in that
            ' exe.
            My.Computer.Registry.ClassesRoot.CreateSubKey(dinhdangfile1 & "\shell\open\command").SetValue("", Duong_dan1 & " ""%l"" ", RegistryValueKind.String)
            My.Computer.Registry.ClassesRoot.CreateSubKey(dinhdangfile1 & "\DefaultIcon").SetValue("", Duong_dan1 & ",0", RegistryValueKind.String)

            ' Same three writes for the second extension, pointing at ccd.exe.
            Dim Duong_dan2 As String = Return_App_Path() & "ccd.exe"
            If DuoiFile2.StartsWith(".") = False Then
                DuoiFile2 = "." & DuoiFile2
            End If
            Dim dinhdangfile2 As String = DuoiFile2.Substring(1, DuoiFile2.Length - 1)
            My.Computer.Registry.ClassesRoot.CreateSubKey(DuoiFile2).SetValue("", dinhdangfile2, RegistryValueKind.String)
            My.Computer.Registry.ClassesRoot.CreateSubKey(dinhdangfile2 & "\shell\open\command").SetValue("", Duong_dan2 & " ""%l"" ", RegistryValueKind.String)
            My.Computer.Registry.ClassesRoot.CreateSubKey(dinhdangfile2 & "\DefaultIcon").SetValue("", Duong_dan2 & ",0", RegistryValueKind.String)

            ' Same three writes for the third extension, pointing at cbd.exe.
            Dim Duong_dan3 As String = Return_App_Path() & "cbd.exe"
            If DuoiFile3.StartsWith(".") = False Then
                DuoiFile3 = "." & DuoiFile3
            End If
            Dim dinhdangfile3 As String = DuoiFile3.Substring(1, DuoiFile3.Length - 1)
            My.Computer.Registry.ClassesRoot.CreateSubKey(DuoiFile3).SetValue("", dinhdangfile3, RegistryValueKind.String)
            My.Computer.Registry.ClassesRoot.CreateSubKey(dinhdangfile3 & "\shell\open\command").SetValue("", Duong_dan3 & " ""%l"" ", RegistryValueKind.String)
            ' Only Autodesk.AutoCAD.Runtime.Exception is caught, so registry access errors such as
            ' UnauthorizedAccessException reach the caller. Keys written before such an error stay
            ' in the registry.
            My.Computer.Registry.ClassesRoot.CreateSubKey(dinhdangfile3 & "\DefaultIcon").SetValue("", Duong_dan3 & ",0", RegistryValueKind.String)

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try
    End Sub
End Class
