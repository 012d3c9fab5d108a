' The names by which the forms linked in from vallavan's Ve_Cot (the newer version of this program)
' reach vallavan's own modules. In this program they point at its own forms and links.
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

Module Module_vallavan
    Public link_WB As String = "http://vendor.example/"
    Public link_FB As String = "https://www.facebook.com/examplepage"
    Public link_ZL As String = "https://zalo.me/0123456789"
    Public link_YTB As String = "https://www.youtube.com/@ExampleChannel/featured"
End Module
