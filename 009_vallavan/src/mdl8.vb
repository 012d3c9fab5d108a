' Registers four AutoCAD commands: one launches an executable from the add-in's own folder, one
' draws a column through a dialog, one opens a modal form, and one reads data attached to selected
' lines and sends derived quantities to a table writer. The drawing command runs in a fixed order:
' project check, environment setup, page-size configuration, the modal dialog, then a draw routine
' chosen by a shared mdl6 setting. The quantity command scans the selection inside one transaction
' that only reads. It parses a caret-delimited XData string from each qualifying Line, and later
' lines overwrite the results of earlier ones. State moves through members of mdl6, mdl_mongdon
' and other modules, not through fields of this class.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.ApplicationServices

Imports System.Math

''' <summary>
''' The class declares no fields of its own. DocHelp and rcc_draw are instance commands, while E_COT
''' and EX_ccb are Shared, so every value that must outlive a call lives in the other modules they
''' call.
''' </summary>
Public Class mdl8


    ''' <summary>
    ''' Launches the executable that sits next to the loaded add-in assembly. The path is built from
    ''' the assembly's location, not the working directory, so it works wherever the add-in is
    ''' loaded from.
    ''' </summary>
    <CommandMethod("CCD_SXCAD")> _
 Public Sub DocHelp()
        ' Full path of the running assembly
        Dim csFileAbsolutePath As String = System.Reflection.Assembly.GetExecutingAssembly().Location
        ' Directory of the running assembly
        Dim csFileDirRaw As String = System.IO.Path.GetDirectoryName(csFileAbsolutePath)
        ' Holds the directory with exactly one trailing backslash, ready for plain string
        ' concatenation of a file name.
        Dim csFileDir As String
        ' Directory must end with "\"
        If Right(csFileDirRaw, 1) = "\" Then
            csFileDir = csFileDirRaw
        Else
            ' Add "\" at the end of string
            csFileDir = csFileDirRaw & "\"
        End If

        ' The file name is joined directly to the directory, so the executable must sit in the
        ' same folder as the assembly.
        Dim chm1 As String = csFileDir & "ccd.exe"
        ' Process.Start runs the file as a separate process and returns without waiting. If the
        ' file is missing, the exception it raises is not caught in this method.
        System.Diagnostics.Process.Start(chm1)
    End Sub
    ''' <summary>
    ''' Drawing command. Each early exit jumps to LBL_NEXT_LINE, so the closing message is printed
    ''' whether the command draws, is cancelled, or fails a check.
    ''' </summary>
    <CommandMethod("VCOT_SXCAD")> _
Public Sub rcc_draw()


        ' The editor is taken first because it is needed at the end on every path, including the
        ' early jumps.
        Dim ed As Editor = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Editor

        ' Starts False. The project call below is expected to set it, and it is read immediately
        ' afterwards.
        Dim bln_ch_sec As Boolean

        mdl3.Project_Openc(bln_ch_sec)
        ' If the flag is still False after the project call, nothing is configured or drawn and
        ' control goes straight to the closing message.
        If Not bln_ch_sec Then GoTo LBL_NEXT_LINE

        mdl2.Khoi_Tao_Moi_Truong_Do_Hoac()
        ' The environment setup reports failure through the shared SYS_GET_OUTc flag rather than a
        ' return value, so it must be checked right after the call.
        If mdl6.SYS_GET_OUTc = True Then GoTo LBL_NEXT_LINE

        Dim frmMainc As frmMain
        ' Must run before the form is filled, because the loop below reads SYS_Config_Page_Num and
        ' SYS_Config_Page_Size, which this call is expected to populate.
        mdl3.Config_Load_Page_Size()


        frmMainc = New frmMain
        ' The combo is cleared first, so repeated runs of the command never stack duplicate page
        ' labels.
        With frmMainc.cboPageSize
            .Items.Clear()
            ' Page entries are read from index 1 to SYS_Config_Page_Num, so slot 0 of
            ' SYS_Config_Page_Size is never used. A count of 0 skips the loop and leaves the combo
            ' empty. Labels are trimmed before display.
            For Index_Frame As Integer = 1 To mdl6.SYS_Config_Page_Num
                .Items.Add(mdl6.SYS_Config_Page_Size(Index_Frame).A_Label.Trim)
            Next Index_Frame

            ' Setting SelectedIndex to 0 on an empty list would throw, so the first page is
            ' pre-selected only when at least one label was added.
            If .Items.Count > 0 Then .SelectedIndex = 0
        End With

        ' The result is captured before the form is disposed. The branch below reads only mdl6
        ' values and no member of the form.
        Dim dlgResult As System.Windows.Forms.DialogResult = frmMainc.ShowDialog
        frmMainc.Dispose()
        ' Only Cancel aborts. Any other dialog result, such as OK or a close that returns a
        ' different value, continues into drawing.
        If dlgResult = System.Windows.Forms.DialogResult.Cancel Then GoTo LBL_NEXT_LINE
        ' tinh bat vao
        Select Case mdl6.SYS_Kieu_The_Hien_Mat_Dung
            ' Style 1 sets the shared lap length to 40 before drawing, because
            ' Draw_Column_Type1_Ex reads its settings from mdl6 rather than from parameters.
            Case 1
                'cot bi tiet dien co thep gia cuong o chinh giua
                mdl6.SYS_Chieu_Dai_Noi_Thep = 40
                mdl1.Draw_Column_Type1_Ex()


            ' Style 2 sets three shared values before drawing: a lap length of 30, a lap position
            ' of 2 and a dimension style name.
            Case 2
                'Cot bi so toan bo mat dung cho nhu cau doi xung
                mdl6.SYS_Chieu_Dai_Noi_Thep = 30
                mdl6.SYS_Vi_Tri_Noi_Thep = 2
                ' The style name is a fixed prefix followed by the drawing scale, so a scale of 50
                ' gives "S.DIM25.50". Different scales therefore yield distinct style names.
                mdl6.SYS_DIMSTYLE_SUBcc = "S.DIM25." & mdl6.SYS_Ti_Le_Mat_Dung
                ' The dimension style is created with the same scale used to build the name, and
                ' both steps come before Draw_Column_Type2_Ex.
                mdl2.Create_Dim_Style_Subc(mdl6.SYS_Ti_Le_Mat_Dung)
                mdl1.Draw_Column_Type2_Ex()


        End Select

        ' Resets the current object color to BYLAYER. The GoTo jumps skip this line, so it runs
        ' only after the dialog was accepted, whichever draw branch ran.
        Autodesk.AutoCAD.ApplicationServices.Application.SetSystemVariable("CECOLOR", "BYLAYER")

