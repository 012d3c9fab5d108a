' Updates the application folder from a remote manifest. On the first timer tick after the form
' loads, it deletes any local Update.xml, downloads a fresh one, then reads its Folder and File
' elements. Folders are created under the application directory. A file is downloaded when it is
' missing or its local MD5 hex differs from the manifest's MD5 attribute; a changed file is
' fetched to a ".new" sibling and swapped in. Every manifest name must pass IsInsideAppFolder
' first, and status text and downloader events feed the log and progress bar.
Imports System.IO
Imports System.Xml

Public Class Updater
    ''' <summary>
    ''' Assigned by Star_Update and closed in its Finally block; MD5CalcFile declares its own local
    ''' reader, which hides this field.
    ''' </summary>
    Dim reader As XmlTextReader
    ''' <summary>
    ''' WithEvents lets the Handles clauses below bind the downloader's size, progress and
    ''' completion events to the progress bar.
    ''' </summary>
    Private WithEvents _Downloader As New WebFileDownloader
    Dim XMLlink As String = "https://downloads.example/sxcad/Update.xml"
    ''' <summary>
    ''' Each manifest file name is appended directly to this prefix, so the trailing slash is
    ''' required.
    ''' </summary>
    Dim UpdateFolderLink As String = "https://downloads.example/sxcad/"
    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        ' Stopping first makes the update run once per form load instead of on every tick.
        Timer1.Stop()
        ' Removing a leftover manifest from an earlier run keeps Star_Update from reading an old
        ' file list.
        If System.IO.File.Exists(My.Application.Info.DirectoryPath & "\Update.xml") = True Then
            System.IO.File.Delete(My.Application.Info.DirectoryPath & "\Update.xml")
        End If
        LabelStatus.Text = "Downloading file list ..."
        _Downloader.DownloadFileWithProgress(XMLlink, My.Application.Info.DirectoryPath & "\Update.xml")
        ' Star_Update opens the manifest right after this call and does nothing if the file is
        ' absent.
        Star_Update()
    End Sub
    Private Sub Star_Update()
        Dim FileName As String = ""
        ' Set by any caught error and checked at the end so "Update Complete" is only shown when
        ' nothing failed.
        Dim updateFailed As Boolean = False
        If System.IO.File.Exists(My.Application.Info.DirectoryPath & "\Update.xml") = True Then
            Try

                reader = New XmlTextReader(My.Application.Info.DirectoryPath & "\Update.xml")
                ' Without a resolver, external DTDs and entities referenced by the manifest are
                ' not fetched.
                reader.XmlResolver = Nothing
                While (reader.Read())
                    Select Case reader.NodeType
                        Case XmlNodeType.Element
                            'Kiểm tra Folder
                            If reader.Name = "Folder" Then
                                If (reader.AttributeCount > 0) Then
                                    ' Moving onto attributes changes reader.Name to each
                                    ' attribute's name, which is why Name is tested inside the
                                    ' loop.
                                    Do While reader.MoveToNextAttribute
                                        If reader.Name = "Name" AndAlso IsInsideAppFolder(reader.Value) Then
                                            If Not System.IO.Directory.Exists(My.Application.Info.DirectoryPath & "\" & reader.Value) Then
                                                LabelStatus.Text = "Create folder: " & reader.Value
                                                System.IO.Directory.CreateDirectory(My.Application.Info.DirectoryPath & "\" & reader.Value)
                                            End If
                                        End If
                                    Loop
                                End If
                            End If
                            'Kiểm tra File
                            If reader.Name = "File" Then
                                If (reader.AttributeCount > 0) Then
                                    Do While reader.MoveToNextAttribute
                                        ' FileName carries over between attributes, so Name must
                                        ' come before MD5 on the element, as in <File Name="a.dll"
                                        ' MD5="...">.
                                        If reader.Name = "Name" Then
                                            FileName = reader.Value
                                        End If
                                        If reader.Name = "MD5" Then
                                            If FileName <> "" AndAlso IsInsideAppFolder(FileName) Then  ' Kiem tra ten file
                                                If System.IO.File.Exists(My.Application.Info.DirectoryPath & "\" & FileName) Then ' Kiem tra file co ton tai
                                                    ' The comparison is case-sensitive, so the
                                                    ' manifest's MD5 must be lowercase hex to match
                                                    ' MD5CalcFile's output.
                                                    If MD5CalcFile(My.Application.Info.DirectoryPath & "\" & FileName) <> reader.Value Then 'Kiem tra MD5
                                                        Try
                                                            'Download file moi
                                                            LabelStatus.Text = "Downloading file: " & FileName
                                                            ' Downloading to ".new" leaves the current file
                                                            ' untouched until File.Replace swaps the complete
                                                            ' copy in; passing Nothing keeps no backup.
                                                            _Downloader.DownloadFileWithProgress(UpdateFolderLink & FileName, My.Application.Info.DirectoryPath & "\" & FileName & ".new")
                                                            System.IO.File.Replace(My.Application.Info.DirectoryPath & "\" & FileName & ".new", My.Application.Info.DirectoryPath & "\" & FileName, Nothing) ' Thay file
                                                            FileName = ""
                                                        Catch ex As Exception
                                                            updateFailed = True
                                                            ' FileName is not cleared on failure, so the message
                                                            ' still names the file that failed.
                                                            LabelStatus.Text = "Error when download file: " & FileName
                                                        End Try

                                                    End If
                                                Else
                                                    'Download file moi
                                                    Try
                                                        LabelStatus.Text = "Downloading file: " & FileName
                                                        ' A missing file has nothing to replace, so it is
                                                        ' written straight to its final path.
                                                        _Downloader.DownloadFileWithProgress(UpdateFolderLink & FileName, My.Application.Info.DirectoryPath & "\" & FileName)
                                                        FileName = ""
                                                    Catch ex As Exception
                                                        updateFailed = True
                                                        LabelStatus.Text = "Error when download file: " & FileName
                                                    End Try
                                                End If
                                            End If
                                        End If

                                    Loop
                                End If
                            End If


                    End Select
                End While
            Catch ex As Exception
                updateFailed = True
                LabelStatus.Text = "Error: " & ex.Message
            Finally
                ' Runs on success and on parse errors, releasing the manifest file either way.
                If reader IsNot Nothing Then reader.Close()
            End Try
            If Not updateFailed Then LabelStatus.Text = "Update Complete"
        End If

    End Sub
    Public Function MD5CalcFile(ByVal filepath As String) As String
        Using reader As New System.IO.FileStream(filepath, IO.FileMode.Open, IO.FileAccess.Read)
            Using md5 As New System.Security.Cryptography.MD5CryptoServiceProvider
                Dim hash() As Byte = md5.ComputeHash(reader)
                Return ByteArrayToString(hash)
            End Using
        End Using
    End Function

    Private Function ByteArrayToString(ByVal arrInput() As Byte) As String
        ' Two hex characters per byte, so a 16-byte MD5 gives 32 characters.
        Dim sb As New System.Text.StringBuilder(arrInput.Length * 2)
        For i As Integer = 0 To arrInput.Length - 1
            sb.Append(arrInput(i).ToString("X2"))
        Next
        ' "X2" yields uppercase, e.g. 0x0F gives "0F", which this lowers to "0f".
        Return sb.ToString().ToLower
    End Function

    Private Function IsInsideAppFolder(ByVal relativePath As String) As Boolean
        Try
            ' The base path ends with exactly one separator, so "C:\App" does not also match
            ' "C:\AppOther\x".
            Dim basePath As String = Path.GetFullPath(My.Application.Info.DirectoryPath).TrimEnd(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar) & Path.DirectorySeparatorChar
            ' GetFullPath collapses "..", so "..\x.dll" resolves above the base folder and fails
            ' the StartsWith test.
            Dim fullPath As String = Path.GetFullPath(My.Application.Info.DirectoryPath & "\" & relativePath)
            ' The length test rejects names that resolve to the base folder itself, such as "" or
            ' ".".
            Return fullPath.StartsWith(basePath, StringComparison.OrdinalIgnoreCase) AndAlso fullPath.Length > basePath.Length
        Catch ex As Exception
            ' Invalid path characters make GetFullPath throw, and such names are treated as
            ' outside.
            Return False
        End Try
    End Function
    Private Sub LabelStatus_TextChanged(sender As Object, e As EventArgs) Handles LabelStatus.TextChanged
        ' Every status message is appended to the log on its own line.
        Log.Text &= vbCrLf + LabelStatus.Text
    End Sub
    Private Sub _Downloader_FileDownloadSizeObtained(iFileSize As Long) Handles _Downloader.FileDownloadSizeObtained
        ProgBar.Value = 0
        ' Convert.ToInt32 throws for sizes above Int32.MaxValue, so the bar only handles files
        ' under about 2 GB.
        ProgBar.Maximum = Convert.ToInt32(iFileSize)
    End Sub

    Private Sub _Downloader_FileDownloadComplete() Handles _Downloader.FileDownloadComplete
        ProgBar.Value = ProgBar.Maximum

    End Sub

    Private Sub _Downloader_AmountDownloadedChanged(iNewProgress As Long) Handles _Downloader.AmountDownloadedChanged
        ProgBar.Value = Convert.ToInt32(iNewProgress)
        ' Lets the form process pending messages so the bar and log repaint during a download.
        Application.DoEvents()
    End Sub

    Private Sub Updater_Load_1(sender As Object, e As EventArgs) Handles Me.Load
        ' Lets the form paint before the timer starts the update.
        Application.DoEvents()
        Timer1.Start()
    End Sub

    Private Sub pic_sxCAD_Click(sender As Object, e As EventArgs) Handles pic_sxCAD.Click
        System.Diagnostics.Process.Start(link_WB)
    End Sub

    Private Sub Pic_facebook_Click(sender As Object, e As EventArgs) Handles Pic_facebook.Click
        System.Diagnostics.Process.Start(link_FB)
    End Sub

    Private Sub pic_zalo_Click(sender As Object, e As EventArgs) Handles pic_zalo.Click
        System.Diagnostics.Process.Start(link_ZL)
    End Sub

    Private Sub pic_youtube_Click(sender As Object, e As EventArgs) Handles pic_youtube.Click
        System.Diagnostics.Process.Start(link_YTB)
    End Sub

End Class
