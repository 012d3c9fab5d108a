' Keeps per-user settings as strings through the Visual Basic GetSetting and SaveSetting store,
' and builds AutoCAD command-line prompts on top of them. Regs does the raw reads and writes,
' using the Regs namespace name as the application name unless one is passed. Vars reads the
' stored value, uses it as the prompt default, and writes the user's answer back only when the
' prompt ends with OK. Each stored value therefore becomes the default for the next prompt on that
' key. Callers receive the prompt status and read the value back with Regs.Get.
Imports Autodesk.AutoCAD.EditorInput
Imports vallavan.Mat_Bang_Dam

Namespace Panel_in_place


    Module Regs

        Public Function [Get](kpath As String, kname As String, def As String, Optional app As String = Nothing) As String
            Return GetSetting(If(app, GetType(Regs).Namespace), kpath, kname, def)
        End Function

        Public Sub [Set](kpath As String, kname As String, def As String, Optional app As String = Nothing)
            SaveSetting(If(app, GetType(Regs).Namespace), kpath, kname, def)
        End Sub

        ''' <summary>
        ''' The Boolean is saved as the text from CStr, and GetTrueFalse reads it back through
        ''' IsTrue, so both must use the same section key shown here.
        ''' </summary>
        Friend Sub SetTrueFalse(path As String, kname As String, def As Boolean, Optional app As String = Nothing)
            SaveSetting(If(app, GetType(Regs).Namespace), "sxCAD\\PIP", kname, CStr(def))
        End Sub

        Friend Function GetTrueFalse(path As String, kname As String, def As Boolean, Optional app As String = Nothing) As Boolean
            Return IsTrue(GetSetting(If(app, GetType(Regs).Namespace), "sxCAD\\PIP", kname, CStr(def)))
        End Function

    End Module

    Module Vars

        ''' <summary>
        ''' Inverts the stored flag, reports it on the command line, and returns the new value. If
        ''' it starts False it is saved as True, and PromptIfTrue is written when one is given.
        ''' </summary>
        Public Function TrueFalseToggle(path As String, kname As String, defaultval As Boolean, Optional ByVal PromptIfTrue As String = "", Optional ByVal PromptIfFalse As String = "") As Boolean
            SetTrueFalse(path, kname, Not GetTrueFalse(path, kname, defaultval))
            ' With no PromptIfTrue, "kname = value" is written; the flag was just saved, so the
            ' True fallback here has no effect on what is read.
            EDs.WriteLine(If(Equals(PromptIfTrue, ""), kname & " = " & GetTrueFalse(path, kname, True).ToString(), If(GetTrueFalse(path, kname, defaultval), PromptIfTrue, PromptIfFalse)), "")
            Return GetTrueFalse(path, kname, defaultval)
        End Function

        ''' <summary>
        ''' Keywords are split on single spaces, and the empty pieces left by repeated spaces are
        ''' skipped; clear empties the collection first so the list is replaced rather than appended
        ''' to.
        ''' </summary>
        Public Sub AddKword(kws As KeywordCollection, kwords As String, Optional clear As Boolean = False)
            Dim words As String() = kwords.Split(" "c)
            If clear Then kws.Clear()

            For Each word As String In words
                If Not Equals(word, "") Then kws.Add(word)
            Next
        End Sub

        Public Function Kword(path As String, kname As String, kwords As String, value As String, Optional ByVal prompt As String = "") As PromptStatus
            Dim ed As Editor = Curs.Editor
            Dim o As PromptKeywordOptions = New PromptKeywordOptions(If(Not Equals(prompt, ""), prompt, vbLf & "Select option for " & kname.ToUpper()))
            AddKword(o.Keywords, kwords)
            ' A stored value missing from kwords is added as an extra keyword so it can serve as
            ' the default. For example, kwords "Yes No" with "Maybe" stored offers Yes, No and
            ' Maybe, with Maybe as the default.
            If Array.IndexOf(kwords.Split(" "c), Regs.[Get](path, kname, value)) < 0 Then o.Keywords.Add(Regs.[Get](path, kname, value))
            o.Keywords.Default = Regs.[Get](path, kname, value)
            Dim r As PromptResult = ed.GetKeywords(o)
            If r.Status = PromptStatus.OK Then Regs.[Set](path, kname, r.StringResult)
            Return r.Status
        End Function

        Public Function [Get](path As String, kname As String, Optional prompt As String = "", Optional value As Double = 0, Optional ByVal AllowNone As Boolean = True, Optional ByVal AllowZero As Boolean = True, Optional ByVal AllowNegative As Boolean = True) As PromptStatus
            Dim ed As Editor = Curs.Editor
            Dim optName As PromptDoubleOptions = New PromptDoubleOptions(If(Not Equals(prompt, ""), prompt, vbLf & "Enter new value for " & kname.ToUpper()))
            ' The default comes from the stored text and falls back to value when nothing is
            ' stored; the text written by CStr is parsed back with CDbl.
            optName.DefaultValue = CDbl(Regs.[Get](path, kname, CStr(value)))
            optName.AllowNone = AllowNone
            optName.AllowNegative = AllowNegative
            optName.AllowZero = AllowZero
            optName.UseDefaultValue = True
            Dim PdR As PromptDoubleResult = ed.GetDouble(optName)
            If PdR.Status = PromptStatus.OK Then Regs.[Set](path, kname, CStr(PdR.Value))
            Return PdR.Status
        End Function

        Public Function GetInt(path As String, kname As String, Optional prompt As String = "", Optional value As Integer = 0, Optional ByVal AllowNone As Boolean = True, Optional ByVal AllowZero As Boolean = True, Optional ByVal AllowNegative As Boolean = True, Optional ByVal min As Integer = 0, Optional ByVal max As Integer = 0) As PromptStatus
            Dim ed As Editor = Curs.Editor
            Dim optName As PromptIntegerOptions = New PromptIntegerOptions(If(Not Equals(prompt, ""), prompt, vbLf & "Enter new value for " & kname.ToUpper()))

            ' Limits are applied only when min and max differ, so the default 0 and 0 leave the
            ' entry unbounded; for example, min 1 and max 10 restrict the input to 1 through 10.
            If max <> min Then
                optName.LowerLimit = min
                optName.UpperLimit = max
            End If

            optName.DefaultValue = CInt(Regs.[Get](path, kname, CStr(value)))
            optName.AllowNone = AllowNone
            optName.AllowNegative = AllowNegative
            optName.AllowZero = AllowZero
            optName.UseDefaultValue = True
            Dim PdR As PromptIntegerResult = ed.GetInteger(optName)
            ' Any status other than OK, such as a cancel, leaves the stored value unchanged.
            If PdR.Status = PromptStatus.OK Then Regs.[Set](path, kname, CStr(PdR.Value))
            Return PdR.Status
        End Function
    End Module
End Namespace
