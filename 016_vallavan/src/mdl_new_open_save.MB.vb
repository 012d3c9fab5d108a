Imports System.IO

' The strip-footing part of mdl_new_open_save (Mong_bang_new's lists of footings and column stubs),
' kept apart so that the form-settings part builds without the footing classes.
Partial Module mdl_new_open_save
    Public Sub SaveFormMB(MyForm As Form)
        Dim FormName As String = MyForm.Name
        Dim filePath As String = PATH_FORM_SETTINGS & "" & FormName & EXTENSION_FILE

        Dim resStr = GetStringFromControlStateNP(MyForm)
        File.WriteAllText(filePath, resStr)

        For Each mb In SYS_LIST_MB
            If mb.DanhSachCoCot Is Nothing Then mb.DanhSachCoCot = New List(Of TrucHelper.CoCot)
        Next

        Dim sysFilePath As String = System.IO.Path.GetDirectoryName(filePath) & "\" &
                    System.IO.Path.GetFileNameWithoutExtension(filePath) & ".dat"
        SaveDataToFileMB(sysFilePath)
    End Sub

    Public Sub RestoreFormMB(MyForm As Form)
        If Not Directory.Exists(PATH_FORM_SETTINGS) Then Directory.CreateDirectory(PATH_FORM_SETTINGS)
        Dim FormName As String = MyForm.Name
        Dim filePath As String = PATH_FORM_SETTINGS & "" & FormName & EXTENSION_FILE
        If File.Exists(filePath) Then
            Dim xmlString = File.ReadAllText(filePath)

            Dim result As List(Of StateControl) = DeserializeXmlStringToObject(Of List(Of StateControl))(xmlString)
            RestoreSettingsToForm(MyForm, result)

            Dim sysFilePath As String = System.IO.Path.GetDirectoryName(filePath) & "\" &
                    System.IO.Path.GetFileNameWithoutExtension(filePath) & ".dat"
            If File.Exists(sysFilePath) Then LoadDataFromFileMB(sysFilePath)
        End If
    End Sub

    Public Sub ResetFormMB(MyForm As Form)
        If Not Directory.Exists(PATH_FORM_SETTINGS) Then Directory.CreateDirectory(PATH_FORM_SETTINGS)
        Dim FormName As String = "zCAD Mau"
        Dim filePath As String = PATH_FORM_SETTINGS & "" & FormName & EXTENSION_FILE
        If File.Exists(filePath) Then
            Dim xmlString = File.ReadAllText(filePath)

            Dim result As List(Of StateControl) = DeserializeXmlStringToObject(Of List(Of StateControl))(xmlString)
            RestoreSettingsToForm(MyForm, result)

            Dim sysFilePath As String = System.IO.Path.GetDirectoryName(filePath) & "\" &
                    System.IO.Path.GetFileNameWithoutExtension(filePath) & ".dat"
            If File.Exists(sysFilePath) Then LoadDataFromFileMB(sysFilePath)
        End If
    End Sub

    Public Sub NewMB(MyForm As Form)
        If Not Directory.Exists(PATH_FORM_SETTINGS) Then Directory.CreateDirectory(PATH_FORM_SETTINGS)
        Dim FormName As String = "zCAD New"
        Dim filePath As String = PATH_FORM_SETTINGS & "" & FormName & EXTENSION_FILE
        If File.Exists(filePath) Then
            Dim xmlString = File.ReadAllText(filePath)

            Dim result As List(Of StateControl) = DeserializeXmlStringToObject(Of List(Of StateControl))(xmlString)
            RestoreSettingsToForm(MyForm, result)

            Dim sysFilePath As String = System.IO.Path.GetDirectoryName(filePath) & "\" &
                    System.IO.Path.GetFileNameWithoutExtension(filePath) & ".dat"
            If File.Exists(sysFilePath) Then LoadDataFromFileMB(sysFilePath)
        End If
    End Sub

    Public Sub SaveDataToFileMB(filePath As String, Optional lis As List(Of TrucHelper.MongBangNew) = Nothing, Optional lis1 As List(Of TrucHelper.CoCot) = Nothing)
        Try
            Using fs As New FileStream(filePath, FileMode.Create)
                Dim formatter As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter()
                formatter.Binder = New CustomizedBinder()
                Dim listToSave = If(lis Is Nothing, SYS_LIST_MB, lis)
                Dim listCC = If(lis1 Is Nothing, SYS_LIST_CC, lis1)
                formatter.Serialize(fs, listToSave)
                formatter.Serialize(fs, listCC)
            End Using
        Catch ex As Exception
            MsgBox("Không save đủ Data: " & ex.Message)
        End Try
    End Sub

    Public Sub LoadDataFromFileMB(filePath As String)
        Try
            Using fs As New FileStream(filePath, FileMode.Open)
                Dim formatter As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter()
                formatter.Binder = New CustomizedBinder()
                SYS_LIST_MB = DirectCast(formatter.Deserialize(fs), List(Of TrucHelper.MongBangNew))
                SYS_LIST_CC = DirectCast(formatter.Deserialize(fs), List(Of TrucHelper.CoCot))
            End Using
        Catch ex As Exception
        End Try
    End Sub
End Module
