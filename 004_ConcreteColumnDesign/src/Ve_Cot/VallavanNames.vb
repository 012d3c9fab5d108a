' The names by which the forms linked in from vallavan's Ve_Cot (the newer version of this program)
' reach vallavan's own modules. In this program they point at its own forms.
Namespace Ve_Cot
    Module FRMS
        ''' <summary>
        ''' vallavan keeps its Ve_Cot forms on FRMS.frmMain; this program uses the default instances.
        ''' </summary>
        Public ReadOnly Property frmMain As My.MyProject.MyForms
            Get
                Return My.Forms
            End Get
        End Property
    End Module
End Namespace
