' Binds WPF text boxes and combo boxes to VB's per-user stored settings under the given
' application and section, keyed by each control's Name. Each control first loads its saved value,
' defaulting to its current text, then writes back on every text change; other element types are
' ignored.
Imports System.Windows.Controls
Imports Autodesk.AutoCAD.DatabaseServices
Imports vallavan.Mat_Bang_Dam
Imports System.Management

Namespace Mat_bang_dam
Friend Module PaletteUtils
    Public Sub AssignSaveAndGetSettings(ByVal PS As List(Of System.Windows.UIElement), ByVal appname As String, ByVal section As String)
        For Each uie As System.Windows.UIElement In PS
            ' Handle the text boxes
            If TypeOf uie Is TextBox Then
                Dim _tb As TextBox = TryCast(uie, TextBox)
                If _tb IsNot Nothing Then
                    ' The value is loaded before the handler is attached, so restoring it does not
                    ' save it again.
                    _tb.Text = GetSetting(appname, section, _tb.Name, _tb.Text)
                End If
                AddHandler _tb.TextChanged, Sub(s1, e1)
                                                SaveSetting(appname, section, _tb.Name, _tb.Text)
                                            End Sub
            ElseIf TypeOf uie Is ComboBox Then
                ' Handle the combo boxes
                Dim cb As System.Windows.Controls.ComboBox = TryCast(uie, ComboBox)
                If cb IsNot Nothing Then
                    cb.Text = GetSetting(appname, section, cb.Name, cb.Text)
                End If
                ' ComboBox has no TextChanged event of its own; this listens for the routed
                ' TextBox event that an editable combo's inner text box raises.
                cb.AddHandler(TextBox.TextChangedEvent, New TextChangedEventHandler(Sub(s1, e1)
                                                                                        SaveSetting(appname, section, cb.Name, cb.Text)
                                                                                    End Sub))
            End If
        Next uie
    End Sub
End Module

End Namespace
