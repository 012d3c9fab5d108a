Imports System.ComponentModel
Imports System.Windows.Forms

Public Class UserInfoControl
    Inherits UserControl

    ' Event báo cho Main Form biết người dùng bấm Bắt đầu
    Public Event StartGameRequested As EventHandler

    ' Property để truy xuất dữ liệu người chơi từ bên ngoài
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
                ' Items are the Integers added in the constructor, so CInt only unboxes them.
                Return CInt(cboLevel.SelectedItem)
            End If
            ' Falls back to level 5, the same default the constructor selects.
            Return 5
        End Get
        Set(value As Integer)
            ' Only Integer values 1 to 10 match an item in the list.
            cboLevel.SelectedItem = value
        End Set
    End Property
    Public WriteOnly Property HighScore As Integer
        Set(value As Integer)
            ' Hiển thị trực tiếp lên giao diện điều khiển
            lblHighScore.Text = "High Score: " & value.ToString()
        End Set
    End Property
    ' Thêm Property Rank
    Public WriteOnly Property Rank As String
        Set(value As String)
            lblRank.Text = "Rank: " & value
        End Set
    End Property

    ' Sự kiện khi bấm nút Bắt đầu
    Private Sub btnStart_Click(sender As Object, e As EventArgs) Handles btnStart.Click
        ' A name made only of spaces is rejected too, so PlayerName is never empty when the event
        ' fires.
        If String.IsNullOrWhiteSpace(txtName.Text) Then
            MessageBox.Show("Vui lòng nhập tên của bạn!", "Thiếu thông tin", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return
        End If

        ' Bắn sự kiện cho Form cha xử lý tiếp
        RaiseEvent StartGameRequested(Me, EventArgs.Empty)
    End Sub

    ' Constructor mặc định
    Public Sub New()
        ' Phương thức này được tạo tự động bởi Designer
        InitializeComponent()

        ' Thêm mặc định các level 1-10 vào ComboBox
        For i As Integer = 1 To 10
            ' Added as Integer, not String, because SelectedLevel casts and matches these items as
            ' Integers.
            cboLevel.Items.Add(i)
        Next
        ' Index 4 holds level 5, which keeps this in step with the getter's fallback.
        cboLevel.SelectedIndex = 4 ' Chọn level 5

        ' Xử lý UI thêm một chút
        Me.BackColor = Color.FromArgb(59, 68, 83) ' Màu nền tối (DarkSlateGray xấp xỉ)
        Me.ForeColor = Color.White
    End Sub

End Class
