' Restores WPF palette controls from values stored with Visual Basic's GetSetting, and writes each
' control back with SaveSetting whenever the user changes it. AssignSaveAndGetSettings first reads
' each supported control's saved value, using its current value as the default, and then attaches
' the handlers that persist changes. OnImpliedSelection separately forwards AutoCAD pick-first
' selection changes to a caller's handler.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives

Namespace Mat_Bang_Dam
Module PaletteUtils
    ''' <summary>Calls handler when the pick-first selection changes in any drawing, open now or opened later.</summary>
    Public Sub OnImpliedSelection(handler As EventHandler)
        For Each d As Autodesk.AutoCAD.ApplicationServices.Document In Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager
            AddHandler d.ImpliedSelectionChanged, handler
        Next
        AddHandler Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.DocumentCreated, Sub(s, e) AddHandler e.Document.ImpliedSelectionChanged, handler
    End Sub

    ''' <summary>
    ''' Values are keyed by appname, section and the control's Name, so two controls with the same
    ''' Name read and overwrite one shared value; elements of other types are skipped.
    ''' </summary>
    Sub AssignSaveAndGetSettings(ByVal PS As List(Of UIElement), ByVal appname As String, ByVal section As String)
        For Each cont In PS

            'Textbox
            If TypeOf cont Is TextBox Then
                Dim TB = TryCast(cont, TextBox)
                ' The saved text is restored before the TextChanged handler is attached, so
                ' restoring it does not immediately write it back.
                If TB IsNot Nothing Then
                    'Set the TextBox.Text with the saved setting    
                    TB.Text = GetSetting(appname, section, TB.Name, TB.Text)
                End If
                'Save the TextBox.Text when text changed
                AddHandler TB.TextChanged,
                    Sub()
                        SaveSetting(appname, section, TB.Name, TB.Text)
                    End Sub
            ElseIf TypeOf cont Is ComboBox Then
                Dim CB As ComboBox = TryCast(cont, ComboBox)
                If CB IsNot Nothing Then
                    'Get combobox setting         
                    CB.Text = GetSetting(appname, section, CB.Name, CB.Text)
                End If
                'Save combobox text on text changed
                CB.AddHandler(TextBoxBase.TextChangedEvent,
                    New TextChangedEventHandler(
                    Sub()
                        ' This receives the TextChanged routed event bubbling up from the editable
                        ' text box inside the ComboBox, so typed text is saved.
                        SaveSetting(appname, section, CB.Name, CB.Text)
                    End Sub))
                'Save combobox selected item  
                AddHandler CB.SelectionChanged,
                    Sub()
                        ' Clearing the selection saves nothing and leaves the last stored value in
                        ' place.
                        If CB.SelectedItem IsNot Nothing Then
                            SaveSetting(appname, section, CB.Name, CB.SelectedItem.ToString)
                        End If
                    End Sub
            ElseIf TypeOf cont Is CheckBox Then
                Dim CHB = TryCast(cont, CheckBox)
                ' GetSetting returns a string, so the stored "True" or "False" is converted back
                ' to a Boolean when it is assigned to IsChecked.
                If CHB IsNot Nothing Then
                    'Set checkbox setting
                    CHB.IsChecked = GetSetting(appname, section, CHB.Name, CHB.IsChecked)
                    'Save checkbox.ischecked when checkbox.ischecked = true
                    AddHandler CHB.Checked,
                    Sub()
                        SaveSetting(appname, section, CHB.Name, CHB.IsChecked)
                    End Sub
                    'Save checkbox.ischecked when checkbox.ischecked = false
                    AddHandler CHB.Unchecked,
                    Sub()
                        SaveSetting(appname, section, CHB.Name, CHB.IsChecked)
                    End Sub
                End If
            ElseIf TypeOf cont Is RadioButton Then
                Dim RB = TryCast(cont, RadioButton)
                ' Within a group, checking one button raises Unchecked on the previously checked
                ' one, so each button's stored state stays current.
                If RB IsNot Nothing Then
                    'Set radiobutton setting
                    RB.IsChecked = GetSetting(appname, section, RB.Name, RB.IsChecked)
                    'Save radiobutton.ischecked when radiobutton.ischecked = true
                    AddHandler RB.Checked,
                    Sub()
                        SaveSetting(appname, section, RB.Name, RB.IsChecked)
                    End Sub
                    'Save radiobutton.ischecked when radiobutton.ischecked = false
                    AddHandler RB.Unchecked,
                    Sub()
                        SaveSetting(appname, section, RB.Name, RB.IsChecked)
                    End Sub
                End If
            End If
        Next
    End Sub
End Module
End Namespace
