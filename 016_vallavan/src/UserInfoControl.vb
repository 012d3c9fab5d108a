''' <summary>
''' Collects a player's name, email, phone, sound setting and a level from 1 to 10, and shows a high
''' score and rank supplied by the host form. Text properties return trimmed input, while their
''' setters store values unchanged. The Start button raises StartGameRequested only after a name has
''' been entered.
''' </summary>
Public Class UserInfoControl
    Public Event StartGameRequested As EventHandler

    ' Các thuộc tính truy cập dữ liệu từ bên ngoài
    Public Property PlayerName As String
        Get
            Return txtName.Text.Trim()
        End Get
        Set(value As String)
            txtName.Text = value
        End Set
    End Property

    Public Property PlayerEmail As String
        Get
            Return txtEmail.Text.Trim()
        End Get
        Set(value As String)
            txtEmail.Text = value
        End Set
    End Property

    Public Property PlayerPhone As String
        Get
            Return txtPhone.Text.Trim()
        End Get
        Set(value As String)
            txtPhone.Text = value
        End Set
    End Property

    Public Property IsSoundOn As Boolean
        Get
            Return chkSound.Checked
        End Get
        Set(value As Boolean)
            chkSound.Checked = value
        End Set
    End Property

    Public Property SelectedLevel As Integer
        Get
            If cboLevel.SelectedItem IsNot Nothing Then
                ' Items were added as boxed Integers in New, so CInt unboxes them directly.
                Return CInt(cboLevel.SelectedItem)
            End If
            ' Reached only when nothing is selected, because New selects the value 5.
            Return 5 ' Giá trị mặc định
        End Get
        Set(value As Integer)
            cboLevel.SelectedItem = value
        End Set
    End Property

    Public WriteOnly Property HighScore As Integer
        Set(value As Integer)
            lblHighScore.Text = "High Score: " & value.ToString()
        End Set
    End Property

    Public WriteOnly Property Rank As String
        Set(value As String)
            lblRank.Text = "Rank: " & value
        End Set
    End Property

    Public Sub New()
        InitializeComponent()

        ' Khởi tạo dữ liệu cho combobox level (1 đến 10)
        For i As Integer = 1 To 10
            cboLevel.Items.Add(i)
        Next
        ' Index 4 is the fifth item, value 5, which matches the getter's fallback.
        cboLevel.SelectedIndex = 4 ' Mặc định là 5

        ' Thiết lập màu nền
        Me.BackColor = Color.FromArgb(59, 68, 83)
        Me.ForeColor = Color.White
    End Sub

    Private Sub btnStart_Click(sender As Object, e As EventArgs) Handles btnStart.Click
        ' Kiểm tra dữ liệu nhập
        If String.IsNullOrWhiteSpace(txtName.Text) Then
            MessageBox.Show("Vui lòng nhập tên của bạn!", "Thiếu thông tin", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            ' Returning early means StartGameRequested is never raised without a name.
            Return
        End If

        ' Bắn sự kiện để báo Form cha bắt đầu Game
        RaiseEvent StartGameRequested(Me, EventArgs.Empty)
    End Sub
End Class
