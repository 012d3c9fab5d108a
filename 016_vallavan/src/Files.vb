''' <summary>
''' The plug-in's own files: its folder and the sample files (norms, quantities, prices) in its Data folder.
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
End Module
