' Keeps the program's shared web links as public strings and opens a link with the system's
' default handler. OpenBrowser starts it through the shell and, if that throws, passes the same
' URL to OpenShell in mdl_vallavan_chung.
Imports System.Reflection
Imports System.Security.Cryptography
Imports System.Windows.Forms
Imports ETABSv1
Imports Microsoft.Win32
Imports Newtonsoft.Json

Module Module_vallavan


#Region "Link Blog vallaVan"
    ''' <summary>
    ''' These are fields rather than constants, so any code can reassign a link at run time.
    ''' </summary>
    Public link_Gia_Han_ban_quyen As String = "https://vendor.example/dangky/dangky.php"
    Public link_WB As String = "http://vendor.example/"
    Public link_YTB As String = "https://www.youtube.com/@exampleproduct?sub_confirmation=1"
    Public link_FB As String = "https://www.facebook.com/exampleproduct"
    Public link_ZL As String = "https://zalo.me/g/examplegroup"
    Public link_ZL_m As String = "https://zalo.me/examplecontact"
    Public link_web_Zcad As String = "https://vendor.example/zcad/zcad.html"
    Public link_Excel_huong_dan As String = "https://product.example/huong-dan"
    Public link_htsale As String = "https://product.example/tinh-toan"
    Public link_VMD As String = "https://www.youtube.com/playlist?list=PLexampleVMD"
    Public link_VMC As String = "https://youtu.be/exampleVMC"
    Public link_MOD As String = "https://youtu.be/exampleMOD"
    Public link_VCE As String = "https://www.youtube.com/playlist?list=PLexampleVCE"
    Public link_VMB As String = "https://www.youtube.com/playlist?list=PLexampleVMB"
    Public link_MBKC As String = "https://www.youtube.com/watch?v=exampleMBKC&t=1s"
    Public link_VCT As String = "https://www.youtube.com/playlist?list=PLexampleVCT"
    Public link_MCD As String = "https://youtu.be/exampleMCD"
    Public link_LTO As String = "https://www.youtube.com/playlist?list=PLexampleLTO"
    Public link_VGM As String = "https://youtu.be/exampleVGM"
    Public link_VBP As String = "https://www.youtube.com/playlist?list=PLexampleVBP"
    Public link_VVB As String = "https://www.youtube.com/playlist?list=PLexampleVVB"
    Public link_VTS1 As String = "https://www.youtube.com/playlist?list=PLexampleVTS1"
    Public link_Video_TKL As String = "https://youtu.be/exampleTKL"

    ''' <summary>
    ''' Works for any target the shell can open, not only web pages, since the string goes straight
    ''' to Process as the file name.
    ''' </summary>
    Public Sub OpenBrowser(url As String)
        ' --- Method 1 ---
        Dim psi As New Process()
        psi.StartInfo.FileName = url
        ' The shell must handle the start so a URL opens in the registered default program.
        ' Without it, Process tries to run the URL as an executable.
        psi.StartInfo.UseShellExecute = True
        Try
            psi.Start()
        Catch ex As Exception
            ' --- Method 2 fallback ---
            mdl_vallavan_chung.OpenShell(url)
        End Try
        ' Releases only this Process object. The opened browser keeps running.
        psi.Dispose()
    End Sub
#End Region

End Module
