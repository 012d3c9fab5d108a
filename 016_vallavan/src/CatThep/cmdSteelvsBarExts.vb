' Defines AutoCAD commands for bar cutting, and each one first runs the licence check from
' Active_main, showing that dialog and stopping if the check fails. CATTHEP_VALLAVAN collects
' steel rows from summary tables picked in the drawing and passes them to SteelvsBarExts.CatThep.
' CTE_VALLAVAN opens the cutting-result window, and XCT_VALLAVAN queues the TOEXCEL command.
' ChayDoclap_Cat_thep_EXE has no command attribute and hands an executable path to OpenShell.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports System.Windows.Forms
Imports Autodesk.AutoCAD.EditorInput
Imports System.Linq
Imports vallavan.sxBasic.VbLanguageExts
Imports acadApp = Autodesk.AutoCAD.ApplicationServices.Application
Imports CutSteelResultReporter
Imports System.IO
Imports System.Windows

Namespace CatThep
Public Class cmdSteelvsBarExts
    <CommandMethod("CTE_VALLAVAN")>
    Public Sub ChayDoclap_Cat_thep()
        'Thực hiện kiểm tra load bản quyền
        Dim DlgLoadBanQuyen As New Active_main
        Dim KTBQ As Boolean
        KTBQ = DlgLoadBanQuyen.Kiem_Tra_Ban_Quyen99()
        If KTBQ = False Then
            EDs.WriteLine("1368", "")
            acadApp.ShowModalDialog(DlgLoadBanQuyen)
            Exit Sub
        End If

        ' Treo mot giao dien moi cho thanh phan nay!
        ' Create a new instance of the window
        Dim cmdPkpm = New CutResultWPF
        ' ShowDialog blocks until the window closes.
        cmdPkpm.InAutOCAD = False
        cmdPkpm.ShowDialog()
    End Sub
    Public Sub ChayDoclap_Cat_thep_EXE()
        ' Get the full path of the current executing assembly
        Dim assemblyLocation As String = System.Reflection.Assembly.GetExecutingAssembly().Location

        ' Get the directory name without the last component
        Dim directoryPath As String = System.IO.Path.GetDirectoryName(assemblyLocation)

        ' Ensure the directory path ends with a backslash
        If Microsoft.VisualBasic.Right(directoryPath, 1) <> "\" Then
            directoryPath &= "\"
        End If

        ' Construct the new path by appending "CutSteelquameLin.exe" to the original directory path
        Dim newPath As String = directoryPath & "CutSteelquameLin.exe"
        'Thực hiện kiểm tra load bản quyền
        Dim DlgLoadBanQuyen As New Active_main
        Dim KTBQ As Boolean
        KTBQ = DlgLoadBanQuyen.Kiem_Tra_Ban_Quyen99()
        If KTBQ = False Then
            EDs.WriteLine("1368", "")
            acadApp.ShowModalDialog(DlgLoadBanQuyen)
            Exit Sub
        End If

        OpenShell(newPath)
    End Sub
    <CommandMethod("CATTHEP_VALLAVAN")>
    Public Sub cmdCatThep_VALLAVAN()
        A1B2C3()
        ' Khai đoạn kiểm tra bản quyền 
        Dim DlgLoadBanQuyen As New Active_main
        Dim KTBQ As Boolean
        KTBQ = DlgLoadBanQuyen.Kiem_Tra_Ban_Quyen99()
        If KTBQ = False Then
            EDs.WriteLine("1368", "")
            acadApp.ShowModalDialog(DlgLoadBanQuyen)
            Exit Sub
        End If

        ' chonTatCa is fixed to True, so the table-reading branch always runs.
        Dim chonTatCa As Boolean = True
        If chonTatCa Then
            Dim listBTH As List(Of Mat_Bang_Dam.SteelInfor)
            listBTH = New List(Of Mat_Bang_Dam.SteelInfor)
            Dim BangTongHopN = Mat_Bang_Dam.DocBangTongHopThep.DocBangTHs(EDs.ED(), "")
            Dim i As Integer = 1
            Dim listBang As New List(Of List(Of Mat_Bang_Dam.CauKienInfor))

            ' Tables are read until DocBangTHs returns nothing or an empty list. At each prompt,
            ' Cancel ends the whole command with nothing processed, and No stops collecting.
            Do While sxBasic.VbLanguageExts.IsNN(BangTongHopN) AndAlso BangTongHopN.Count > 0
                listBang.Add(BangTongHopN)
                Dim kqResult As MsgBoxResult
                kqResult = MsgBox("Bạn có muốn chọn bảng tiếp theo " & i.ToString("(0)") & " hay không?", MsgBoxStyle.YesNoCancel, "Chương trình Mặt bằng dầm")
                If kqResult = MsgBoxResult.Cancel Then
                    Exit Sub
                ElseIf kqResult = MsgBoxResult.No Then
                    Exit Do
                End If
                BangTongHopN = Mat_Bang_Dam.DocBangTongHopThep.DocBangTHs(EDs.ED(), "")
                i += 1
            Loop
            ' With several tables, each row's SH gets its 1-based table number appended, such as
            ' '_2', so equal marks from different tables stay apart; the rows are changed in
            ' place.
            If listBang.Count > 1 Then
                i = 1
                For Each bangN In listBang
                    For Each cauKien In bangN
                        If cauKien.Steels.Count > 0 Then
                            For Each item In cauKien.Steels
                                item.SH = item.SH & "_" & i
                                listBTH.Add(item)
                            Next
                        End If
                    Next
                    i += 1
                Next
            Else
                ' With one table, SH is suffixed only when Maths.Eq matches a row already added.
                ' The suffix is the current i: 1 after a No answer, or 2 when the next pick
                ' returned no table.
                If listBang.Count > 0 Then
                    For Each cauKien In listBang(0)
                        If cauKien.Steels.Count > 0 Then
                            For Each item In cauKien.Steels
                                If listBTH.Any(Function(x) Maths.Eq(x.SH, item.SH)) Then item.SH = item.SH & "_" & i
                                listBTH.Add(item)
                            Next
                        End If
                    Next
                End If
            End If

            If listBTH.Count > 0 Then
                ' Only AutoCAD runtime exceptions are caught and written to the editor; other
                ' exceptions propagate.
                Try
                    SteelvsBarExts.CatThep(listBTH)
                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                    EDs.WriteLine(ex.ToString, "")
                End Try

            End If
        End If

    End Sub
    <CommandMethod("XCT_VALLAVAN")>
    Public Sub Xuat_Excel_Bang_catthep()

        'Thực hiện kiểm tra load bản quyền
        Dim DlgLoadBanQuyen As New Active_main
        Dim KTBQ As Boolean
        KTBQ = DlgLoadBanQuyen.Kiem_Tra_Ban_Quyen99()
        If KTBQ = False Then
            acadApp.ShowModalDialog(DlgLoadBanQuyen)
            Exit Sub
        End If

        Dim adimg As DocumentCollection = Core.Application.DocumentManager
        Dim activeDoc As Document = adimg.MdiActiveDocument
        If activeDoc Is Nothing Then Exit Sub
        ' The command is queued to run after this one ends, and the trailing space acts as Enter.
        activeDoc.SendStringToExecute("_.TOEXCEL ", False, False, False)

    End Sub

End Class
End Namespace
