''' <summary>
''' Collects a set of numeric inputs for the item selected by the shared SYS_TkID, checks them, and
''' copies them into the shared SYS_ variables that the rest of the program reads. Each text box
''' selects its whole contents on focus, so a new value replaces the old one. Editing DK fills in M
''' for some item IDs. The DongY button converts and validates the fields and closes the form with
''' SYS_Dialog_Reponse set to "OK". Button1 closes it with that value set to "". Dragging Panel1
''' moves the borderless window, and btnThuNho and btnDong minimize or close it.
''' </summary>
Public Class frm_edit_tk
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub
    ''' <summary>
    ''' Selecting from position 0 for Len(.Text) characters highlights the whole text, so the first
    ''' keystroke overwrites the old value. An empty box gives a length of 0 and nothing is
    ''' selected.
    ''' </summary>
    Private Sub txtSH_GotFocus(ByVal sender As Object, _
             ByVal e As System.EventArgs) Handles txtSH.GotFocus
        With txtSH
            .SelectionStart = 0
            .SelectionLength = Len(.Text)
        End With
    End Sub
    Private Sub txtDK_GotFocus(ByVal sender As Object, _
             ByVal e As System.EventArgs) Handles txtDK.GotFocus
        With txtDK
            .SelectionStart = 0
            .SelectionLength = Len(.Text)
        End With
    End Sub
    Private Sub txtSL1_GotFocus(ByVal sender As Object, _
             ByVal e As System.EventArgs) Handles txtSL1.GotFocus
        With txtSL1
            .SelectionStart = 0
            .SelectionLength = Len(.Text)
        End With
    End Sub
    Private Sub txtSLCK_GotFocus(ByVal sender As Object, _
             ByVal e As System.EventArgs) Handles txtSLCK.GotFocus
        With txtSLCK
            .SelectionStart = 0
            .SelectionLength = Len(.Text)
        End With
    End Sub
    Private Sub txtL1_GotFocus(ByVal sender As Object, _
             ByVal e As System.EventArgs) Handles txtL1.GotFocus
        With txtL1
            .SelectionStart = 0
            .SelectionLength = Len(.Text)
        End With
    End Sub
    Private Sub txtL2_GotFocus(ByVal sender As Object, _
             ByVal e As System.EventArgs) Handles txtL2.GotFocus
        With txtL2
            .SelectionStart = 0
            .SelectionLength = Len(.Text)
        End With
    End Sub
    Private Sub txtL3_GotFocus(ByVal sender As Object, _
             ByVal e As System.EventArgs) Handles txtL3.GotFocus
        With txtL3
            .SelectionStart = 0
            .SelectionLength = Len(.Text)
        End With
    End Sub
    Private Sub txtL4_GotFocus(ByVal sender As Object, _
             ByVal e As System.EventArgs) Handles txtL4.GotFocus
        With txtL4
            .SelectionStart = 0
            .SelectionLength = Len(.Text)
        End With
    End Sub
    Private Sub txtL5_GotFocus(ByVal sender As Object, _
             ByVal e As System.EventArgs) Handles txtL5.GotFocus
        With txtL5
            .SelectionStart = 0
            .SelectionLength = Len(.Text)
        End With
    End Sub
    Private Sub txtL6_GotFocus(ByVal sender As Object, _
             ByVal e As System.EventArgs) Handles txtL6.GotFocus
        With txtL6
            .SelectionStart = 0
            .SelectionLength = Len(.Text)
        End With
    End Sub
    Private Sub txtL7_GotFocus(ByVal sender As Object, _
             ByVal e As System.EventArgs) Handles txtL7.GotFocus
        With txtL7
            .SelectionStart = 0
            .SelectionLength = Len(.Text)
        End With
    End Sub
    ''' <summary>
    ''' Same select-all-on-focus pattern as the other boxes; the validation in DongY relies on it by
    ''' calling Focus on the failing box so its value is highlighted.
    ''' </summary>
    Private Sub txtM_GotFocus(ByVal sender As Object, _
         ByVal e As System.EventArgs) Handles txtM.GotFocus
        With txtM
            .SelectionStart = 0
            .SelectionLength = Len(.Text)
        End With
    End Sub
    Private Sub txtR_GotFocus(ByVal sender As Object, _
             ByVal e As System.EventArgs) Handles txtR.GotFocus
        With txtR
            .SelectionStart = 0
            .SelectionLength = Len(.Text)
        End With
    End Sub
    Private Sub txtD_GotFocus(ByVal sender As Object, _
             ByVal e As System.EventArgs) Handles txtD.GotFocus
        With txtD
            .SelectionStart = 0
            .SelectionLength = Len(.Text)
        End With
    End Sub
    Private Sub txtH_GotFocus(ByVal sender As Object, _
         ByVal e As System.EventArgs) Handles txtH.GotFocus
        With txtH
            .SelectionStart = 0
            .SelectionLength = Len(.Text)
        End With
    End Sub
    Private Sub txtA_GotFocus(ByVal sender As Object, _
         ByVal e As System.EventArgs) Handles txtA.GotFocus
        With txtA
            .SelectionStart = 0
            .SelectionLength = Len(.Text)
        End With
    End Sub
    Private Sub txtA1_GotFocus(ByVal sender As Object, _
         ByVal e As System.EventArgs) Handles txtA1.GotFocus
        With txtA1
            .SelectionStart = 0
            .SelectionLength = Len(.Text)
        End With
    End Sub
    Private Sub txtA2_GotFocus(ByVal sender As Object, _
         ByVal e As System.EventArgs) Handles txtA2.GotFocus
        With txtA2
            .SelectionStart = 0
            .SelectionLength = Len(.Text)
        End With
    End Sub

    ''' <summary>
    ''' Runs on every text change, so typing "12" first sets M to 50 (for "1") and then to 100. A
    ''' value typed into M by hand is overwritten the next time DK changes. The ID list matches the
    ''' one that makes M mandatory in the DongY handler.
    ''' </summary>
    Private Sub txtDK_TextChanged(sender As Object, e As EventArgs) Handles txtDK.TextChanged
        ''neu thay doi duong kinh thi thay doi rong thanh cot
        Select Case SYS_TkID
            Case 3, 4, 5, 7, 8, 11, 12, 13, 14, 16, 19, 20, 23, 26, 27, 29, 30, 31, 32, 33, 35, 36, 44, 49, 51, 52, 54, 56, 57, 58, 66
                ' Empty or non-numeric text, including the empty value written by butNew, exits
                ' and leaves M as it is.
                If Not IsNumeric(txtDK.Text) Then
                    Exit Sub
                End If
                ' The four checks are separate Ifs over ranges that do not overlap, so at most one
                ' assignment runs. Values such as 6.5, 8.5 or 10.5 fall between the ranges and
                ' leave M unchanged.
                If CDbl(txtDK.Text) <= 6 Then
                    txtM.Text = 50
                End If
                If CDbl(txtDK.Text) = 8 Or CDbl(txtDK.Text) = 7 Then
                    txtM.Text = 60
                End If
                If CDbl(txtDK.Text) = 10 Or CDbl(txtDK.Text) = 9 Then
                    txtM.Text = 80
                End If
                If CDbl(txtDK.Text) >= 11 Then
                    txtM.Text = 100
                End If
            Case Else
                Exit Sub
        End Select
       
    End Sub
    ''' <summary>
    ''' Clearing txtDK raises its TextChanged handler, which exits on the empty text, so M is not
    ''' refilled and ends up empty when it is cleared below.
    ''' </summary>
    Private Sub butNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butNew.Click
        txtSH.Text = ""
        txtDK.Text = ""
        txtSL1.Text = ""
        txtSLCK.Text = ""

        txtL1.Text = ""
        txtL2.Text = ""
        txtL3.Text = ""
        txtL4.Text = ""
        txtL5.Text = ""
        txtL6.Text = ""
        txtL7.Text = ""
        txtM.Text = ""
        txtR.Text = ""
        txtD.Text = ""
        txtH.Text = ""

        txtA.Text = ""
        txtA1.Text = ""
        txtA2.Text = ""
    End Sub
    ''' <summary>
    ''' All SYS_ variables are assigned before any check runs, so they hold the converted inputs
    ''' even when validation stops and the form stays open. Val reads only the leading number
    ''' ("12abc" gives 12, "" gives 0). CInt then rounds to the nearest even integer on a tie (2.5
    ''' gives 2), and a blank or non-numeric box becomes 0.
    ''' </summary>
    Private Sub btn_new_project_Click(sender As System.Object, e As System.EventArgs) Handles btn_DongY.Click
        SYS_SH = txtSH.Text
        SYS_DK = CInt(Val(txtDK.Text))
        SYS_SL1 = CInt(Val(txtSL1.Text))
        SYS_SLCK = CInt(Val(txtSLCK.Text))
        SYS_L1 = CInt(Val(txtL1.Text))
        SYS_L2 = CInt(Val(txtL2.Text))
        SYS_L3 = CInt(Val(txtL3.Text))
        SYS_L4 = CInt(Val(txtL4.Text))

        SYS_L5 = CInt(Val(txtL5.Text))
        SYS_L6 = CInt(Val(txtL6.Text))
        SYS_L7 = CInt(Val(txtL7.Text))
        SYS_M = CInt(Val(txtM.Text))
        SYS_R = CInt(Val(txtR.Text))
        SYS_D = CInt(Val(txtD.Text))
        SYS_H = CInt(Val(txtH.Text))

        SYS_A = CInt(Val(txtA.Text))
        SYS_A1 = CInt(Val(txtA1.Text))
        SYS_A2 = CInt(Val(txtA2.Text))

        ' DK must lie between 1 and 40 inclusive for every item ID. For example, 0 and 41 both
        ' show the error and return focus to txtDK.
        Select Case SYS_DK
            Case Is < 1, Is > 40
                MsgBox("Đường kính không đúng!", MsgBoxStyle.Critical, "Lỗi:")
                txtDK.Focus()
                Exit Sub
        End Select
        ' SL1 and SLCK must be at least 1 regardless of SYS_TkID.
        If SYS_SL1 < 1 Then
            MsgBox("Số lượng không đúng!", MsgBoxStyle.Critical, "Lỗi:")
            txtSL1.Focus()
            Exit Sub
        End If
        If SYS_SLCK < 1 Then
            MsgBox("Số lượng không đúng!", MsgBoxStyle.Critical, "Lỗi:")
            txtSLCK.Focus()
            Exit Sub
        End If
        ' For L1 to L3 the field is required by default, and an empty Case branch exempts the
        ' listed IDs. For example, ID 16 accepts L1 = 0, while ID 6 rejects it.
        If SYS_L1 < 1 Then
            Select Case SYS_TkID
                Case 1, 2, 3, 4, 5, 16

                Case Else
                    MsgBox("L1 không đúng!", MsgBoxStyle.Critical, "Lỗi:")
                    txtL1.Focus()
                    Exit Sub
            End Select
        End If
        If SYS_L2 < 1 Then
            Select Case SYS_TkID
                Case 16, 29, 30, 67

                Case Else
                    MsgBox("L2 không đúng!", MsgBoxStyle.Critical, "Lỗi:")
                    txtL2.Focus()
                    Exit Sub
            End Select
        End If
        If SYS_L3 < 1 Then
            Select Case SYS_TkID
                Case 1, 2, 3, 4, 5, 6, 7, 8, 13, 14, 16, 18, 19, 20, 29, 30, 33, 36, 41, 42, 59, 60, 61, 67
                Case Else
                    MsgBox("L3 không đúng!", MsgBoxStyle.Critical, "Lỗi:")
                    txtL3.Focus()
                    Exit Sub
            End Select
        End If
        ' From L4 onward the logic is reversed: the field is required only for the listed IDs, and
        ' every other ID accepts 0. For example, ID 22 needs both L4 and L5, and ID 45 needs L4,
        ' L5 and L6.
        If SYS_L4 < 1 Then
            Select Case SYS_TkID
                Case 22, 24, 25, 26, 32, 34, 37, 44, 45, 50, 51, 52, 65, 66
                    MsgBox("L4 không đúng!", MsgBoxStyle.Critical, "Lỗi:")
                    txtL4.Focus()
                    Exit Sub
            End Select
        End If
        If SYS_L5 < 1 Then
            Select Case SYS_TkID
                Case 22, 45
                    MsgBox("L5 không đúng!", MsgBoxStyle.Critical, "Lỗi:")
                    txtL5.Focus()
                    Exit Sub
            End Select
        End If
        If SYS_L6 < 1 Then
            Select Case SYS_TkID
                Case 45
                    MsgBox("L6 không đúng!", MsgBoxStyle.Critical, "Lỗi:")
                    txtL6.Focus()
                    Exit Sub
            End Select
        End If
        If SYS_L7 < 1 Then
            Select Case SYS_TkID
                Case 46
                    MsgBox("L7 không đúng!", MsgBoxStyle.Critical, "Lỗi:")
                    txtL7.Focus()
                    Exit Sub
            End Select
        End If

        ' For these IDs M is usually already filled in by the DK change handler, so this check
        ' fails only when M was cleared or DK never matched one of its ranges.
        If SYS_M < 1 Then
            Select Case SYS_TkID
                Case 3, 4, 5, 7, 8, 11, 12, 13, 14, 16, 19, 20, 23, 26, 27, 29, 30, 31, 32, 33, 35, 36, 44, 49, 51, 52, 54, 56, 57, 58, 66
                    MsgBox("M không đúng!", MsgBoxStyle.Critical, "Lỗi:")
                    txtM.Focus()
                    Exit Sub
            End Select
        End If
        If SYS_R < 1 Then
            Select Case SYS_TkID
                Case 33, 41
                    MsgBox("R không đúng!", MsgBoxStyle.Critical, "Lỗi:")
                    txtR.Focus()
                    Exit Sub
            End Select
        End If
        ' D is required only for ID 16. That ID is exempt from the L1, L2 and L3 checks, so for ID
        ' 16 the D, M and DK values carry the required input.
        If SYS_D < 1 Then
            Select Case SYS_TkID
                Case 16
                    MsgBox("D không đúng!", MsgBoxStyle.Critical, "Lỗi:")
                    txtD.Focus()
                    Exit Sub

            End Select
        End If
        If SYS_H < 1 Then
            Select Case SYS_TkID
                Case 30, 36
                    MsgBox("H không đúng!", MsgBoxStyle.Critical, "Lỗi:")
                    txtH.Focus()
                    Exit Sub
            End Select
        End If

        ' This line is reached only when every earlier check passes. Each failure shows its
        ' message, focuses the matching box and returns, so only the first problem found is
        ' reported.
        SYS_Dialog_Reponse = "OK"
        Me.Close()
    End Sub

    ''' <summary>
    ''' An empty SYS_Dialog_Reponse tells the caller that the user cancelled. The SYS_ values are
    ''' not touched here.
    ''' </summary>
    Private Sub Button1_Click(sender As System.Object, e As System.EventArgs) Handles Button1.Click
        SYS_Dialog_Reponse = ""
        Me.Close()
    End Sub

#Region "move close form"
    ''' <summary>
    ''' Drag state shared by the three Panel1 mouse handlers: the flag is set on button press and
    ''' cleared on release, and the two points store the cursor and form positions from the moment
    ''' of the press.
    ''' </summary>
    Private drag As Boolean = False
    Private dragCursor As Point
    Private dragForm As Point

    Private Sub Panel1_MouseUp(sender As Object, e As MouseEventArgs) Handles Panel1.MouseUp
        drag = False
    End Sub
    ''' <summary>
    ''' The new location is the form's location at the press plus the cursor's movement since the
    ''' press, both in screen coordinates. It is then kept between 0 and the virtual screen size
    ''' minus the form size. For example, on a 1920-wide screen a 400-wide form at X = 1700 is moved
    ''' back to 1520.
    ''' </summary>
    Private Sub Panel1_MouseMove(sender As Object, e As MouseEventArgs) Handles Panel1.MouseMove
        Dim screenWidth As Integer = SystemInformation.VirtualScreen.Width
        Dim screenHeight As Integer = SystemInformation.VirtualScreen.Height
        If drag Then
            Dim dif As Point = Point.Subtract(Cursor.Position, New Size(dragCursor))
            Dim newPos As Point = Point.Add(dragForm, New Size(dif))
            If newPos.X < 0 Then
                newPos.X = 0
            End If
            If newPos.Y < 0 Then
                newPos.Y = 0
            End If
            If newPos.X + Me.Width > screenWidth Then
                newPos.X = screenWidth - Me.Width
            End If
            If newPos.Y + Me.Height > screenHeight Then
                newPos.Y = screenHeight - Me.Height
            End If
            Me.Location = newPos
        End If
    End Sub
    ''' <summary>
    ''' Cursor.Position and Me.Location are both screen coordinates. Storing them together lets
    ''' MouseMove work from differences only, so it does not matter where on the panel the press
    ''' happened.
    ''' </summary>
    Private Sub Panel1_MouseDown(sender As Object, e As MouseEventArgs) Handles Panel1.MouseDown
        drag = True
        dragCursor = Cursor.Position
        dragForm = Me.Location
    End Sub
#End Region

    Private Sub btnThuNho_Click(sender As System.Object, e As System.EventArgs) Handles btnThuNho.Click
        Me.WindowState = FormWindowState.Minimized
    End Sub

    Private Sub frm_edit_tk_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load

    End Sub

    ''' <summary>
    ''' Unlike Button1, this closes the form without assigning SYS_Dialog_Reponse, so that variable
    ''' keeps whatever value it had before.
    ''' </summary>
    Private Sub btnDong_Click(sender As System.Object, e As System.EventArgs) Handles btnDong.Click
        Me.Close()
    End Sub
End Class
