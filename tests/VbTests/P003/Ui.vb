''' <summary>
''' Drives modal windows as a user does: a Windows Forms timer (which ticks inside the modal loop)
''' waits for the window and then types, picks and clicks in it.
''' </summary>
Friend Module Ui
    ''' <summary>Runs Act on the first visible open form of type T (of this thread), once.</summary>
    Sub OnShown(Of T As Windows.Forms.Form)(Act As Action(Of T))
        OnForm(Function(f) TypeOf f Is T, Sub(f) Act(CType(f, T)))
    End Sub

    Sub OnForm(Match As Func(Of Windows.Forms.Form, Boolean), Act As Action(Of Windows.Forms.Form))
        Dim tm As New Windows.Forms.Timer With {.Interval = 50}
        AddHandler tm.Tick, Sub()
                                For Each f As Windows.Forms.Form In Windows.Forms.Application.OpenForms.Cast(Of Windows.Forms.Form).ToArray()
                                    If f.Visible AndAlso Not f.InvokeRequired AndAlso Match(f) Then
                                        tm.Stop()
                                        tm.Dispose()
                                        Act(f)
                                        Exit For
                                    End If
                                Next
                            End Sub
        tm.Start()
    End Sub

    ''' <summary>Answers the next message box with its button Button; Said receives its text.</summary>
    Sub Answer(Button As String, Optional Said As List(Of String) = Nothing)
        OnForm(Function(f) f.GetType().Name = "MessageBoxForm",
               Sub(f)
                   If Said IsNot Nothing Then Said.Add(CStr(f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f)))
                   Find(Of Windows.Forms.Button)(f, Button).PerformClick()
               End Sub)
    End Sub

    ''' <summary>Types File into the open file dialog and clicks its Save/Open button.</summary>
    Sub ChooseFile(File As String)
        OnForm(Function(f) f.GetType().Name = "DialogForm",
               Sub(f)
                   For Each c In f.Controls.OfType(Of Windows.Forms.ComboBox)()
                       If c.DropDownStyle <> Windows.Forms.ComboBoxStyle.DropDownList Then c.Text = File
                   Next
                   Dim b = Find(Of Windows.Forms.Button)(f, "Save")
                   If b Is Nothing Then b = Find(Of Windows.Forms.Button)(f, "Open")
                   b.PerformClick()
               End Sub)
    End Sub

    Function Find(Of T As Windows.Forms.Control)(Parent As Windows.Forms.Control, Text As String) As T
        For Each c As Windows.Forms.Control In Parent.Controls
            If TypeOf c Is T AndAlso (Text Is Nothing OrElse c.Text = Text) Then Return CType(c, T)
            Dim r = Find(Of T)(c, Text)
            If r IsNot Nothing Then Return r
        Next
        Return Nothing
    End Function

    ''' <summary>The control named Name of window F (at any depth).</summary>
    Function Ctl(f As Windows.Forms.Form, name As String) As Windows.Forms.Control
        Return f.Controls.Find(name, True).Single()
    End Function

    ''' <summary>Clicks a control of a window that is not shown (PerformClick needs a shown one).</summary>
    Sub Click(c As Windows.Forms.Control)
        GetType(Windows.Forms.Control).GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(c, {EventArgs.Empty})
    End Sub

    Function TempFolder() As String
        Dim d = Path.Combine(Path.GetTempPath(), "dsg_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(d)
        Return d
    End Function
End Module