' Common exit point for the project check, the environment flag and a cancelled dialog.
LBL_NEXT_LINE:

        ' vbLf starts the message on a fresh command-line row. It is printed on every path through
        ' the method.
        ed.WriteMessage(vbLf & "sxCAD - Thanks for using!")
    End Sub

    ''' <summary>
    ''' Opens the Excel_Cot form modally and returns once the user closes it.
    ''' </summary>
    <CommandMethod("C2E_SXCAD")> _
Public Shared Sub E_COT()

        Dim frmB As Excel_Cot
        frmB = New Excel_Cot

        ' Application.ShowModalDialog parents the form to the AutoCAD main window, so the drawing
        ' cannot be used until the form closes.
        Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(frmB)

    End Sub
    ''' <summary>
    ''' Quantity command. It reads XData from selected Line entities, turns the millimetre
    ''' dimensions stored there into metre-based sums, and hands the results with a picked insertion
    ''' point to EX_DT_COT. Results are overwritten per qualifying line, so the values that reach
    ''' the table come from the lines processed last.
    ''' </summary>
    <CommandMethod("C2A_SXCAD")> _
Public Shared Sub EX_ccb()
    ' Called with a fixed key before any selection, so whatever it sets up is in place even if the
    ' user then cancels.
    mdl_steel.KhoiTao("KL_DT_4")

        ' These six results plus kq are the only data passed on at the end. If no selected line
        ' carries matching XData, they stay empty strings and zeros and are still sent to
        ' EX_DT_COT.
        Dim str_S1_a As String = ""
        Dim str_S1_b As String = ""
        Dim str_KL_m3 As Decimal
        Dim str_L1 As String = ""
        Dim str_L2 As Decimal
        Dim str_KL_m_dai As String = ""

        ' From here on, any runtime error skips the failing statement and execution moves to the
        ' next one. A bad XData string therefore does not stop the command, and the outputs keep
        ' whatever values they held before the failed statement.
        On Error Resume Next
        Dim kq As Decimal
        Dim ed As Editor = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Editor

        ' The user may pick any entities. Filtering to lines with XData happens inside the loop.
        Dim selPrompt As PromptSelectionResult = ed.GetSelection()
        ' OK proceeds and Cancel ends the command. Any other status falls through to the count
        ' check below.
        If selPrompt.Status = PromptStatus.OK Then
        ElseIf selPrompt.Status = PromptStatus.Cancel Then
            Exit Sub
        End If

        Dim selSet As SelectionSet = selPrompt.Value
        ' An empty selection exits before the transaction and the point prompt, so no table is
        ' produced.
        If selSet.Count = 0 Then
            Exit Sub
        End If
        Dim acCurDb As Database = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database


        Dim obj As SelectedObject

        ' The transaction only opens objects for reading and is never committed. It ends when the
        ' Using block disposes it.
        Using myT As Transaction = acCurDb.TransactionManager.StartTransaction
            ' Every selected object is visited in selection order, so with several qualifying
            ' lines the last one visited sets most of the outputs.
            For Each obj In selSet
                Dim ent As Entity = myT.GetObject(obj.ObjectId, OpenMode.ForRead)
                '
                If ent.GetType.Name = "Line" Then
                    Dim l1 As Line = ent
                    ' Opens the same object again as a DBObject, only to read its XData.
                    Dim db_obj As DBObject = myT.GetObject(l1.ObjectId, OpenMode.ForRead)
                    ' Returns Nothing when the line has no XData under the application name in
                    ' molDraw.XData_COT, and such lines are ignored.
                    Dim Xdata As ResultBuffer = db_obj.GetXDataForApplication(molDraw.XData_COT)
                    If Not Xdata Is Nothing Then
                        Dim str_xdat As String = ""

                        ' Only string entries (group code 1000) are kept. Each one overwrites the
                        ' previous, so if several exist, the last one is parsed.
                        For Each rbItem As TypedValue In Xdata
                            If rbItem.TypeCode = 1000 Then
                                str_xdat = rbItem.Value
                            End If
                        Next rbItem

                        ' The string is a caret-separated list. Field 0 is a single value, field 1
                        ' is a count k, and fields 2 onward hold 3·k millimetre values, so a
                        ' complete record has 3·k+2 fields.
                        Dim str_arr() As String = str_xdat.Split("^")
                        ' CDbl parses with the current culture, so the decimal separator in the
                        ' stored text must match the machine's settings.
                        Dim C_B_H As Decimal = CDbl(str_arr(0))
                        ' n_cot selects the branch below. Only whole values from 1 to 10 match;
                        ' any other value leaves the four derived outputs unchanged from earlier
                        ' lines or their initial values.
                        Dim n_cot As Decimal = CDbl(str_arr(1))
                        ' The label text is constant. Field 0, rounded to 3 decimals, becomes both
                        ' kq and the text "x = x", and this happens before the n_cot check for
                        ' every parsed line.
                        str_S1_a = "CỘT C "
                        str_KL_m_dai = Round(C_B_H, 3) & " = " & Round(C_B_H, 3)
                        kq = Round(C_B_H, 3)
                        ' With one group, fields 2–4 form a single triple (a, b, c).
                        If n_cot = 1 Then
                            ' Each stored value is in millimetres and is divided by 1000 to get
                            ' metres, for example 3000 becomes 3.
                            Dim L1_m As Decimal = CDbl(str_arr(2)) / 1000
                            Dim L2_m As Decimal = CDbl(str_arr(3)) / 1000
                            Dim L3_Kg As Decimal = CDbl(str_arr(4)) / 1000
                            'khoi luong thep
                            'S1_S2
                            str_S1_b = L1_m & "*" & L2_m & "*" & L3_Kg & " = " & Round(L1_m * L2_m * L3_Kg, 3)
                            ' The formula text and its rounded number are built from the same
                            ' product. For "0.5^1^3000^300^400" the triple is 3, 0.3 and 0.4, so
                            ' str_S1_b is "3*0.3*0.4 = 0.36" and str_KL_m3 is 0.36.
                            ' Decimal-to-text conversion follows the current culture, as the
                            ' parsing does.
                            str_KL_m3 = Round(L1_m * L2_m * L3_Kg, 3)
                            str_L1 = 2 & "*" & L1_m & "*(" & L2_m & "+" & L3_Kg & ")" & " = " & Round(2 * L1_m * (L2_m + L3_Kg), 3)
                            ' The second quantity is 2·a·(b+c). For the same example that is
                            ' 2·3·(0.3+0.4) = 4.2, shown in str_L1 as "2*3*(0.3+0.4) = 4.2".
                            str_L2 = Round(2 * L1_m * (L2_m + L3_Kg), 3)

                        ElseIf n_cot = 2 Then
                            ' Two groups read fields 2–7 as the triples (2,3,4) and (5,6,7). Every
                            ' later branch follows the same layout, one triple per group starting
                            ' at field 2.
                            Dim L9_m As Decimal = CDbl(str_arr(2)) / 1000
                            Dim L10_m As Decimal = CDbl(str_arr(3)) / 1000
                            Dim L11_m As Decimal = CDbl(str_arr(4)) / 1000
                            Dim L12_m As Decimal = CDbl(str_arr(5)) / 1000
                            Dim L13_m As Decimal = CDbl(str_arr(6)) / 1000
                            Dim L14_m As Decimal = CDbl(str_arr(7)) / 1000
                            'khoi luong thep
                            'S1_S2
                            str_S1_b = L9_m & "*" & L10_m & "*" & L11_m & "+" & L12_m & "*" & L13_m & "*" & L14_m & " = " & Round(L9_m * L10_m * L11_m + L12_m * L13_m * L14_m, 3)
                            ' The first sum adds one product a·b·c per triple, and the second is
                            ' twice the sum of a·(b+c). Both are rounded to 3 decimals only after
                            ' summing, so rounding error does not build up per triple.
                            str_KL_m3 = Round(L9_m * L10_m * L11_m + L12_m * L13_m * L14_m, 3)
                            str_L1 = 2 & "*(" & L9_m & "*(" & L10_m & "+" & L11_m & ")+" & L12_m & "*(" & L13_m & "+" & L14_m & ")) = " & Round(2 * (L9_m * (L10_m + L11_m) + L12_m * (L13_m + L14_m)), 3)
                            str_L2 = Round(2 * (L9_m * (L10_m + L11_m) + L12_m * (L13_m + L14_m)), 3)

                        ElseIf n_cot = 3 Then
                            ' Three groups read fields 2–10 as three triples.
                            Dim L15_m As Decimal = CDbl(str_arr(2)) / 1000
                            Dim L16_m As Decimal = CDbl(str_arr(3)) / 1000
                            Dim L17_m As Decimal = CDbl(str_arr(4)) / 1000
                            Dim L18_m As Decimal = CDbl(str_arr(5)) / 1000
                            Dim L19_m As Decimal = CDbl(str_arr(6)) / 1000
                            Dim L20_m As Decimal = CDbl(str_arr(7)) / 1000
                            Dim L21_m As Decimal = CDbl(str_arr(8)) / 1000
                            Dim L22_m As Decimal = CDbl(str_arr(9)) / 1000
                            Dim L23_m As Decimal = CDbl(str_arr(10)) / 1000
                            'khoi luong thep
                            'S1_S2
                            str_S1_b = L15_m & "*" & L16_m & "*" & L17_m & "+" & L18_m & "*" & L19_m & "*" & L20_m & "+" & L21_m & "*" & L22_m & "*" & L23_m & " = " & Round(L15_m * L16_m * L17_m + L18_m * L19_m * L20_m + L21_m * L22_m * L23_m, 3)
                            ' Same two sums as the other branches, each extended to three terms.
                            str_KL_m3 = Round(L15_m * L16_m * L17_m + L18_m * L19_m * L20_m + L21_m * L22_m * L23_m, 3)
                            str_L1 = 2 & "*(" & L15_m & "*(" & L16_m & "+" & L17_m & ")+" & L18_m & "*(" & L19_m & "+" & L20_m & ")+" & L21_m & "*(" & L22_m & "+" & L23_m & ")) = " & Round(2 * (L15_m * (L16_m + L17_m) + L18_m * (L19_m + L20_m) + L21_m * (L22_m + L23_m)), 3)
                            str_L2 = Round(2 * (L15_m * (L16_m + L17_m) + L18_m * (L19_m + L20_m) + L21_m * (L22_m + L23_m)), 3)

                        ElseIf n_cot = 4 Then
                            ' Four groups read fields 2–13.
                            Dim L24_m As Decimal = CDbl(str_arr(2)) / 1000
                            Dim L25_m As Decimal = CDbl(str_arr(3)) / 1000
                            Dim L26_m As Decimal = CDbl(str_arr(4)) / 1000
                            Dim L27_m As Decimal = CDbl(str_arr(5)) / 1000
                            Dim L28_m As Decimal = CDbl(str_arr(6)) / 1000
                            Dim L29_m As Decimal = CDbl(str_arr(7)) / 1000
                            Dim L30_m As Decimal = CDbl(str_arr(8)) / 1000
                            Dim L31_m As Decimal = CDbl(str_arr(9)) / 1000
                            Dim L32_m As Decimal = CDbl(str_arr(10)) / 1000
                            Dim L33_m As Decimal = CDbl(str_arr(11)) / 1000
                            Dim L34_m As Decimal = CDbl(str_arr(12)) / 1000
                            Dim L35_m As Decimal = CDbl(str_arr(13)) / 1000
                            'khoi luong thep
                            'S1_S2
                            str_S1_b = L24_m & "*" & L25_m & "*" & L26_m & "+" & L27_m & "*" & L28_m & "*" & L29_m & "+" & L30_m & "*" & L31_m & "*" & L32_m & "+" & L33_m & "*" & L34_m & "*" & L35_m & " = " & Round(L24_m * L25_m * L26_m + L27_m * L28_m * L29_m + L30_m * L31_m * L32_m + L33_m * L34_m * L35_m, 3)
                            str_KL_m3 = Round(L24_m * L25_m * L26_m + L27_m * L28_m * L29_m + L30_m * L31_m * L32_m + L33_m * L34_m * L35_m, 3)
                            str_L1 = 2 & "*(" & L24_m & "*(" & L25_m & "+" & L26_m & ")+" & L27_m & "*(" & L28_m & "+" & L29_m & ")+" & L30_m & "*(" & L31_m & "+" & L32_m & ")+" & L33_m & "*(" & L34_m & "+" & L35_m & ")) = " & Round(2 * (L24_m * (L25_m + L26_m) + L27_m * (L28_m + L29_m) + L30_m * (L31_m + L32_m) + L33_m * (L34_m + L35_m)), 3)
                            str_L2 = Round(2 * (L24_m * (L25_m + L26_m) + L27_m * (L28_m + L29_m) + L30_m * (L31_m + L32_m) + L33_m * (L34_m + L35_m)), 3)

                        ElseIf n_cot = 5 Then
                            ' Five groups read fields 2–16.
                            Dim L36_m As Decimal = CDbl(str_arr(2)) / 1000
                            Dim L37_m As Decimal = CDbl(str_arr(3)) / 1000
                            Dim L38_m As Decimal = CDbl(str_arr(4)) / 1000
                            Dim L39_m As Decimal = CDbl(str_arr(5)) / 1000
                            Dim L40_m As Decimal = CDbl(str_arr(6)) / 1000
                            Dim L41_m As Decimal = CDbl(str_arr(7)) / 1000
                            Dim L42_m As Decimal = CDbl(str_arr(8)) / 1000
                            Dim L43_m As Decimal = CDbl(str_arr(9)) / 1000
                            Dim L44_m As Decimal = CDbl(str_arr(10)) / 1000
                            Dim L45_m As Decimal = CDbl(str_arr(11)) / 1000
                            Dim L46_m As Decimal = CDbl(str_arr(12)) / 1000
                            Dim L47_m As Decimal = CDbl(str_arr(13)) / 1000
                            Dim L48_m As Decimal = CDbl(str_arr(14)) / 1000
                            Dim L49_m As Decimal = CDbl(str_arr(15)) / 1000
                            Dim L50_m As Decimal = CDbl(str_arr(16)) / 1000
                            'khoi luong thep
                            'S1_S2
                            str_S1_b = L36_m & "*" & L37_m & "*" & L38_m & "+" & L39_m & "*" & L40_m & "*" & L41_m & "+" & L42_m & "*" & L43_m & "*" & L44_m & "+" & L45_m & "*" & L46_m & "*" & L47_m & "+" & L48_m & "*" & L49_m & "*" & L50_m & " = " & Round(L36_m * L37_m * L38_m + L39_m * L40_m * L41_m + L42_m * L43_m * L44_m + L45_m * L46_m * L47_m + L48_m * L49_m * L50_m, 3)
                            str_KL_m3 = Round(L36_m * L37_m * L38_m + L39_m * L40_m * L41_m + L42_m * L43_m * L44_m + L45_m * L46_m * L47_m + L48_m * L49_m * L50_m, 3)
                            str_L1 = 2 & "*(" & L36_m & "*(" & L37_m & "+" & L38_m & ")+" & L39_m & "*(" & L40_m & "+" & L41_m & ")+" & L42_m & "*(" & L43_m & "+" & L44_m & ")+" & L45_m & "*(" & L46_m & "+" & L47_m & ")+" & L48_m & "*(" & L49_m & "+" & L50_m & ")) = " & Round(2 * (L36_m * (L37_m + L38_m) + L39_m * (L40_m + L41_m) + L42_m * (L43_m + L44_m) + L45_m * (L46_m + L47_m) + L48_m * (L49_m + L50_m)), 3)
                            str_L2 = Round(2 * (L36_m * (L37_m + L38_m) + L39_m * (L40_m + L41_m) + L42_m * (L43_m + L44_m) + L45_m * (L46_m + L47_m) + L48_m * (L49_m + L50_m)), 3)

                        ElseIf n_cot = 6 Then
                            ' Six groups read fields 2–19.
                            Dim L51_m As Decimal = CDbl(str_arr(2)) / 1000
                            Dim L52_m As Decimal = CDbl(str_arr(3)) / 1000
                            Dim L53_m As Decimal = CDbl(str_arr(4)) / 1000
                            Dim L54_m As Decimal = CDbl(str_arr(5)) / 1000
                            Dim L55_m As Decimal = CDbl(str_arr(6)) / 1000
                            Dim L56_m As Decimal = CDbl(str_arr(7)) / 1000
                            Dim L57_m As Decimal = CDbl(str_arr(8)) / 1000
                            Dim L58_m As Decimal = CDbl(str_arr(9)) / 1000
                            Dim L59_m As Decimal = CDbl(str_arr(10)) / 1000
                            Dim L60_m As Decimal = CDbl(str_arr(11)) / 1000
                            Dim L61_m As Decimal = CDbl(str_arr(12)) / 1000
                            Dim L62_m As Decimal = CDbl(str_arr(13)) / 1000
                            Dim L63_m As Decimal = CDbl(str_arr(14)) / 1000
                            Dim L64_m As Decimal = CDbl(str_arr(15)) / 1000
                            Dim L65_m As Decimal = CDbl(str_arr(16)) / 1000
                            Dim L66_m As Decimal = CDbl(str_arr(17)) / 1000
                            Dim L67_m As Decimal = CDbl(str_arr(18)) / 1000
                            Dim L68_m As Decimal = CDbl(str_arr(19)) / 1000
                            'khoi luong thep
                            'S1_S2
                            str_S1_b = L51_m & "*" & L52_m & "*" & L53_m & "+" & L54_m & "*" & L55_m & "*" & L56_m & "+" & L57_m & "*" & L58_m & "*" & L59_m & "+" & L60_m & "*" & L61_m & "*" & L62_m & "+" & L63_m & "*" & L64_m & "*" & L65_m & "+" & L66_m & "*" & L67_m & "*" & L68_m & " = " & Round(L51_m * L52_m * L53_m + L54_m * L55_m * L56_m + L57_m * L58_m * L59_m + L60_m * L61_m * L62_m + L63_m * L64_m * L65_m + L66_m * L67_m * L68_m, 3)
                            str_KL_m3 = Round(L51_m * L52_m * L53_m + L54_m * L55_m * L56_m + L57_m * L58_m * L59_m + L60_m * L61_m * L62_m + L63_m * L64_m * L65_m + L66_m * L67_m * L68_m, 3)
                            str_L1 = 2 & "*(" & L51_m & "*(" & L52_m & "+" & L53_m & ")+" & L54_m & "*(" & L55_m & "+" & L56_m & ")+" & L57_m & "*(" & L58_m & "+" & L59_m & ")+" & L60_m & "*(" & L61_m & "+" & L62_m & ")+" & L63_m & "*(" & L64_m & "+" & L65_m & ")+" & L66_m & "*(" & L67_m & "+" & L68_m & ")) = " & Round(2 * (L51_m * (L52_m + L53_m) + L54_m * (L55_m + L56_m) + L57_m * (L58_m + L59_m) + L60_m * (L61_m + L62_m) + L63_m * (L64_m + L65_m) + L66_m * (L67_m + L68_m)), 3)
                            str_L2 = Round(2 * (L51_m * (L52_m + L53_m) + L54_m * (L55_m + L56_m) + L57_m * (L58_m + L59_m) + L60_m * (L61_m + L62_m) + L63_m * (L64_m + L65_m) + L66_m * (L67_m + L68_m)), 3)

                        ElseIf n_cot = 7 Then
                            ' Seven groups read fields 2–22.
                            Dim L69_m As Decimal = CDbl(str_arr(2)) / 1000
                            Dim L70_m As Decimal = CDbl(str_arr(3)) / 1000
                            Dim L71_m As Decimal = CDbl(str_arr(4)) / 1000
                            Dim L72_m As Decimal = CDbl(str_arr(5)) / 1000
                            Dim L73_m As Decimal = CDbl(str_arr(6)) / 1000
                            Dim L74_m As Decimal = CDbl(str_arr(7)) / 1000
                            Dim L75_m As Decimal = CDbl(str_arr(8)) / 1000
                            Dim L76_m As Decimal = CDbl(str_arr(9)) / 1000
                            Dim L77_m As Decimal = CDbl(str_arr(10)) / 1000
                            Dim L78_m As Decimal = CDbl(str_arr(11)) / 1000
                            Dim L79_m As Decimal = CDbl(str_arr(12)) / 1000
                            Dim L80_m As Decimal = CDbl(str_arr(13)) / 1000
                            Dim L81_m As Decimal = CDbl(str_arr(14)) / 1000
                            Dim L82_m As Decimal = CDbl(str_arr(15)) / 1000
                            Dim L83_m As Decimal = CDbl(str_arr(16)) / 1000
                            Dim L84_m As Decimal = CDbl(str_arr(17)) / 1000
                            Dim L85_m As Decimal = CDbl(str_arr(18)) / 1000
                            Dim L86_m As Decimal = CDbl(str_arr(19)) / 1000
                            Dim L87_m As Decimal = CDbl(str_arr(20)) / 1000
                            Dim L88_m As Decimal = CDbl(str_arr(21)) / 1000
                            Dim L89_m As Decimal = CDbl(str_arr(22)) / 1000
                            'khoi luong thep
                            'S1_S2
                            str_S1_b = L69_m & "*" & L70_m & "*" & L71_m & "+" & L72_m & "*" & L73_m & "*" & L74_m & "+" & L75_m & "*" & L76_m & "*" & L77_m & "+" & L78_m & "*" & L79_m & "*" & L80_m & "+" & L81_m & "*" & L82_m & "*" & L83_m & "+" & L84_m & "*" & L85_m & "*" & L86_m & "+" & L87_m & "*" & L88_m & "*" & L89_m & " = " & Round(L69_m * L70_m * L71_m + L72_m * L73_m * L74_m + L75_m * L76_m * L77_m + L78_m * L79_m * L80_m + L81_m * L82_m * L83_m + L84_m * L85_m * L86_m + L87_m * L88_m * L89_m, 3)
                            str_KL_m3 = Round(L69_m * L70_m * L71_m + L72_m * L73_m * L74_m + L75_m * L76_m * L77_m + L78_m * L79_m * L80_m + L81_m * L82_m * L83_m + L84_m * L85_m * L86_m + L87_m * L88_m * L89_m, 3)
                            str_L1 = 2 & "*(" & L69_m & "*(" & L70_m & "+" & L71_m & ")+" & L72_m & "*(" & L73_m & "+" & L74_m & ")+" & L75_m & "*(" & L76_m & "+" & L77_m & ")+" & L78_m & "*(" & L79_m & "+" & L80_m & ")+" & L81_m & "*(" & L82_m & "+" & L83_m & ")+" & L84_m & "*(" & L85_m & "+" & L86_m & ")+" & L87_m & "*(" & L88_m & "+" & L89_m & ")) = " & Round(2 * (L69_m * (L70_m + L71_m) + L72_m * (L73_m + L74_m) + L75_m * (L76_m + L77_m) + L78_m * (L79_m + L80_m) + L81_m * (L82_m + L83_m) + L84_m * (L85_m + L86_m) + L87_m * (L88_m + L89_m)), 3)
                            str_L2 = Round(2 * (L69_m * (L70_m + L71_m) + L72_m * (L73_m + L74_m) + L75_m * (L76_m + L77_m) + L78_m * (L79_m + L80_m) + L81_m * (L82_m + L83_m) + L84_m * (L85_m + L86_m) + L87_m * (L88_m + L89_m)), 3)

                        ElseIf n_cot = 8 Then
                            ' Eight groups read fields 2–25.
                            Dim L90_m As Decimal = CDbl(str_arr(2)) / 1000
                            Dim L91_m As Decimal = CDbl(str_arr(3)) / 1000
                            Dim L92_m As Decimal = CDbl(str_arr(4)) / 1000
                            Dim L93_m As Decimal = CDbl(str_arr(5)) / 1000
                            Dim L94_m As Decimal = CDbl(str_arr(6)) / 1000
                            Dim L95_m As Decimal = CDbl(str_arr(7)) / 1000
                            Dim L96_m As Decimal = CDbl(str_arr(8)) / 1000
                            Dim L97_m As Decimal = CDbl(str_arr(9)) / 1000
                            Dim L98_m As Decimal = CDbl(str_arr(10)) / 1000
                            Dim L99_m As Decimal = CDbl(str_arr(11)) / 1000
                            Dim L100_m As Decimal = CDbl(str_arr(12)) / 1000
                            Dim L101_m As Decimal = CDbl(str_arr(13)) / 1000
                            Dim L102_m As Decimal = CDbl(str_arr(14)) / 1000
                            Dim L103_m As Decimal = CDbl(str_arr(15)) / 1000
                            Dim L104_m As Decimal = CDbl(str_arr(16)) / 1000
                            Dim L105_m As Decimal = CDbl(str_arr(17)) / 1000
                            Dim L106_m As Decimal = CDbl(str_arr(18)) / 1000
                            Dim L107_m As Decimal = CDbl(str_arr(19)) / 1000
                            Dim L108_m As Decimal = CDbl(str_arr(20)) / 1000
                            Dim L109_m As Decimal = CDbl(str_arr(21)) / 1000
                            Dim L110_m As Decimal = CDbl(str_arr(22)) / 1000
                            Dim L111_m As Decimal = CDbl(str_arr(23)) / 1000
                            Dim L112_m As Decimal = CDbl(str_arr(24)) / 1000
                            Dim L113_m As Decimal = CDbl(str_arr(25)) / 1000
                            'khoi luong thep
                            'S1_S2
                            str_S1_b = L90_m & "*" & L91_m & "*" & L92_m & "+" & L93_m & "*" & L94_m & "*" & L95_m & "+" & L96_m & "*" & L97_m & "*" & L98_m & "+" & L99_m & "*" & L100_m & "*" & L101_m & "+" & L102_m & "*" & L103_m & "*" & L104_m & "+" & L105_m & "*" & L106_m & "*" & L107_m & "+" & L108_m & "*" & L109_m & "*" & L110_m & "+" & L111_m & "*" & L112_m & "*" & L113_m & " = " & Round(L90_m * L91_m * L92_m + L93_m * L94_m * L95_m + L96_m * L97_m * L98_m + L99_m * L100_m * L101_m + L102_m * L103_m * L104_m + L105_m * L106_m * L107_m + L108_m * L109_m * L110_m + L111_m * L112_m * L113_m, 3)
                            str_KL_m3 = Round(L90_m * L91_m * L92_m + L93_m * L94_m * L95_m + L96_m * L97_m * L98_m + L99_m * L100_m * L101_m + L102_m * L103_m * L104_m + L105_m * L106_m * L107_m + L108_m * L109_m * L110_m + L111_m * L112_m * L113_m, 3)
                            str_L1 = 2 & "*(" & L90_m & "*(" & L91_m & "+" & L92_m & ")+" & L93_m & "*(" & L94_m & "+" & L95_m & ")+" & L96_m & "*(" & L97_m & "+" & L98_m & ")+" & L99_m & "*(" & L100_m & "+" & L101_m & ")+" & L102_m & "*(" & L103_m & "+" & L104_m & ")+" & L105_m & "*(" & L106_m & "+" & L107_m & ")+" & L108_m & "*(" & L109_m & "+" & L110_m & ")+" & L111_m & "*(" & L112_m & "+" & L113_m & ")) = " & Round(2 * (L90_m * (L91_m + L92_m) + L93_m * (L94_m + L95_m) + L96_m * (L97_m + L98_m) + L99_m * (L100_m + L101_m) + L102_m * (L103_m + L104_m) + L105_m * (L106_m + L107_m) + L108_m * (L109_m + L110_m) + L111_m * (L112_m + L113_m)), 3)
                            str_L2 = Round(2 * (L90_m * (L91_m + L92_m) + L93_m * (L94_m + L95_m) + L96_m * (L97_m + L98_m) + L99_m * (L100_m + L101_m) + L102_m * (L103_m + L104_m) + L105_m * (L106_m + L107_m) + L108_m * (L109_m + L110_m) + L111_m * (L112_m + L113_m)), 3)

                        ElseIf n_cot = 9 Then
                            ' Nine groups read fields 2–28.
                            Dim L114_m As Decimal = CDbl(str_arr(2)) / 1000
                            Dim L115_m As Decimal = CDbl(str_arr(3)) / 1000
                            Dim L116_m As Decimal = CDbl(str_arr(4)) / 1000
                            Dim L117_m As Decimal = CDbl(str_arr(5)) / 1000
                            Dim L118_m As Decimal = CDbl(str_arr(6)) / 1000
                            Dim L119_m As Decimal = CDbl(str_arr(7)) / 1000
                            Dim L120_m As Decimal = CDbl(str_arr(8)) / 1000
                            Dim L121_m As Decimal = CDbl(str_arr(9)) / 1000
                            Dim L122_m As Decimal = CDbl(str_arr(10)) / 1000
                            Dim L123_m As Decimal = CDbl(str_arr(11)) / 1000
                            Dim L124_m As Decimal = CDbl(str_arr(12)) / 1000
                            Dim L125_m As Decimal = CDbl(str_arr(13)) / 1000
                            Dim L126_m As Decimal = CDbl(str_arr(14)) / 1000
                            Dim L127_m As Decimal = CDbl(str_arr(15)) / 1000
                            Dim L128_m As Decimal = CDbl(str_arr(16)) / 1000
                            Dim L129_m As Decimal = CDbl(str_arr(17)) / 1000
                            Dim L130_m As Decimal = CDbl(str_arr(18)) / 1000
                            Dim L131_m As Decimal = CDbl(str_arr(19)) / 1000
                            Dim L132_m As Decimal = CDbl(str_arr(20)) / 1000
                            Dim L133_m As Decimal = CDbl(str_arr(21)) / 1000
                            Dim L134_m As Decimal = CDbl(str_arr(22)) / 1000
                            Dim L135_m As Decimal = CDbl(str_arr(23)) / 1000
                            Dim L136_m As Decimal = CDbl(str_arr(24)) / 1000
                            Dim L137_m As Decimal = CDbl(str_arr(25)) / 1000
                            Dim L138_m As Decimal = CDbl(str_arr(26)) / 1000
                            Dim L139_m As Decimal = CDbl(str_arr(27)) / 1000
                            Dim L140_m As Decimal = CDbl(str_arr(28)) / 1000
                            'khoi luong thep
                            'S1_S2
                            str_S1_b = L114_m & "*" & L115_m & "*" & L116_m & "+" & L117_m & "*" & L118_m & "*" & L119_m & "+" & L120_m & "*" & L121_m & "*" & L122_m & "+" & L123_m & "*" & L124_m & "*" & L125_m & "+" & L126_m & "*" & L127_m & "*" & L128_m & "+" & L129_m & "*" & L130_m & "*" & L131_m & "+" & L132_m & "*" & L133_m & "*" & L134_m & "+" & L135_m & "*" & L136_m & "*" & L137_m & "+" & L138_m & "*" & L139_m & "*" & L140_m & " = " & Round(L114_m * L115_m * L116_m + L117_m * L118_m * L119_m + L120_m * L121_m * L122_m + L123_m * L124_m * L125_m + L126_m * L127_m * L128_m + L129_m * L130_m * L131_m + L132_m * L133_m * L134_m + L135_m * L136_m * L137_m + L138_m * L139_m * L140_m, 3)
                            str_KL_m3 = Round(L114_m * L115_m * L116_m + L117_m * L118_m * L119_m + L120_m * L121_m * L122_m + L123_m * L124_m * L125_m + L126_m * L127_m * L128_m + L129_m * L130_m * L131_m + L132_m * L133_m * L134_m + L135_m * L136_m * L137_m + L138_m * L139_m * L140_m, 3)
                            str_L1 = 2 & "*(" & L114_m & "*(" & L115_m & "+" & L116_m & ")+" & L117_m & "*(" & L118_m & "+" & L119_m & ")+" & L120_m & "*(" & L121_m & "+" & L122_m & ")+" & L123_m & "*(" & L124_m & "+" & L125_m & ")+" & L126_m & "*(" & L127_m & "+" & L128_m & ")+" & L129_m & "*(" & L130_m & "+" & L131_m & ")+" & L132_m & "*(" & L133_m & "+" & L134_m & ")+" & L135_m & "*(" & L136_m & "+" & L137_m & ")+" & L138_m & "*(" & L139_m & "+" & L140_m & ")) = " & Round(2 * (L114_m * (L115_m + L116_m) + L117_m * (L118_m + L119_m) + L120_m * (L121_m + L122_m) + L123_m * (L124_m + L125_m) + L126_m * (L127_m + L128_m) + L129_m * (L130_m + L131_m) + L132_m * (L133_m + L134_m) + L135_m * (L136_m + L137_m) + L138_m * (L139_m + L140_m)), 3)
                            str_L2 = Round(2 * (L114_m * (L115_m + L116_m) + L117_m * (L118_m + L119_m) + L120_m * (L121_m + L122_m) + L123_m * (L124_m + L125_m) + L126_m * (L127_m + L128_m) + L129_m * (L130_m + L131_m) + L132_m * (L133_m + L134_m) + L135_m * (L136_m + L137_m) + L138_m * (L139_m + L140_m)), 3)


                        ElseIf n_cot = 10 Then
                            ' Ten groups read fields 2–31, the longest record handled. A count
                            ' above 10 matches no branch.
                            Dim L141_m As Decimal = CDbl(str_arr(2)) / 1000
                            Dim L142_m As Decimal = CDbl(str_arr(3)) / 1000
                            Dim L143_m As Decimal = CDbl(str_arr(4)) / 1000
                            Dim L144_m As Decimal = CDbl(str_arr(5)) / 1000
                            Dim L145_m As Decimal = CDbl(str_arr(6)) / 1000
                            Dim L146_m As Decimal = CDbl(str_arr(7)) / 1000
                            Dim L147_m As Decimal = CDbl(str_arr(8)) / 1000
                            Dim L148_m As Decimal = CDbl(str_arr(9)) / 1000
                            Dim L149_m As Decimal = CDbl(str_arr(10)) / 1000
                            Dim L150_m As Decimal = CDbl(str_arr(11)) / 1000
                            Dim L151_m As Decimal = CDbl(str_arr(12)) / 1000
                            Dim L152_m As Decimal = CDbl(str_arr(13)) / 1000
                            Dim L153_m As Decimal = CDbl(str_arr(14)) / 1000
                            Dim L154_m As Decimal = CDbl(str_arr(15)) / 1000
                            Dim L155_m As Decimal = CDbl(str_arr(16)) / 1000
                            Dim L156_m As Decimal = CDbl(str_arr(17)) / 1000
                            Dim L157_m As Decimal = CDbl(str_arr(18)) / 1000
                            Dim L158_m As Decimal = CDbl(str_arr(19)) / 1000
                            Dim L159_m As Decimal = CDbl(str_arr(20)) / 1000
                            Dim L160_m As Decimal = CDbl(str_arr(21)) / 1000
                            Dim L161_m As Decimal = CDbl(str_arr(22)) / 1000
                            Dim L162_m As Decimal = CDbl(str_arr(23)) / 1000
                            Dim L163_m As Decimal = CDbl(str_arr(24)) / 1000
                            Dim L164_m As Decimal = CDbl(str_arr(25)) / 1000
                            Dim L165_m As Decimal = CDbl(str_arr(26)) / 1000
                            Dim L166_m As Decimal = CDbl(str_arr(27)) / 1000
                            Dim L167_m As Decimal = CDbl(str_arr(28)) / 1000
                            Dim L168_m As Decimal = CDbl(str_arr(29)) / 1000
                            Dim L169_m As Decimal = CDbl(str_arr(30)) / 1000
                            Dim L170_m As Decimal = CDbl(str_arr(31)) / 1000

                            'khoi luong thep
                            'S1_S2
                            str_S1_b = L141_m & "*" & L142_m & "*" & L143_m & "+" & L144_m & "*" & L145_m & "*" & L146_m & "+" & L147_m & "*" & L148_m & "*" & L149_m & "+" & L150_m & "*" & L151_m & "*" & L152_m & "+" & L153_m & "*" & L154_m & "*" & L155_m & "+" & L156_m & "*" & L157_m & "*" & L158_m & "+" & L159_m & "*" & L160_m & "*" & L161_m & "+" & L162_m & "*" & L163_m & "*" & L164_m & "+" & L165_m & "*" & L166_m & "*" & L167_m & "+" & L168_m & "*" & L169_m & "*" & L170_m & " = " & Round(L141_m * L142_m * L143_m + L144_m * L145_m * L146_m + L147_m * L148_m * L149_m + L150_m * L151_m * L152_m + L153_m * L154_m * L155_m + L156_m * L157_m * L158_m + L159_m * L160_m * L161_m + L162_m * L163_m * L164_m + L165_m * L166_m * L167_m + L168_m * L169_m * L170_m, 3)
                            ' For ten triples the first sum has ten products a·b·c, and the
                            ' formula text lists them in field order so it matches the number
                            ' after "=".
                            str_KL_m3 = Round(L141_m * L142_m * L143_m + L144_m * L145_m * L146_m + L147_m * L148_m * L149_m + L150_m * L151_m * L152_m + L153_m * L154_m * L155_m + L156_m * L157_m * L158_m + L159_m * L160_m * L161_m + L162_m * L163_m * L164_m + L165_m * L166_m * L167_m + L168_m * L169_m * L170_m, 3)
                            str_L1 = 2 & "*(" & L141_m & "*(" & L142_m & "+" & L143_m & ")+" & L144_m & "*(" & L145_m & "+" & L146_m & ")+" & L147_m & "*(" & L148_m & "+" & L149_m & ")+" & L150_m & "*(" & L151_m & "+" & L152_m & ")+" & L153_m & "*(" & L154_m & "+" & L155_m & ")+" & L156_m & "*(" & L157_m & "+" & L158_m & ")+" & L159_m & "*(" & L160_m & "+" & L161_m & ")+" & L162_m & "*(" & L163_m & "+" & L164_m & ")+" & L165_m & "*(" & L166_m & "+" & L167_m & ")+" & L168_m & "*(" & L169_m & "+" & L170_m & ")) = " & Round(2 * (L141_m * (L142_m + L143_m) + L144_m * (L145_m + L146_m) + L147_m * (L148_m + L149_m) + L150_m * (L151_m + L152_m) + L153_m * (L154_m + L155_m) + L156_m * (L157_m + L158_m) + L159_m * (L160_m + L161_m) + L162_m * (L163_m + L164_m) + L165_m * (L166_m + L167_m) + L168_m * (L169_m + L170_m)), 3)
                            ' The twice-summed a·(b+c) terms follow the same field order as the
                            ' text built on the line above.
                            str_L2 = Round(2 * (L141_m * (L142_m + L143_m) + L144_m * (L145_m + L146_m) + L147_m * (L148_m + L149_m) + L150_m * (L151_m + L152_m) + L153_m * (L154_m + L155_m) + L156_m * (L157_m + L158_m) + L159_m * (L160_m + L161_m) + L162_m * (L163_m + L164_m) + L165_m * (L166_m + L167_m) + L168_m * (L169_m + L170_m)), 3)


                        End If

                    End If

                End If
                '
            Next
        End Using

        ' Prompts for the table's insertion point only after the whole selection has been
        ' processed. The chosen point is read afterwards from the shared mdl_mongdon.pt, with the
        ' origin passed as the starting point.
        mdl_mongdon.ChonDiemChen(Point3d.Origin, mdl_mongdon.pt, "Chọn điểm đặt bảng tiên lượng:")

        ' X and Y are converted to Decimal for the table writer. The values passed reflect the
        ' last qualifying line; with no qualifying line they are the empty strings and zeros set
        ' at the start of the method.
        xuat_tien_luong_ra_cad.EX_DT_COT(CDec(mdl_mongdon.pt.X), CDec(mdl_mongdon.pt.Y), 4, str_S1_a, str_S1_b, str_KL_m3, str_L1, str_L2, str_KL_m_dai, kq)

    End Sub
End Class
