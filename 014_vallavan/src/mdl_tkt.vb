' Collects block references for editing and adjusts a length value for the current AutoCAD
' drawing, using shared module-level state. Get_Selection returns the ids of inserts whose block
' definition name starts with "TH.", whether they were preselected or picked at a prompt.
' Control_Enable switches label and textbox pairs on or off on an frm_edit_tk form.
' Hieu_Chinh_Chieu_Daitk reads SYS_Configtk, so that value must be set before the function is
' called.
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.BoundaryRepresentation
Imports Autodesk.AutoCAD.EditorInput

Imports Autodesk.AutoCAD.ApplicationServices.Application
Module mdl_tkt
    Public SYS_TkID As Integer
    Public SYS_TK_Scale_Factor As Decimal = 1
    Public SYS_SH As String
    Public SYS_DK, SYS_SL1, SYS_SLCK, SYS_L1, SYS_L2, SYS_L3, SYS_L4, SYS_L5, SYS_L6, SYS_L7, SYS_M, SYS_R, SYS_D, SYS_H, SYS_A, SYS_A1, SYS_A2 As Integer
    Public SYS_Dialog_Reponse As String
    Public Structure Config_Infotk
        Public A_Chieu_dai_noi_chongtk As Integer
    End Structure
    ''' <summary>
    ''' Holds the multiplier that Hieu_Chinh_Chieu_Daitk applies to tD; an unset value is 0, which
    ''' makes that function return tL unchanged.
    ''' </summary>
    Public SYS_Configtk As Config_Infotk
    ''' <summary>
    ''' Returns an empty collection when the user cancels or nothing qualifies, so callers must
    ''' handle a count of zero.
    ''' </summary>
    Public Function Get_Selection() As ObjectIdCollection
        Dim tks As New ObjectIdCollection

        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Dim typedValues(0) As TypedValue
        Dim filter As SelectionFilter
        Dim chooseRes As PromptSelectionResult

        Using tr As Transaction = db.TransactionManager.StartTransaction
            ' A pickfirst set made before the command is used first; Error status means none
            ' exists, so the user is prompted instead.
            chooseRes = doc.Editor.SelectImplied()
            If chooseRes.Status = PromptStatus.Error Then
                ' The prompt filter admits only INSERT entities, so each picked id can be cast
                ' straight to BlockReference.
                typedValues(0) = New TypedValue(DxfCode.Start, "INSERT")
                filter = New SelectionFilter(typedValues)

                chooseRes = doc.Editor.GetSelection(filter)
                ' GoTo jumps out of the Using block, which disposes the transaction without
                ' committing it and returns the still-empty collection.
                If chooseRes.Status = PromptStatus.Cancel Or chooseRes.Status = PromptStatus.[Error] Then
                    GoTo Exit_
                Else
                    For Each objID As ObjectId In chooseRes.Value.GetObjectIds
                        Dim blkRef As BlockReference = DirectCast(tr.GetObject(objID, OpenMode.ForRead), BlockReference)
                        Dim btr As BlockTableRecord = DirectCast(tr.GetObject(blkRef.BlockTableRecord, OpenMode.ForRead), BlockTableRecord)
                        Dim BlockName As String = btr.Name

                        ' Left returns the whole name when it is shorter than three characters, so
                        ' short names never match.
                        If Microsoft.VisualBasic.Left(BlockName, 3) = "TH." Then
                            tks.Add(objID)
                        End If
                    Next
                End If
            Else
                For Each objID As ObjectId In chooseRes.Value.GetObjectIds

                    Dim objEnt As Entity = DirectCast(tr.GetObject(objID, OpenMode.ForRead), Entity)
                    ' The pickfirst set has no filter, so non-block entities are skipped here
                    ' rather than failing the cast.
                    Select Case objEnt.GetType.Name

                        Case "BlockReference"
                            Dim blkRef As BlockReference = DirectCast(tr.GetObject(objID, OpenMode.ForRead), BlockReference)
                            Dim btr As BlockTableRecord = DirectCast(tr.GetObject(blkRef.BlockTableRecord, OpenMode.ForRead), BlockTableRecord)
                            Dim BlockName As String = btr.Name
                            If Microsoft.VisualBasic.Left(BlockName, 3) = "TH." Then
                                tks.Add(objID)
                            End If

                    End Select

                Next
            End If
            ' Only reads happen, so committing simply ends the transaction normally.
            tr.Commit()
        End Using
