' Collects block references from the drawing, drives the enabled state of the inputs on
' frm_edit_tk, and adjusts lengths, with shared state held in public module fields. Get_Selection
' uses the pickfirst set when there is one and otherwise prompts the user. Either way it keeps
' only references whose block definition name starts with "TH.". Control_Enable switches fourteen
' label and text box pairs on or off from matching flags. Hieu_Chinh_Chieu_Daitk reads the
' coefficient in SYS_Configtk, so that field must be set before the function gives a nonzero
' adjustment.
Imports System.Windows.Forms
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Imports excel = Microsoft.Office.Interop.Excel 'add  Microsoft Excel 14.0 Object Library  reference in Solution Explorer
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.ToolBar



Imports System.Runtime.Serialization.Formatters.Binary


Module mdl_tkt
    Public SYS_TkID, SYS_DK As Integer
    Public SYS_SH As String

    ''' <summary>
    ''' Defaults to 1.0 so that any multiplication by it has no effect until another value is
    ''' assigned.
    ''' </summary>
    Public SYS_TK_Scale_Factor As Decimal = 1.0

    Public SYS_SL1, SYS_SLCK As Integer
    Public SYS_L1, SYS_L2, SYS_L3, SYS_L4, SYS_L5, SYS_L6, SYS_L7 As Integer
    Public SYS_M, SYS_R, SYS_D, SYS_H, SYS_A, SYS_A1, SYS_A2 As Integer
    Public SYS_Dialog_Reponse As String
    ''' <summary>
    ''' Holds the single integer coefficient that Hieu_Chinh_Chieu_Daitk multiplies by the
    ''' diameter-like argument tD to get its added length per step.
    ''' </summary>
    Public Structure Config_Infotk
        Public A_Chieu_dai_noi_chongtk As Integer
    End Structure
    ''' <summary>
    ''' Module-wide instance read by Hieu_Chinh_Chieu_Daitk; its field is 0 until assigned, which
    ''' makes that function return tL unchanged.
    ''' </summary>
    Public SYS_Configtk As Config_Infotk

    Public Function Get_Selection() As ObjectIdCollection
        Dim setOfEntities As New ObjectIdCollection
        Dim acDocMdi As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDocMdi.Database
        Dim myEntities As PromptSelectionResult
        ' The transaction only opens objects for reading, and it is committed before the
        ' collection is returned.
        Using acTransLoc As Transaction = acCurDb.TransactionManager.StartTransaction()
            myEntities = acDocMdi.Editor.SelectImplied()
            ' SelectImplied reports Error when nothing was preselected, so the code falls back to
            ' an interactive prompt.
            If myEntities.Status = PromptStatus.Error Then
                'do nothing if no selection implied then pick objecti
                Dim acSelFtr(0) As TypedValue
                ' The DXF start code "INSERT" limits the prompt to block references, so the
                ' DirectCast below cannot meet another entity type.
                acSelFtr.SetValue(New TypedValue(DxfCode.Start, "INSERT"), 0)
                Dim objSelFilter As New SelectionFilter(acSelFtr)
                Dim prPtRes As PromptSelectionResult
                prPtRes = acDocMdi.Editor.GetSelection(objSelFilter)
                ' On Cancel or Error an empty collection is returned, and the Using block disposes
                ' the uncommitted read-only transaction.
                If prPtRes.Status = PromptStatus.Cancel Or prPtRes.Status = PromptStatus.Error Then Return setOfEntities
                Dim myArr As ObjectId() = prPtRes.Value.GetObjectIds()
                ' The loop is 1-based and indexes the array with i - 1.
                For i As Integer = 1 To myArr.Length
                    Dim blkref As BlockReference = DirectCast(acTransLoc.GetObject(myArr(i - 1), OpenMode.ForRead), BlockReference)
                    Dim blkRecord As BlockTableRecord = DirectCast(acTransLoc.GetObject(blkref.BlockTableRecord, OpenMode.ForRead), BlockTableRecord)
                    Dim blkName As String = blkRecord.Name
                    ' The prefix test is applied to the block definition's name, not to the
                    ' reference, so every insert of a "TH." block qualifies.
                    If Left(blkName, 3) = "TH." Then
                        setOfEntities.Add(myArr(i - 1))
                    End If
                Next
            Else
                Dim myArr As ObjectId() = myEntities.Value.GetObjectIds()
                For i = 1 To myArr.Length
                    Dim ent As Entity = DirectCast(acTransLoc.GetObject(myArr(i - 1), OpenMode.ForRead), Entity)
                    ' The pickfirst set is unfiltered, so the code compares the exact runtime type
                    ' name, and subclasses with another type name are skipped.
                    If ent.GetType().Name = "BlockReference" Then ' is blkref
                        Dim blkref As BlockReference = DirectCast(acTransLoc.GetObject(myArr(i - 1), OpenMode.ForRead), BlockReference)
                        Dim blkRecord As BlockTableRecord = DirectCast(acTransLoc.GetObject(blkref.BlockTableRecord, OpenMode.ForRead), BlockTableRecord)
                        Dim blkName As String = blkRecord.Name
                        If Left(blkName, 3) = "TH." Then
                            setOfEntities.Add(myArr(i - 1))
                        End If
                    End If
                Next
            End If
            acTransLoc.Commit()
        End Using
        Return setOfEntities
    End Function
    Public Sub Control_Enable(ByRef frmControl As frm_edit_tk, ByVal L1 As Boolean, ByVal L2 As Boolean, ByVal L3 As Boolean, ByVal L4 As Boolean, ByVal L5 As Boolean, ByVal L6 As Boolean, ByVal L7 As Boolean, ByVal M As Boolean, ByVal R As Boolean, _
        ByVal D As Boolean, ByVal H As Boolean, ByVal A As Boolean, ByVal A1 As Boolean, ByVal A2 As Boolean)

        ' Each flag sets Enabled on both its label and its text box, so a pair is never left half
        ' enabled; the arguments map in order to L1–L7, M, R, D, H, A, A1, A2.
        With frmControl
            If L1 = True Then
                .lblL1.Enabled = True
                .txtL1.Enabled = True
            Else
                .lblL1.Enabled = False
                .txtL1.Enabled = False
            End If

            If L2 = True Then
                .lblL2.Enabled = True
                .txtL2.Enabled = True
            Else
                .lblL2.Enabled = False
                .txtL2.Enabled = False
            End If
            If L3 = True Then
                .lblL3.Enabled = True
                .txtL3.Enabled = True
            Else
                .lblL3.Enabled = False
                .txtL3.Enabled = False
            End If
            If L4 = True Then
                .lblL4.Enabled = True
                .txtL4.Enabled = True
            Else
                .lblL4.Enabled = False
                .txtL4.Enabled = False
            End If
            If L5 = True Then
                .lblL5.Enabled = True
                .txtL5.Enabled = True
            Else
                .lblL5.Enabled = False
                .txtL5.Enabled = False
            End If

            If L6 = True Then
                .lblL6.Enabled = True
                .txtL6.Enabled = True
            Else
                .lblL6.Enabled = False
                .txtL6.Enabled = False
            End If
            If L7 = True Then
                .lblL7.Enabled = True
                .txtL7.Enabled = True
            Else
                .lblL7.Enabled = False
                .txtL7.Enabled = False
            End If
            If M = True Then
                .lblM.Enabled = True
                .txtM.Enabled = True
            Else
                .lblM.Enabled = False
                .txtM.Enabled = False
            End If
            If R = True Then
                .lblR.Enabled = True
                .txtR.Enabled = True
            Else
                .lblR.Enabled = False
                .txtR.Enabled = False
            End If


            If D = True Then
                .lblD.Enabled = True
                .txtD.Enabled = True
            Else
                .lblD.Enabled = False
                .txtD.Enabled = False
            End If
            If H = True Then
                .lblH.Enabled = True
                .txtH.Enabled = True
            Else
                .lblH.Enabled = False
                .txtH.Enabled = False
            End If
            If A = True Then
                .lblA.Enabled = True
                .txtA.Enabled = True
            Else
                .lblA.Enabled = False
                .txtA.Enabled = False
            End If
            If A1 = True Then
                .lblA1.Enabled = True
                .txtA1.Enabled = True
            Else
                .lblA1.Enabled = False
                .txtA1.Enabled = False
            End If
            If A2 = True Then
                .lblA2.Enabled = True
                .txtA2.Enabled = True
            Else
                .lblA2.Enabled = False
                .txtA2.Enabled = False
            End If
        End With
    End Sub

    ' Hieu chinh dai theo tB neu S > 11700
    Public Function Hieu_Chinh_Chieu_Daitk(ByVal tL As Decimal, ByVal tD As Decimal)
        ' Adds one coefficient-length segment w for each extra 11700 span. For example, with
        ' coefficient 40 and tD = 20, w = 800, and tL = 25000 gives Int(24199 / 10900) = 2 steps,
        ' so the result is 26600.
        Dim nl, l_temp As Decimal
        ' Lengths up to 11700 and tD values below 10 are returned as they are.
        If tL <= 11700 Or tD < 10 Then
            Return tL
        End If
        Dim w As Decimal = SYS_Configtk.A_Chieu_dai_noi_chongtk * tD 'kc tB
        ' Each span after the first only adds 11700 - w of new length, because w of it is taken up
        ' by the added segment; the -1 keeps an exact multiple from counting an extra step. The
        ' divisor must stay positive, so w has to be below 11700.
        nl = Int((tL - w - 1) / (11700 - w))
        l_temp = w * nl
        ' The function has no declared return type, so callers receive the Decimal as an Object.
        Return tL + l_temp
    End Function

End Module
