Imports System.IO.Compression
Imports System.Threading.Tasks
Imports UpdatesxCAD

Namespace P011
    ''' <summary>
    ''' The updater's jobs through UpdateManager, on file:// addresses and local zip files.
    ''' </summary>
    Public Class UpdateManagerTests
        Implements IDisposable

        Private ReadOnly dir As String = Path.Combine(Path.GetTempPath(), "p011_" & Guid.NewGuid().ToString("N"))
        Private ReadOnly app As String = Path.Combine(dir, "app")
        Private ReadOnly um As New UpdateManager()
        Private ReadOnly completed As New Concurrent.ConcurrentQueue(Of String)
        Private ReadOnly progress As New Concurrent.ConcurrentQueue(Of String)

        Public Sub New()
            Directory.CreateDirectory(app)
            AddHandler um.UpdateCompleted, Sub(ok, msg) completed.Enqueue(ok & ":" & msg)
            AddHandler um.ProgressChanged, Sub(pct, msg) progress.Enqueue(pct & ":" & msg)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Directory.Delete(dir, True)
        End Sub

        Private Function FileUrl(name As String, Optional text As String = Nothing) As String
            Dim p = Path.Combine(dir, name)
            If text IsNot Nothing Then File.WriteAllText(p, text)
            Return New Uri(p).AbsoluteUri
        End Function

        Private Function Check(local As String) As UpdateManager.UpdateInfo
            Dim localPath = Path.Combine(dir, "version.sxc")
            If local IsNot Nothing Then File.WriteAllText(localPath, local & vbLf)
            Dim url = FileUrl("online.sxc", "1.10.2" & vbLf & "file:///x/sxcad.zip" & vbLf & "file:///x/info.rtf" & vbLf)
            Return um.CheckForUpdateAsync(localPath, url).Result
        End Function

        <Fact>
        Public Sub CheckForUpdate_OlderLocalVersion_ReportsOnlineFile()
            Dim info = Check("1.9.5")
            Assert.True(info.IsUpdateAvailable)
            Assert.Equal("1.10.2", info.OnlineVersion)
            Assert.Equal("file:///x/sxcad.zip", info.DownloadUrl)
            Assert.Equal("file:///x/info.rtf", info.InfoUrl)
        End Sub

        <Fact>
        Public Sub CheckForUpdate_ComparesPartByPart_MissingLocalMeansUpdate()
            Assert.False(Check("1.10.2").IsUpdateAvailable)
            Assert.False(Check("1.10.2.1").IsUpdateAvailable)
            Assert.False(Check("2.0").IsUpdateAvailable)
            Assert.True(Check("1.10").IsUpdateAvailable)
            File.Delete(Path.Combine(dir, "version.sxc"))
            Assert.True(Check(Nothing).IsUpdateAvailable)
        End Sub

        <Fact>
        Public Sub CheckForUpdate_ShortOrMissingFile_NoUpdate()
            Dim info = um.CheckForUpdateAsync(Path.Combine(dir, "v"), FileUrl("short.sxc", "1.0" & vbLf & "x")).Result
            Assert.False(info.IsUpdateAvailable)
            Assert.Empty(completed)
            info = um.CheckForUpdateAsync(Path.Combine(dir, "v"), FileUrl("none.sxc")).Result
            Assert.False(info.IsUpdateAvailable)
            Assert.StartsWith("False:Lỗi kiểm tra cập nhật: ", completed.Single())
        End Sub

        Private Function MakeZip(name As String, ParamArray entries() As String) As String
            Dim p = Path.Combine(dir, name)
            Using z = ZipFile.Open(p, ZipArchiveMode.Create)
                For Each e In entries
                    Using w As New StreamWriter(z.CreateEntry(e).Open())
                        w.Write("new " & e)
                    End Using
                Next
            End Using
            Return p
        End Function

        <Fact>
        Public Async Function DownloadAndExtract_WritesFilesOverAppFolder() As Task
            File.WriteAllText(Path.Combine(app, "a.dll"), "old")
            Dim zip = MakeZip("served.zip", "a.dll", "sub/b.txt", "../outside.txt")
            Using z = ZipFile.Open(zip, ZipArchiveMode.Update), s = z.CreateEntry("big.bin", CompressionLevel.NoCompression).Open()
                Dim bytes(1600000) As Byte
                Call New Random(1).NextBytes(bytes)
                s.Write(bytes, 0, bytes.Length)
            End Using
            Dim target = Path.Combine(app, "sxcad.zip")
            Await um.DownloadAndExtractAsync(New Uri(zip).AbsoluteUri, target, app)
            Assert.Equal("True:Cập nhật thành công!", completed.Single())
            Assert.Equal("new a.dll", File.ReadAllText(Path.Combine(app, "a.dll")))
            Assert.Equal("new sub/b.txt", File.ReadAllText(Path.Combine(app, "sub", "b.txt")))
            Assert.False(File.Exists(Path.Combine(dir, "outside.txt")))
            Assert.False(File.Exists(target))
            Assert.Contains("100:Tải xuống hoàn tất. Đang giải nén...", progress)
            ' The sizes are shown in English-formatted kilobytes.
            Assert.True(Threading.SpinWait.SpinUntil(Function() progress.Any(Function(m) m Like "*:Đang tải xuống: *KB / 1,### KB"), 5000))
        End Function

        <Fact>
        Public Async Function DownloadAndExtract_MissingOrBadZip_ReportsFailure() As Task
            Await um.DownloadAndExtractAsync(FileUrl("nothing.zip"), Path.Combine(app, "sxcad.zip"), app)
            Assert.StartsWith("False:Lỗi tải xuống: ", completed.Last())
            Await um.DownloadAndExtractAsync(FileUrl("bad.zip", "not a zip"), Path.Combine(app, "sxcad.zip"), app)
            Assert.StartsWith("False:Lỗi trong quá trình cập nhật: ", completed.Last())
        End Function

        <Fact>
        Public Sub Backup_ZipsTopLevelFilesButZipBakAndUpdater()
            For Each n In {"a.dll", "version.sxc", "old.zip", "x.bak", "Update.exe"}
                File.WriteAllText(Path.Combine(app, n), n)
            Next
            Directory.CreateDirectory(Path.Combine(app, "sub"))
            um.BackupCurrentVersion(app, Path.Combine(app, "Backup"))
            Dim backup = Directory.GetFiles(Path.Combine(app, "Backup")).Single()
            Assert.Matches("Backup_\d{8}_\d{6}\.zip$", backup)
            Using z = ZipFile.OpenRead(backup)
                Assert.Equal({"a.dll", "version.sxc"}, z.Entries.Select(Function(e) e.FullName).OrderBy(Function(n) n))
            End Using
        End Sub

        <Fact>
        Public Async Function Restore_OverwritesFromBackupZip() As Task
            File.WriteAllText(Path.Combine(app, "a.dll"), "current")
            Dim zip = MakeZip("Backup_20240101_000000.zip", "a.dll", "c.txt", "../outside.txt")
            Await um.RestoreVersionAsync(zip, app)
            Assert.Equal("new a.dll", File.ReadAllText(Path.Combine(app, "a.dll")))
            Assert.Equal("new c.txt", File.ReadAllText(Path.Combine(app, "c.txt")))
            Assert.False(File.Exists(Path.Combine(dir, "outside.txt")))
        End Function

        <Fact>
        Public Async Function Restore_FileThatCannotBeWritten_ReportsFailure() As Task
            Directory.CreateDirectory(Path.Combine(app, "a.dll"))
            Dim zip = MakeZip("Backup_20240101_000000.zip", "a.dll", "c.txt")
            Await Assert.ThrowsAsync(Of IOException)(Function() um.RestoreVersionAsync(zip, app))
            Assert.Equal("new c.txt", File.ReadAllText(Path.Combine(app, "c.txt")))
        End Function

        <Fact>
        Public Async Function ReleaseNotes_ReadsUrl_OrSaysUnavailable() As Task
            Assert.Equal("{\rtf1 notes}", Await um.GetReleaseNotesAsync(FileUrl("info.rtf", "{\rtf1 notes}")))
            Assert.Equal("Không thể tải thông tin phiên bản.", Await um.GetReleaseNotesAsync(FileUrl("none.rtf")))
        End Function
    End Class
End Namespace
