Imports Microsoft.Win32

''' <summary>
''' Keeps what the user typed, ticked or picked on a form between runs: each text box, check box, option
''' button and list box by its name, under HKEY_CURRENT_USER\Software\&lt;key&gt;.
''' </summary>
Public Module RegistryHelper_lanhto
    Public Sub SaveAllSettings(key As String, frm As Control)
        Using rk = Registry.CurrentUser.CreateSubKey("Software\" & key)
            For Each c In AllControls(frm)
                If TypeOf c Is CheckBox Then
                    rk.SetValue(c.Name, CType(c, CheckBox).Checked.ToString)
                ElseIf TypeOf c Is RadioButton Then
                    rk.SetValue(c.Name, CType(c, RadioButton).Checked.ToString)
                ElseIf TypeOf c Is TextBox OrElse TypeOf c Is ComboBox Then
                    rk.SetValue(c.Name, c.Text)
                End If
            Next
        End Using
    End Sub

    Public Sub LoadAllSettings(key As String, frm As Control)
        Using rk = Registry.CurrentUser.OpenSubKey("Software\" & key)
            If rk Is Nothing Then Return
            For Each c In AllControls(frm)
                Dim v = rk.GetValue(c.Name)
                If v Is Nothing Then Continue For
                If TypeOf c Is CheckBox Then
                    CType(c, CheckBox).Checked = CBool(v)
                ElseIf TypeOf c Is RadioButton Then
                    CType(c, RadioButton).Checked = CBool(v)
                ElseIf TypeOf c Is TextBox OrElse TypeOf c Is ComboBox Then
                    c.Text = v.ToString
                End If
            Next
        End Using
    End Sub

    Private Iterator Function AllControls(parent As Control) As IEnumerable(Of Control)
        For Each c As Control In parent.Controls
            Yield c
            For Each d In AllControls(c)
                Yield d
            Next
        Next
    End Function
End Module
