Imports System.IO
Imports System.Windows.Forms

''' <summary>
''' All three fields are kept as text and never parsed, so the heights and elevations are saved
''' exactly as entered.
''' </summary>
Public Class TangItem
    Public Property STT As String
    Public Property HTang As String
    Public Property CaoDo As String
End Class

Public Module TangZManager
    ''' <summary>
    ''' Lấy đường dẫn lưu file TangZManager.txt (cùng vị trí sx_Coords_Data.txt)
    ''' </summary>
    Private Function GetFilePath() As String
        Try
            Dim dllPath As String = System.Reflection.Assembly.GetExecutingAssembly().Location
            Dim dllFolder As String = Path.GetDirectoryName(dllPath)
            ' The Data folder beside the add-in assembly is created on first use.
            Dim dataFolder As String = Path.Combine(dllFolder, "Data")
            
            If Not Directory.Exists(dataFolder) Then
                Directory.CreateDirectory(dataFolder)
            End If
            
            Return Path.Combine(dataFolder, "TangZManager.txt")
        Catch ex As Exception
            ' Any failure, such as no write access, is shown to the user and yields an empty path,
            ' which callers treat as "do nothing".
            MessageBox.Show("TangZManager: " & ex.Message)
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Lưu danh sách TangZ vào file TangZManager.txt
    ''' </summary>
    Public Sub SaveTangZ(tangList As IEnumerable(Of TangItem))
        Try
            Dim filePath As String = GetFilePath()
            If String.IsNullOrEmpty(filePath) Then Return

            Dim lines As New List(Of String)()
            ' A null list throws here, before the file is touched, and the error is reported.
            For Each item As TangItem In tangList
                lines.Add($"{item.STT}|{item.HTang}|{item.CaoDo}")
            Next
            ' The file is fully overwritten; an empty list leaves an empty file.
            File.WriteAllLines(filePath, lines)
        Catch ex As Exception
            MessageBox.Show("TangZManager: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Lưu danh sách TangZ từ ListView vào file
    ''' </summary>
    Public Sub SaveTangZ(livZ As ListView)
        Try
            Dim filePath As String = GetFilePath()
            If String.IsNullOrEmpty(filePath) Then Return

            Dim lines As New List(Of String)()
            For i As Integer = 0 To livZ.Items.Count - 1
                ' Every row must have at least three subitems. Otherwise the reported exception
                ' stops the save, and the old file stays unchanged.
                Dim stt As String = livZ.Items(i).SubItems(0).Text
                Dim htang As String = livZ.Items(i).SubItems(1).Text
                Dim caodo As String = livZ.Items(i).SubItems(2).Text
                lines.Add($"{stt}|{htang}|{caodo}")
            Next
            File.WriteAllLines(filePath, lines)
        Catch ex As Exception
            MessageBox.Show("TangZManager: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Đọc danh sách TangZ từ file TangZManager.txt
    ''' </summary>
    Public Function LoadTangZ() As List(Of TangItem)
        Dim items As New List(Of TangItem)()
        
        Try
            Dim filePath As String = GetFilePath()
            If String.IsNullOrEmpty(filePath) OrElse Not File.Exists(filePath) Then Return items

            Dim lines As String() = File.ReadAllLines(filePath)
            For Each line As String In lines
                Dim parts As String() = line.Split("|"c)
                ' Lines with fewer than three fields are skipped, and fields past the third are
                ' ignored. A '|' typed inside a value therefore shifts the columns.
                If parts.Length >= 3 Then
                    items.Add(New TangItem With {
                        .STT = parts(0),
                        .HTang = parts(1),
                        .CaoDo = parts(2)
                    })
                End If
            Next
        Catch ex As Exception
            MessageBox.Show("TangZManager: " & ex.Message)
        End Try
        
        Return items
    End Function

    ''' <summary>
    ''' Đọc từ file và điền vào ListView
    ''' </summary>
    Public Sub LoadTangZToListView(livZ As ListView)
        Try
            Dim items As List(Of TangItem) = LoadTangZ()
            ' The list is cleared even when the file is missing, so it ends up empty rather than
            ' keeping old rows.
            livZ.Items.Clear()
            
            For Each tangItem As TangItem In items
                Dim lvItem As New ListViewItem(tangItem.STT)
                lvItem.SubItems.Add(tangItem.HTang)
                lvItem.SubItems.Add(tangItem.CaoDo)
                livZ.Items.Add(lvItem)
            Next
        Catch ex As Exception
            MessageBox.Show("TangZManager: " & ex.Message)
        End Try
    End Sub
End Module
