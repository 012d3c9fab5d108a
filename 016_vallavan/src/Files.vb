Namespace DuToan
''' <summary>
''' The plug-in's own files: its folder, the sample files (norms, quantities, prices) in its Data folder,
''' and the save path an export asks for.
''' </summary>
Partial Module Files
    ''' <summary>The folder that holds this assembly.</summary>
    Public ReadOnly Property AssemblyDirectory As String
        Get
            Return IO.Path.GetDirectoryName(GetType(Files).Assembly.Location)
        End Get
    End Property

    ''' <summary>The lines of Data\&lt;kind&gt;.txt, for example Data\DinhMuc.txt for the norms.</summary>
    Public Function ReadSampleFile(kind As DuToan.LoaiFile) As String()
        Return IO.File.ReadAllLines(IO.Path.Combine(AssemblyDirectory, "Data", kind.ToString & ".txt"))
    End Function

    ''' <summary>
    ''' Asks for a file to save, starting at the path saved under kpath\kname the last time (or def), and
    ''' saves the chosen path there. Cancel gives "".
    ''' </summary>
    Public Function GetSavePath(kpath As String, kname As String, title As String, def As String, filter As String,
                                Optional overwritePrompt As Boolean = True) As String
        Dim last As String = Regs.Get(kpath, kname, If(def, ""))
        Using dlg As New SaveFileDialog With {.Title = title, .Filter = filter, .OverwritePrompt = overwritePrompt}
            If IO.Directory.Exists(last) Then
                dlg.InitialDirectory = last
            ElseIf last <> "" AndAlso IO.Directory.Exists(IO.Path.GetDirectoryName(last)) Then
                dlg.InitialDirectory = IO.Path.GetDirectoryName(last)
                dlg.FileName = IO.Path.GetFileName(last)
            End If
            If dlg.ShowDialog() <> DialogResult.OK Then Return ""
            Regs.Set(kpath, kname, dlg.FileName)
            Return dlg.FileName
        End Using
    End Function
End Module
End Namespace
