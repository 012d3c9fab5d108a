<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmMain_Plan
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.Data1 = New System.Windows.Forms.DataGridView()
        Me.butOK = New System.Windows.Forms.Button()
        Me.butCancel = New System.Windows.Forms.Button()
        Me.butAdd = New System.Windows.Forms.Button()
        CType(Me.Data1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        Me.Data1.ColumnCount = 3
        Me.Data1.Columns(0).HeaderText = "ID"
        Me.Data1.Columns(0).ReadOnly = True
        Me.Data1.Columns(1).HeaderText = "Tên tầng"
        Me.Data1.Columns(2).HeaderText = "Cao độ"
        Me.Data1.AllowUserToAddRows = False
        Me.Data1.SetBounds(8, 8, 420, 300)
        Me.butAdd.Text = "Thêm"
        Me.butAdd.SetBounds(8, 316, 90, 28)
        Me.Controls.Add(Me.butAdd)
        Me.butOK.Text = "Xong"
        Me.butOK.SetBounds(238, 316, 90, 28)
        Me.butCancel.Text = "Thoát"
        Me.butCancel.SetBounds(338, 316, 90, 28)
        Me.Controls.Add(Me.Data1)
        Me.Controls.Add(Me.butOK)
        Me.Controls.Add(Me.butCancel)
        Me.ClientSize = New System.Drawing.Size(436, 352)
        Me.Name = "frmMain_Plan"
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.Text = "Mặt bằng"
        CType(Me.Data1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
    End Sub

    Friend WithEvents Data1 As System.Windows.Forms.DataGridView
    Friend WithEvents butOK As System.Windows.Forms.Button
    Friend WithEvents butCancel As System.Windows.Forms.Button
    Friend WithEvents butAdd As System.Windows.Forms.Button
End Class
