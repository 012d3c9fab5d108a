Partial Class UserInfoControl
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        ' Khai báo Font mặc định để dễ đọc
        Dim fontLabel As New Font("Segoe UI", 10, FontStyle.Regular)
        Dim fontInput As New Font("Segoe UI", 10, FontStyle.Regular)
        Dim fontTitle As New Font("Segoe UI", 14, FontStyle.Bold)

        Me.lblTitle = New System.Windows.Forms.Label()
        Me.txtName = New System.Windows.Forms.TextBox()
        Me.txtEmail = New System.Windows.Forms.TextBox()
        Me.txtPhone = New System.Windows.Forms.TextBox()
        Me.chkSound = New System.Windows.Forms.CheckBox()
        Me.btnStart = New System.Windows.Forms.Button()
        Me.lblName = New System.Windows.Forms.Label()
        Me.lblEmail = New System.Windows.Forms.Label()
        Me.lblPhone = New System.Windows.Forms.Label()
        Me.lblLevel = New System.Windows.Forms.Label()
        Me.cboLevel = New System.Windows.Forms.ComboBox()
        Me.lblHighScore = New System.Windows.Forms.Label()
        Me.lblRank = New System.Windows.Forms.Label()
        Me.SuspendLayout()

        ' ================== 1. Tiêu đề ==================
        Me.lblTitle.Text = "vallaVan Bird Pro"
        Me.lblTitle.Font = fontTitle
        Me.lblTitle.ForeColor = System.Drawing.Color.White
        Me.lblTitle.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblTitle.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblTitle.Height = 60

        ' ================== 2. Họ và Tên ==================
        Me.lblName.Text = "Họ và Tên:"
        Me.lblName.Location = New System.Drawing.Point(20, 70)
        Me.lblName.AutoSize = True
        Me.lblName.Font = fontLabel

        Me.txtName.Location = New System.Drawing.Point(20, 95)
        Me.txtName.Width = 300
        Me.txtName.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.txtName.Font = fontInput

        ' ================== 3. Email ==================
        Me.lblEmail.Text = "Email:"
        Me.lblEmail.Location = New System.Drawing.Point(20, 135)
        Me.lblEmail.AutoSize = True
        Me.lblEmail.Font = fontLabel

        Me.txtEmail.Location = New System.Drawing.Point(20, 160)
        Me.txtEmail.Width = 300
        Me.txtEmail.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.txtEmail.Font = fontInput

        ' ================== 4. Số điện thoại ==================
        Me.lblPhone.Text = "Số điện thoại:"
        Me.lblPhone.Location = New System.Drawing.Point(20, 200)
        Me.lblPhone.AutoSize = True
        Me.lblPhone.Font = fontLabel

        Me.txtPhone.Location = New System.Drawing.Point(20, 225)
        Me.txtPhone.Width = 300
        Me.txtPhone.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.txtPhone.Font = fontInput

        ' ================== 5. Âm thanh ==================
        Me.chkSound.Text = "Bật âm thanh"
        Me.chkSound.Location = New System.Drawing.Point(20, 270)
        Me.chkSound.AutoSize = True
        Me.chkSound.Font = fontLabel
        Me.chkSound.Font = fontLabel
        Me.chkSound.Checked = True ' Mặc định bật

        ' =================== Cấp độ ====================
        Me.lblLevel.Text = "Cấp độ:"
        Me.lblLevel.Location = New System.Drawing.Point(20, 305)
        Me.lblLevel.AutoSize = True
        Me.lblLevel.Font = fontLabel

        Me.cboLevel.Location = New System.Drawing.Point(100, 302)
        Me.cboLevel.Width = 100
        Me.cboLevel.Font = fontInput
        Me.cboLevel.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboLevel.FlatStyle = System.Windows.Forms.FlatStyle.Flat

        ' High Score
        Me.lblHighScore.Text = "High Score: 0"
        Me.lblHighScore.Location = New System.Drawing.Point(20, 410) ' Vị trí nằm trên nút Bắt đầu
        Me.lblHighScore.AutoSize = False
        Me.lblHighScore.Width = 310
        Me.lblHighScore.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblHighScore.Font = New System.Drawing.Font("Segoe UI", 12, FontStyle.Bold)
        Me.lblHighScore.ForeColor = System.Drawing.Color.Yellow
        Me.lblHighScore.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right

        ' Rank
        Me.lblRank.Text = "Rank: Thợ phụ"
        Me.lblRank.Location = New System.Drawing.Point(20, 440)
        Me.lblRank.AutoSize = False
        Me.lblRank.Width = 310
        Me.lblRank.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblRank.Font = New System.Drawing.Font("Segoe UI", 11, FontStyle.Italic)
        Me.lblRank.ForeColor = System.Drawing.Color.LightGray
        Me.lblRank.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right

        ' =================== Nút Bắt đầu ====================
        Me.btnStart.Text = "BẮT ĐẦU GAME"
        Me.btnStart.Font = New System.Drawing.Font("Segoe UI", 12, FontStyle.Bold)
        Me.btnStart.BackColor = System.Drawing.Color.ForestGreen
        Me.btnStart.ForeColor = System.Drawing.Color.White
        Me.btnStart.FlatStyle = System.Windows.Forms.FlatStyle.Flat

        Me.btnStart.Size = New System.Drawing.Size(200, 50)
        Me.btnStart.Size = New System.Drawing.Size(200, 50)
        Me.btnStart.Location = New System.Drawing.Point(75, 345)
        Me.btnStart.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.btnStart.Cursor = System.Windows.Forms.Cursors.Hand

        ' The form itself
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font

        ' Add controls
        Me.Controls.Add(Me.lblTitle)
        Me.Controls.Add(Me.lblName)
        Me.Controls.Add(Me.txtName)
        Me.Controls.Add(Me.lblEmail)
        Me.Controls.Add(Me.txtEmail)
        Me.Controls.Add(Me.lblPhone)
        Me.Controls.Add(Me.txtPhone)
        Me.Controls.Add(Me.chkSound)
        Me.Controls.Add(Me.lblLevel)
        Me.Controls.Add(Me.cboLevel)
        Me.Controls.Add(Me.lblHighScore)
        Me.Controls.Add(Me.lblRank)
        Me.Controls.Add(Me.btnStart)

        Me.Name = "UserInfoControl"
        Me.Size = New System.Drawing.Size(350, 500)
        Me.BackColor = System.Drawing.Color.FromArgb(59, 68, 83)
        Me.ForeColor = System.Drawing.Color.White
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents lblTitle As Label
    Friend WithEvents lblName As Label
    Friend WithEvents txtName As TextBox
    Friend WithEvents lblEmail As Label
    Friend WithEvents txtEmail As TextBox
    Friend WithEvents lblPhone As Label
    Friend WithEvents txtPhone As TextBox
    Friend WithEvents lblHighScore As Label
    Friend WithEvents lblRank As Label
    Friend WithEvents chkSound As CheckBox
    Friend WithEvents lblLevel As Label
    Friend WithEvents cboLevel As ComboBox
    Friend WithEvents btnStart As Button
End Class
