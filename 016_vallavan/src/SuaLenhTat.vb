' Reads a Lisp file line by line and turns each line starting with "(defun c:" into a
' SuaLenhTatInfo, using the comment line just above it as the description. The list from
' LoadCommandsFromLsp then feeds AddLenhTatVaoLV, which shows it as numbered ListView rows.
Imports System.IO

Public Class SuaLenhTatInfo
    Public Property Code As String
    Public Property Description As String
    Public Property RawDefun As String
End Class
Public Class SuaLenhTat

    Public Function LoadCommandsFromLsp(filePath As String) As List(Of SuaLenhTatInfo)
        Dim commands As New List(Of SuaLenhTatInfo)
        Dim lines() As String = File.ReadAllLines(filePath)
        Dim lastComment As String = ""
        For Each line As String In lines
            Dim trimmedLine As String = line.Trim
            ' A ";" line becomes the pending description. Any other non-blank line that is not a
            ' defun discards it, so blank lines between the comment and the defun keep it.
            If trimmedLine.StartsWith(";") Then
                lastComment = trimmedLine.Substring(1).Trim
            ElseIf trimmedLine <> "" AndAlso Not trimmedLine.StartsWith("(defun c:") Then
                lastComment = ""
            End If
            If trimmedLine.StartsWith("(defun c:") Then
                Dim cmdCode As String = ""
                Dim temp As String = trimmedLine.Replace("(defun c:", "")
                ' Code is the text before the first "(". "(defun c:ABC (/ x)" gives "ABC " with
                ' its space kept. If there is no "(", or it comes first, Code stays empty.
                Dim index As Integer = temp.IndexOf("(")
                If index > 0 Then
                    cmdCode = temp.Substring(0, index)
                End If
                commands.Add(New SuaLenhTatInfo With {
                    .Code = cmdCode,
                    .Description = lastComment,
                    .RawDefun = trimmedLine
                })
                lastComment = ""
            End If
        Next
        Return commands
    End Function
    Public Sub AddLenhTatVaoLV(cmdList As List(Of SuaLenhTatInfo), lv As ListView)
        lv.Items.Clear()
        Dim stt As Integer = 1
        For Each cmd As SuaLenhTatInfo In cmdList
            ' The first column is a row number starting at 1. Description and code follow as
            ' sub-items.
            Dim lvItem As New ListViewItem(stt.ToString)
            lvItem.SubItems.Add(cmd.Description)
            lvItem.SubItems.Add(cmd.Code)
            lv.Items.Add(lvItem)
            stt += 1
        Next
    End Sub
End Class
