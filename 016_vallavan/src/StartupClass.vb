' Runs a tamper check and, when it fails, removes a fixed set of the application's own files. ABC
' calls mdlCCrack.CheckTamper, and on a False result it shows a message and then calls
' DeleteCrackRelatedFiles. That method resolves each path under the application folder and deletes
' the data drawings, rate table, LISP loader, menu file, local version file and three bundled
' libraries.
Imports System
Imports System.Windows.Forms
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Colors
Imports sxcad.molFunc

Imports System.IO
Imports System.Security.Cryptography
Imports Newtonsoft.Json
Imports sxcad.mdl_sxcad_chung
Public Class StartupClass

    ' --- CÁC HÀM KIỂM TRA VÀ XỬ LÝ CRACK ---
    Public Sub ABC()
        ' CheckTamper also returns False when the hash file is absent or any step throws, so a
        ' missing or unreadable hash file leads to the same message and deletion as a real hash
        ' mismatch.
        If Not mdlCCrack.CheckTamper() Then
            MsgBox("Phần mềm đã bị can thiệp. Vui lòng tải lại bản chính thức.")
            DeleteCrackRelatedFiles()
        End If
    End Sub
    ' --- HÀM XÓA CÁC FILE CÓ THỂ CHỨA MÃ CRACK ---
    Public Shared Sub DeleteCrackRelatedFiles()
        ' Only Autodesk.AutoCAD.Runtime.Exception is caught here, so an IOException or
        ' UnauthorizedAccessException from File.Delete reaches the caller, and the files later in
        ' the list are left in place.
        Try
            ' Thư mục ứng dụng hiện tại
            Dim folder As String = IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location)

            ' Các file dữ liệu và thư viện của ứng dụng
            Dim file1 As String = Return_App_Path() & "Data\FontDay.dwg"
            Dim file2 As String = Return_App_Path() & "Data\FontManh.dwg"
            Dim file3 As String = Return_App_Path() & "Data\DinhMuc.txt"
            Dim file4 As String = Return_App_Path() & "@sxCAD.LSP"
            Dim file5 As String = Return_App_Path() & "SXCad.cui"
            Dim file6 As String = Return_App_Path() & "version.sxc"
            Dim file7 As String = Return_App_Path() & "Microsoft.Office.Interop.Excel.dll"
            Dim file8 As String = Return_App_Path() & "MySql.Data.dll"
            Dim file9 As String = Return_App_Path() & "Newtonsoft.Json.dll"

            ' Xóa từng file nếu tồn tại
            If File.Exists(file1) Then File.Delete(file1)
            If File.Exists(file2) Then File.Delete(file2)
            If File.Exists(file3) Then File.Delete(file3)
            If File.Exists(file4) Then File.Delete(file4)
            If File.Exists(file5) Then File.Delete(file5)
            If File.Exists(file6) Then File.Delete(file6)
            If File.Exists(file7) Then File.Delete(file7)
            If File.Exists(file8) Then File.Delete(file8)
            If File.Exists(file9) Then File.Delete(file9)
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try
    End Sub

End Class