Exit_:
        Return tks
    End Function

    Public Sub Control_Enable(ByRef frmControl As frm_edit_tk, L1 As Boolean, L2 As Boolean, L3 As Boolean, L4 As Boolean, L5 As Boolean, L6 As Boolean, L7 As Boolean, M As Boolean, R As Boolean, D As Boolean, H As Boolean, A As Boolean, A1 As Boolean, A2 As Boolean)
        With frmControl
            ' For each flag, True enables both the label and its textbox and False disables both,
            ' so a pair never ends up half enabled.
            If L1 = True Then .lblL1.Enabled = True : .txtL1.Enabled = True Else : .lblL1.Enabled = False : .txtL1.Enabled = False
            If L2 = True Then .lblL2.Enabled = True : .txtL2.Enabled = True Else : .lblL2.Enabled = False : .txtL2.Enabled = False
            If L3 = True Then .lblL3.Enabled = True : .txtL3.Enabled = True Else : .lblL3.Enabled = False : .txtL3.Enabled = False
            If L4 = True Then .lblL4.Enabled = True : .txtL4.Enabled = True Else : .lblL4.Enabled = False : .txtL4.Enabled = False
            If L5 = True Then .lblL5.Enabled = True : .txtL5.Enabled = True Else : .lblL5.Enabled = False : .txtL5.Enabled = False
            If L6 = True Then .lblL6.Enabled = True : .txtL6.Enabled = True Else : .lblL6.Enabled = False : .txtL6.Enabled = False
            If L7 = True Then .lblL7.Enabled = True : .txtL7.Enabled = True Else : .lblL7.Enabled = False : .txtL7.Enabled = False
            If M = True Then .lblM.Enabled = True : .txtM.Enabled = True Else : .lblM.Enabled = False : .txtM.Enabled = False
            If R = True Then .lblR.Enabled = True : .txtR.Enabled = True Else : .lblR.Enabled = False : .txtR.Enabled = False
            If D = True Then .lblD.Enabled = True : .txtD.Enabled = True Else : .lblD.Enabled = False : .txtD.Enabled = False
            If H = True Then .lblH.Enabled = True : .txtH.Enabled = True Else : .lblH.Enabled = False : .txtH.Enabled = False
            If A = True Then .lblA.Enabled = True : .txtA.Enabled = True Else : .lblA.Enabled = False : .txtA.Enabled = False
            If A1 = True Then .lblA1.Enabled = True : .txtA1.Enabled = True Else : .lblA1.Enabled = False : .txtA1.Enabled = False
            If A2 = True Then .lblA2.Enabled = True : .txtA2.Enabled = True Else : .lblA2.Enabled = False : .txtA2.Enabled = False

        End With
    End Sub
    ''' <summary>
    ''' For example, with A_Chieu_dai_noi_chongtk 40, tD 20 and tL 25000, Nc is 800 and n is
    ''' Int(24199 / 10900) = 2, so the result is 25000 + 1600 = 26600.
    ''' </summary>
    Public Function Hieu_Chinh_Chieu_Daitk(ByVal tL As Decimal, ByVal tD As Decimal)
        ' Lengths of 11700 or less, or tD values under 10, are returned unchanged, with nothing
        ' added.
        If tL <= 11700 Or tD < 10 Then Return tL
        Dim Nc As Decimal
        Nc = SYS_Configtk.A_Chieu_dai_noi_chongtk * tD
        ' Int rounds down, so n counts only the whole extra segments, each of which holds 11700
        ' minus Nc.
        Dim n As Decimal = Microsoft.VisualBasic.Int((tL - Nc - 1) / (11700 - Nc))
        Dim Tong_Noi_Chong As Decimal = Nc * n
        ' The result adds one Nc for each extra segment to the original length.
        Return tL + Tong_Noi_Chong
    End Function

End Module
