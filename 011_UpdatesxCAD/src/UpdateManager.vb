Imports System.Collections.Generic
Imports System.IO
Imports System.IO.Compression
Imports System.Net

Public Class UpdateManager

    Public Event ProgressChanged(percentage As Integer, message As String)
    Public Event UpdateCompleted(success As Boolean, message As String)

    ' --- Xử lý tải xuống và giải nén file ---
    Private Sub OnDownloadProgressChanged(sender As Object, e As DownloadProgressChangedEventArgs)
        Dim message As String = $"Đang tải xuống: {Extensions.ToEnglishKb(e.BytesReceived)} / {Extensions.ToEnglishKb(e.TotalBytesToReceive)}"
        RaiseEvent ProgressChanged(e.ProgressPercentage, message)
    End Sub

    Private _client As New WebClient()

    Private Shared Function IsInsideFolder(baseFolder As String, candidatePath As String) As Boolean
        Dim root As String = Path.GetFullPath(If(String.IsNullOrEmpty(baseFolder), ".", baseFolder))
        If Not root.EndsWith(Path.DirectorySeparatorChar.ToString()) Then root &= Path.DirectorySeparatorChar
        Dim fullPath As String = Path.GetFullPath(candidatePath)
        If Not fullPath.EndsWith(Path.DirectorySeparatorChar.ToString()) AndAlso
           String.Equals(fullPath & Path.DirectorySeparatorChar, root, StringComparison.OrdinalIgnoreCase) Then
            Return True
        End If
        Return fullPath.StartsWith(root, StringComparison.OrdinalIgnoreCase)
    End Function

    Private Sub ExtractZip(zipPath As String, extractPath As String)
        ' Giải nén để ghi đè lên thư mục AutoCAD
        Using archive As ZipArchive = ZipFile.OpenRead(zipPath)
            Dim total As Integer = archive.Entries.Count
            Dim current As Integer = 0

            ' Lấy đường dẫn file đang chạy hiện tại để Update.exe tự cập nhật
            Dim currentExe As String = Process.GetCurrentProcess().MainModule.FileName

            For Each entry As ZipArchiveEntry In archive.Entries
                Dim destinationPath As String = Path.Combine(extractPath, entry.FullName)

                If Not IsInsideFolder(extractPath, destinationPath) Then
                    current += 1
                    Continue For
                End If

                ' Bỏ qua file Update.exe đang chạy để tránh lock file
                If String.Equals(destinationPath, currentExe, StringComparison.OrdinalIgnoreCase) Then
                    current += 1
                    Continue For
                End If

                If String.IsNullOrEmpty(entry.Name) Then
                    Directory.CreateDirectory(destinationPath)
                Else
                    Dim dir As String = Path.GetDirectoryName(destinationPath)
                    If Not Directory.Exists(dir) Then Directory.CreateDirectory(dir)
                    Try
                        entry.ExtractToFile(destinationPath, True)
                    Catch ex As IOException
                        ' Bỏ qua nếu file đang bị khóa, trừ file dll/exe
                        If destinationPath.EndsWith(".dll") OrElse destinationPath.EndsWith(".exe") Then
                            Throw New Exception($"Không thể ghi đè file đang chạy: {entry.Name}. Vui lòng tắt hết AutoCAD.")
                        End If
                    End Try
                End If
                current += 1

                Dim percent As Integer = CInt((current / total) * 100)
            Next
        End Using
    End Sub

    Private Function CompareVersions(v1 As String, v2 As String) As Integer
        ' So sánh phiên bản dạng x.x.x.x
        Dim parts1() As String = v1.Trim().Split("."c)
        Dim parts2() As String = v2.Trim().Split("."c)

        Dim maxLength As Integer = Math.Max(parts1.Length, parts2.Length)

        For i As Integer = 0 To maxLength - 1
            Dim num1 As Integer = 0
            Dim num2 As Integer = 0

            If i < parts1.Length Then Integer.TryParse(parts1(i), num1)
            If i < parts2.Length Then Integer.TryParse(parts2(i), num2)

            If num1 < num2 Then Return 1
            If num1 > num2 Then Return -1
        Next

        Return 0
    End Function

    ' --- Backup và Restore Functions ---

    Public Sub BackupCurrentVersion(appPath As String, backupFolder As String)
        Try
            If Not Directory.Exists(backupFolder) Then Directory.CreateDirectory(backupFolder)

            ' Tên file backup theo đồng hồ hệ thống
            Dim timeStr As String = DateTime.Now.ToString("yyyyMMdd_HHmmss")
            Dim backupZipPath As String = Path.Combine(backupFolder, $"Backup_{timeStr}.zip")

            Using archive As ZipArchive = ZipFile.Open(backupZipPath, ZipArchiveMode.Create)
                ' Tránh zip file .zip và .bak cũ, cũng như chính file update.exe
                Dim files = Directory.GetFiles(appPath)
                For Each filePath In files
                    Dim fileName = Path.GetFileName(filePath)
                    If fileName.EndsWith(".zip") OrElse fileName.EndsWith(".bak") OrElse fileName.ToLower().Contains("update.exe") Then
                        Continue For
                    End If
                    Try
                        archive.CreateEntryFromFile(filePath, fileName)
                    Catch ex As IOException
                        ' File locked, skip backup for it
                    Catch ex As Exception
                    End Try
                Next
            End Using
        Catch ex As Exception
            Throw New Exception("Lỗi khi tạo file backup: " & ex.Message)
        End Try
    End Sub

    Public Class UpdateInfo
        Public Property IsUpdateAvailable As Boolean
        Public Property OnlineVersion As String
        Public Property DownloadUrl As String
        Public Property InfoUrl As String

        Public Sub New(isAvailable As Boolean, version As String, dlUrl As String, iUrl As String)
            Me.IsUpdateAvailable = isAvailable
            Me.OnlineVersion = version
            Me.DownloadUrl = dlUrl
            Me.InfoUrl = iUrl
        End Sub
    End Class

    ' Kiểm tra phiên bản online so sánh với phiên bản local
    Public Async Function CheckForUpdateAsync(localVersionPath As String, updateUrl As String) As Task(Of UpdateInfo)
        Try
            ' Tải file txt chứa thông tin bản cập nhật
            Dim onlineData As String = Await _client.DownloadStringTaskAsync(updateUrl)

            ' Xử lý chuỗi trả về (file text lưu 3 dòng: version, link download, link thông tin)
            Dim lines = onlineData.Split({Environment.NewLine, vbLf}, StringSplitOptions.RemoveEmptyEntries)
            If lines.Length < 3 Then Return New UpdateInfo(False, "", "", "")

            Dim onlineVersion As String = lines(0)
            Dim downloadUrl As String = lines(1)
            Dim infoUrl As String = lines(2)

            ' Kiểm tra file phiên bản hiện tại
            If Not File.Exists(localVersionPath) Then
                ' Nếu không có local version thì bắt buộc đưa ra là có bản cập nhật (tránh ko có file version)
                Return New UpdateInfo(True, onlineVersion, downloadUrl, infoUrl)
            End If

            Dim localLines() As String = File.ReadAllLines(localVersionPath)
            If localLines.Length = 0 Then Return New UpdateInfo(True, onlineVersion, downloadUrl, infoUrl)
            Dim localData As String = localLines(0).Trim()

            ' So sánh phiên bản theo từng phần số
            Dim cmp As Integer = CompareVersions(localData, onlineVersion)
            Dim isnew As Boolean = (cmp > 0) ' 0 là cùng phiên bản, -1 là version local mới hơn, 1 là version local cũ hơn

            Return New UpdateInfo(isnew, onlineVersion, downloadUrl, infoUrl)
        Catch ex As Exception
            RaiseEvent UpdateCompleted(False, "Lỗi kiểm tra cập nhật: " & ex.Message)
            Return New UpdateInfo(False, "", "", "")
        End Try
    End Function

    ' Thực hiện tải và thay file
    Public Async Function DownloadAndExtractAsync(downloadUrl As String, destinationPath As String, extractPath As String) As Task
        Try
            ' Đăng ký progress
            RemoveHandler _client.DownloadProgressChanged, AddressOf OnDownloadProgressChanged
            AddHandler _client.DownloadProgressChanged, AddressOf OnDownloadProgressChanged
            ' Thực hiện
            Await _client.DownloadFileTaskAsync(New Uri(downloadUrl), destinationPath)
            RemoveHandler _client.DownloadProgressChanged, AddressOf OnDownloadProgressChanged

            RaiseEvent ProgressChanged(100, "Tải xuống hoàn tất. Đang giải nén...")

            ' Giải nén (chạy async tránh đơ UI nếu file nặng)
            Await Task.Run(Sub() ExtractZip(destinationPath, extractPath))

            ' Chạy thành công thì xóa file zip tải về
            If File.Exists(destinationPath) Then File.Delete(destinationPath)

            RaiseEvent UpdateCompleted(True, "Cập nhật thành công!")
        Catch ex As WebException
            If ex.Status = WebExceptionStatus.ProtocolError Then
                Dim resp = CType(ex.Response, HttpWebResponse)
                If resp.StatusCode = HttpStatusCode.NotFound Then
                    RaiseEvent UpdateCompleted(False, "Phiên bản này không tồn tại trên hệ thống!")
                    Exit Try
                End If
            End If
            RaiseEvent UpdateCompleted(False, "Lỗi tải xuống: " & ex.Message)
        Catch ex As Exception
            RaiseEvent UpdateCompleted(False, "Lỗi trong quá trình cập nhật: " & ex.Message)
        End Try
    End Function

    Public Async Function GetReleaseNotesAsync(url As String) As Task(Of String)
        Try
            ' Gửi request tải nội dung HTML
            Using reader As New StreamReader(Await _client.OpenReadTaskAsync(url))
                Return Await reader.ReadToEndAsync()
            End Using
        Catch ex As Exception
            Return "Không thể tải thông tin phiên bản."
        End Try
    End Function

    Public Async Function RestoreVersionAsync(backupPath As String, restorePath As String) As Task
        Await Task.Run(Sub()
                           Dim failed As New List(Of String)()
                           Using archive As ZipArchive = ZipFile.OpenRead(backupPath)
                               For Each entry As ZipArchiveEntry In archive.Entries
                                   Dim destinationPath As String = Path.Combine(restorePath, entry.FullName)
                                   If Not IsInsideFolder(restorePath, destinationPath) Then Continue For
                                   Try
                                       Dim dir As String = Path.GetDirectoryName(destinationPath)
                                       If Not Directory.Exists(dir) Then Directory.CreateDirectory(dir)
                                       If String.IsNullOrEmpty(entry.Name) Then Continue For
                                       entry.ExtractToFile(destinationPath, True)
                                   Catch ex As Exception
                                       ' Có thể lỗi nếu file đang bị lock trong lúc khôi phục
                                       failed.Add(entry.FullName)
                                   End Try
                               Next
                           End Using
                           If failed.Count > 0 Then Throw New IOException("Không thể khôi phục các file: " & String.Join(", ", failed))
                       End Sub)
    End Function

End Class
