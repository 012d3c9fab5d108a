''' <summary>
''' The "LAT" palette of the 014 lintel set (VELANHTO1): the sizes and plan settings that
''' Work_Log_Load_LT fills and Work_Log_Save_LT reads before VLTOV1 draws.
''' </summary>
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Public Class Main_lt
    Inherits System.Windows.Forms.UserControl

    Friend WithEvents radMelroNia As System.Windows.Forms.RadioButton
    Friend WithEvents radO_Vang As System.Windows.Forms.RadioButton
    Friend WithEvents txtB As System.Windows.Forms.TextBox
    Friend WithEvents txtL1 As System.Windows.Forms.TextBox
    Friend WithEvents txtT As System.Windows.Forms.TextBox
    Friend WithEvents txtLk As System.Windows.Forms.TextBox
    Friend WithEvents txtPLWidth As System.Windows.Forms.TextBox
    Friend WithEvents txtPlan_DScale As System.Windows.Forms.TextBox

    Public Sub New()
        InitializeComponent()
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.radMelroNia = New System.Windows.Forms.RadioButton()
        Me.radO_Vang = New System.Windows.Forms.RadioButton()
        Me.txtB = New System.Windows.Forms.TextBox()
        Me.txtL1 = New System.Windows.Forms.TextBox()
        Me.txtT = New System.Windows.Forms.TextBox()
        Me.txtLk = New System.Windows.Forms.TextBox()
        Me.txtPLWidth = New System.Windows.Forms.TextBox()
        Me.txtPlan_DScale = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        Me.radMelroNia.Name = "radMelroNia"
        Me.radMelroNia.Text = "Lanh tô"
        Me.radMelroNia.Location = New System.Drawing.Point(10, 10)
        Me.radMelroNia.Checked = True
        Me.radO_Vang.Name = "radO_Vang"
        Me.radO_Vang.Text = "Lanh tô ô văng"
        Me.radO_Vang.Location = New System.Drawing.Point(120, 10)
        Me.Controls.Add(Me.radMelroNia)
        Me.Controls.Add(Me.radO_Vang)
        Dim y As Integer = 40
        For Each p In {New With {.t = Me.txtB, .n = "txtB", .c = "- Bề rộng tường (B):"},
                       New With {.t = Me.txtL1, .n = "txtL1", .c = "- Bề rộng ô văng (L1):"},
                       New With {.t = Me.txtT, .n = "txtT", .c = "- Dày ô văng (T):"},
                       New With {.t = Me.txtLk, .n = "txtLk", .c = "- Phần ngàm vào tường:"},
                       New With {.t = Me.txtPLWidth, .n = "txtPLWidth", .c = "- Bề rộng nét mặt bằng:"},
                       New With {.t = Me.txtPlan_DScale, .n = "txtPlan_DScale", .c = "- Tỉ lệ mặt bằng:"}}
            Me.Controls.Add(New System.Windows.Forms.Label With {.Text = p.c, .Location = New System.Drawing.Point(10, y + 3), .AutoSize = True})
            p.t.Name = p.n
            p.t.Location = New System.Drawing.Point(160, y)
            p.t.Size = New System.Drawing.Size(70, 20)
            Me.Controls.Add(p.t)
            y += 28
        Next
        Me.Name = "Main_lt"
        Me.Size = New System.Drawing.Size(250, y + 10)
        Me.ResumeLayout(False)
    End Sub
End Class
