' Adds two AutoCAD commands that work on dimensions. R1_VALLAVAN asks for two positive integers
' and remembers them in shared fields for later calls. It then overwrites the text of each
' selected dimension on an unlocked layer with the measured value, a count derived from the
' measurement, and both integers. R2_VALLAVAN reads those texts back and parses the count and the
' integer after %%c with regular expressions. It totals the counts per integer and places the
' summary as single-line text at a picked point. The two commands share one text format: R2 only
' counts dimensions whose text has both a number after \X and a number after %%c followed by a.
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Imports System.Text
Imports System.Text.RegularExpressions
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Colors

Public Class Cmd1_TinhSoLuongDai_Dim
    ''' <summary>
    ''' The shared fields keep the last entered values for the rest of the session, so each prompt
    ''' shows them as its default and Enter reuses them. s_ctc divides the measurement; s_ctc1 is
    ''' only copied into the text.
    ''' </summary>
    Private Shared s_ctc As Integer = 200
    Private Shared s_ctc1 As Integer = 10


    <CommandMethod("R1_VALLAVAN")>
    Public Sub R1()
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        If doc Is Nothing Then Return

        Dim db As Database = doc.Database
        Dim ed As Editor = doc.Editor
        Dim pio1 As New PromptIntegerOptions(vbLf & "Nhập đường kính <" & s_ctc1.ToString() & ">:")
        pio1.AllowNegative = False
        pio1.AllowZero = False
        pio1.AllowNone = True
        Dim pir1 As PromptIntegerResult = ed.GetInteger(pio1)
        ' AllowNone makes Enter return PromptStatus.None, which keeps the stored value; Esc or any
        ' other status ends the command with nothing changed.
        If pir1.Status <> PromptStatus.OK AndAlso pir1.Status <> PromptStatus.None Then Return

        Dim ctc1Value As Integer? = Nothing
        If pir1.Status = PromptStatus.OK Then ctc1Value = pir1.Value

        Dim pio As New PromptIntegerOptions(vbLf & "Nhập khoảng rải <" & s_ctc.ToString() & ">:")
        pio.AllowNegative = False
        pio.AllowZero = False
        pio.AllowNone = True
        Dim pir As PromptIntegerResult = ed.GetInteger(pio)
        If pir.Status <> PromptStatus.OK AndAlso pir.Status <> PromptStatus.None Then Return

        Dim ctcValue As Integer? = Nothing
        If pir.Status = PromptStatus.OK Then ctcValue = pir.Value

        ' The stored values change only after both prompts finish, so cancelling the second prompt
        ' also discards the first entry.
        If ctcValue.HasValue Then
            s_ctc = ctcValue.Value
        End If

        If ctc1Value.HasValue Then
            s_ctc1 = ctc1Value.Value
        End If

        ' DxfCode.Start filters on the entity type name, so the selection holds only dimension
        ' objects of any kind.
        Dim ssFlt As New SelectionFilter(
            New TypedValue() {New TypedValue(CInt(DxfCode.Start),
                                             "DIMENSION")})

        Dim res As PromptSelectionResult = ed.GetSelection(ssFlt)
        If res.Status <> PromptStatus.OK Then Return

        Using doc.LockDocument()
            Using tr As Transaction = db.TransactionManager.StartTransaction()

                For Each oid As ObjectId In res.Value.GetObjectIds()
                    Dim [dim] As Dimension = TryCast(tr.GetObject(oid, OpenMode.ForRead), Dimension)
                    If [dim] Is Nothing Then Continue For

                    ' ① Tầng bị lock → bỏ qua
                    Dim ltr As LayerTableRecord = TryCast(tr.GetObject([dim].LayerId, OpenMode.ForRead), LayerTableRecord)
                    ' UpgradeOpen further down would throw for an entity on a locked layer, and
                    ' the exception would leave the transaction uncommitted, losing every edit
                    ' made so far.
                    If ltr IsNot Nothing AndAlso ltr.IsLocked Then Continue For

                    Dim obv As Double = [dim].Measurement
                    ' The count is the measurement divided by the spacing, rounded half away from
                    ' zero: 1100 / 200 = 5.5 gives 6, and 1000 / 200 gives 5.
                    Dim qty As Double = obv / s_ctc
                    Dim ovStr As String = Math.Round(qty, 0, MidpointRounding.AwayFromZero).ToString("0")
                    ' "<>" keeps the live measured value, \X moves the rest below the dimension
                    ' line and %%c is the diameter symbol; with measurement 1000, s_ctc1 10 and
                    ' s_ctc 200 the text becomes "<>\X5%%c10a200".
                    Dim ssStr As String = "<>" & "\X" & ovStr & "%%c" & s_ctc1.ToString() & "a" & s_ctc.ToString()
                    ' The object was opened for read and is upgraded only after the layer check,
                    ' so skipped dimensions are never opened for write.
                    [dim].UpgradeOpen()
                    [dim].DimensionText = ssStr
                Next

                tr.Commit()
            End Using
        End Using

        ' Regen redraws the dimensions so the new text overrides show at once.
        ed.Regen()
    End Sub
    <CommandMethod("R2_VALLAVAN")>
    Public Sub R2()
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        If doc Is Nothing Then Return

        Dim db As Database = doc.Database
        Dim ed As Editor = doc.Editor

        ed.WriteMessage(vbLf & " Chọn Dim có số lượng thép đai:")

        Dim filter As New SelectionFilter(
            New TypedValue() {New TypedValue(CInt(DxfCode.Start),
                                             "DIMENSION")})

        Dim res As PromptSelectionResult = ed.GetSelection(filter)
        If res.Status <> PromptStatus.OK Then Return

        ' spacingCount totals the counts per value after %%c. spacingList records each value once,
        ' in reverse order of first appearance, and fixes the output order.
        Dim spacingList As New List(Of Integer)()
        Dim spacingCount As New Dictionary(Of Integer, Integer)()

        Using doc.LockDocument()
            Using tr As Transaction = db.TransactionManager.StartTransaction()

                For Each oid As ObjectId In res.Value.GetObjectIds()
                    Dim [dim] As Dimension = TryCast(tr.GetObject(oid, OpenMode.ForRead), Dimension)
                    If [dim] Is Nothing Then Continue For

                    ' DimensionText holds only an override; when it is empty, the text drawn
                    ' inside the dimension block is parsed instead.
                    Dim dimText As String = [dim].DimensionText
                    If String.IsNullOrEmpty(dimText) Then
                        dimText = GetDimMTextContents([dim], tr)
                    End If
                    If String.IsNullOrEmpty(dimText) Then Continue For

                    ' The first pattern takes the digits after a backslash and X; the second takes
                    ' the digits after %%c that are followed by optional spaces and a. A text
                    ' lacking either one is ignored.
                    Dim majorMatch As Match = Regex.Match(dimText, "\\[xX](\d+)")
                    Dim minorMatch As Match = Regex.Match(dimText, "%%[cC](\d+)\s*a")
                    If Not majorMatch.Success OrElse Not minorMatch.Success Then Continue For

                    Dim majorValue As Integer = AtoiLisp(majorMatch.Groups(1).Value)
                    Dim minorValue As Integer = AtoiLisp(minorMatch.Groups(1).Value)

                    ' Example: texts "\X5%%c10a200", "\X3%%c10a150" and "\X4%%c8a200" give {10: 8,
                    ' 8: 4} and the list [8, 10], producing "4Ø8   8Ø10   ".
                    If spacingCount.ContainsKey(minorValue) Then
                        spacingCount(minorValue) += majorValue
                    Else
                        spacingCount(minorValue) = majorValue
                        spacingList.Insert(0, minorValue)
                    End If
                Next
            tr.Commit()
            End Using
        End Using

        ' Nothing is placed when no selected dimension matched both patterns.
        If spacingList.Count = 0 Then Return

        Dim result As String = ""
        For Each spacingValue As Integer In spacingList
            result &= spacingCount(spacingValue).ToString() & "Ø" & spacingValue.ToString() & "   "
        Next
        Dim p As New PromptPointOptions(vbLf & " Chọn điểm đặt")
        Dim pr As PromptPointResult = ed.GetPoint(p)
        If pr.Status <> PromptStatus.OK Then Return

        ' The DBText is single-line with a fixed height of 250 drawing units and goes into the
        ' current space, model or layout.
        Dim textHeight As Double = 250.0
        Using doc.LockDocument()
            Using tr As Transaction = db.TransactionManager.StartTransaction()
                Dim ms As BlockTableRecord = TryCast(
                    tr.GetObject(db.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)

                Dim mt As New DBText()
                mt.SetDatabaseDefaults()
                mt.Position = pr.Value
                mt.Height = textHeight
                mt.Rotation = 0
                mt.TextString = result

                ms.AppendEntity(mt)
                tr.AddNewlyCreatedDBObject(mt, True)
                tr.Commit()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Returns the contents of the last MText found in the dimension's block. It returns Nothing
    ''' when the block id is null or invalid, the block cannot be opened, or the block holds no
    ''' MText. Any exception ends the scan and returns what was found so far.
    ''' </summary>
    Private Function GetDimMTextContents(ByVal dimEnt As Dimension,
                                     ByVal tr As Transaction) As String
        Dim result As String = Nothing
        Try
            Dim dbId As ObjectId = dimEnt.DimBlockId
            If dbId.IsNull OrElse Not dbId.IsValid Then Return Nothing

            Dim dimBtr As BlockTableRecord =
            TryCast(tr.GetObject(dbId, OpenMode.ForRead), BlockTableRecord)
            If dimBtr Is Nothing Then Return Nothing

            For Each entId As ObjectId In dimBtr
                Dim mt As MText =
                TryCast(tr.GetObject(entId, OpenMode.ForRead), MText)
                If mt IsNot Nothing Then
                    result = mt.Contents
                End If
            Next
        Catch
        End Try

        Return result
    End Function
    ''' <summary>
    ''' Extracts a substring with a 1-based start clamped to 1. A start beyond the end returns "", a
    ''' negative length counts as 0, and an overlong length is cut to the rest: "abcdef", 3, 10
    ''' gives "cdef".
    ''' </summary>
    Private Function SubstrLisp(ByVal s As String,
                            ByVal start As Integer,
                            ByVal length As Integer) As String
        If s Is Nothing Then Return ""
        If start < 1 Then start = 1
        Dim idx As Integer = start - 1
        If idx >= s.Length Then Return ""
        If length < 0 Then length = 0
        Dim available As Integer = s.Length - idx
        If length > available Then length = available
        Return s.Substring(idx, length)
    End Function
    ''' <summary>
    ''' Parses a leading integer by skipping whitespace and taking an optional sign and the digits
    ''' after it, ignoring the rest, so "  -12abc" gives -12. Empty input, no digits, or a value
    ''' beyond Integer's range gives 0.
    ''' </summary>
    Private Function AtoiLisp(ByVal s As String) As Integer
        If String.IsNullOrEmpty(s) Then Return 0

        Dim i = 0

        While i < s.Length AndAlso Char.IsWhiteSpace(s(i))
            i += 1
        End While

        Dim digits As New StringBuilder()

        If i < s.Length AndAlso (s(i) = "+"c OrElse s(i) = "-"c) Then
            digits.Append(s(i))
            i += 1
        End If

        While i < s.Length AndAlso Char.IsDigit(s(i))
            digits.Append(s(i))
            i += 1
        End While

        Dim result As Integer
        If Integer.TryParse(digits.ToString(), result) Then
            Return result
        Else
            Return 0
        End If
    End Function

End Class
