' Shows an open-file dialog that starts at the path last saved under the given settings key and
' returns the chosen files. When the user confirms, the first chosen file is saved back under that
' key for the next call.
Imports System.IO
Imports System.Windows.Forms
Namespace EtabsGetInforms
Module OpenEtabs
    Function GetPath(kpath As String, kname As String, Optional multiple As Boolean = False, Optional prompt As String = "", Optional value As String = "",
                     Optional filter As String = "Drawing (*.dwg)|*.dwg|All files (*.*)|*.*") As List(Of String)
        Dim out As New List(Of String)
        value = Regs.[Get](kpath, kname, value)
        Dim dlg As New OpenFileDialog
        dlg.Title = If(prompt = "", vbLf & "Select file", prompt)
        dlg.Filter = filter
        If Not value = "" Then
            dlg.InitialDirectory = Path.GetDirectoryName(value)
            dlg.FileName = Path.GetFileName(value)
        End If
        dlg.Multiselect = multiple
        If dlg.ShowDialog = DialogResult.OK Then
            For Each item In dlg.FileNames
                out.Add(item)
            Next
            Regs.[Set](kpath, kname, dlg.FileName)
        End If
        ' Cancelling returns an empty list and leaves the stored path unchanged.
        Return out
    End Function
End Module
End Namespace
