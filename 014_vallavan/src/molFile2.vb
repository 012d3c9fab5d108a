' Keeps four global DataTables (pile cap, pile positions, rebar, column) and moves them to and
' from a plain-text project file. Saving writes a "TABLE*" header with each table's name, then one
' line per row with its fields joined by "#". Opening reads the file line by line, switches the
' active table at each header and rebuilds rows from the split fields by fixed position.
' Project_Save and Project_Save_As share the current path in SYS_File_Project2, and a fixed temp
' file under the application path gives a save/restore pair. Any failed read falls back to
' Default_Data.
Imports System.IO
Module molFile2

    ''' <summary>
    ''' Empties all four tables, then seeds one pile cap, four piles, one rebar row and one column.
    ''' Rows.Add takes its values in the table's column order, so each positional list must follow
    ''' that order.
    ''' </summary>
    Sub Default_Data()

        'Clear data
        Data_Pilecap_Table.Clear()
        Data_Pile_Table.Clear()
        Data_Column_Table.Clear()
        Data_Rebar_Table.Clear()

        ' add a default data
        Data_Pilecap_Table.Rows.Add("ĐC-1", 1, 4, 2, 1200, 1200, 500, 500, 700, 1, 200, False, True, 30, 4200, -1.1, True, True, True, True, 0, 220, 500, 0, 220, 550, 0, 220, 500, 0, 220, 500)

        'add pile data
        '<x#y, x2#y2,....

        Data_Pile_Table.Rows.Add(Nothing, -300, -300)
        ' The four piles sit at (±300, ±300). The leading Nothing fills the first column, which
        ' File_Save_Ex never writes because it saves only x and y.
        Data_Pile_Table.Rows.Add(Nothing, -300, 300)
        Data_Pile_Table.Rows.Add(Nothing, 300, -300)
        Data_Pile_Table.Rows.Add(Nothing, 300, 300)

        'add rebar data
        'is_have_top_bar,is_have_mid_bar, is_have_typical_bar, fxb, axb, shxb, fyb,  ayb,shyb, fxt, axt, shxt, fyt, ayt, shyt, fm, am, shm, ft, at, shtn, shtd, shtg 
        Data_Rebar_Table.Rows.Add(False, False, False, False, 10, 150, 1, 10, 200, 2, 14, 150, 3, 14, 200, 4, 12, 400, 5, 10, 800, 6, 7, 8, 9, 200, 400)

        ' add a default column

        Dim col1 As DataRow = Data_Column_Table.NewRow
        ' The column row is filled by name through NewRow, so any column not set here keeps its
        ' default value.
        col1("shape") = 1
        col1("cx") = 220
        col1("cy") = 220
        col1("x") = 0
        col1("y") = 0
        col1("ncx") = 2
        col1("ncy") = 2
        col1("is_single") = True
        col1("f1") = 22
        col1("sh1") = 9
        col1("f2") = 22
        col1("sh2") = 9
        col1("f3") = 6
        col1("a3") = 400
        col1("sh3") = 10
        Data_Column_Table.Rows.Add(col1)


    End Sub

    ''' <summary>
    ''' An empty path sends control to Project_Save_As. That method sets the path and calls back
    ''' here, so the recursion is one level deep. If its dialog is cancelled, it returns without
    ''' calling back.
    ''' </summary>
    Sub Project_Save()
        Dim Save_Done As Boolean
        If SYS_File_Project2 = "" Then
            Project_Save_As()
        Else
            ' Save_Done comes back False only when deleting the existing file throws. That is the
            ' case the message below is shown for.
            File_Save_Ex(SYS_File_Project2, Save_Done)
            If Save_Done = False Then
                MsgBox("Không lưu được file! Nguyên nhân có thể do file đang được mở, " + _
                 "khởi động lại máy có thể giải quyết được vấn đề.", vbCritical, "Thông báo !")
            End If
        End If
        ' On the Save As path this also runs after the inner call returns. If a first save is
        ' cancelled, the title is set to the still-empty path.
        frmMain1c.Text = SYS_File_Project2
    End Sub
    ''' <summary>
    ''' The chosen name is stored before saving, so later calls to Project_Save write straight to it
    ''' without asking.
    ''' </summary>
    Sub Project_Save_As()
        Dim FileDlg As New SaveFileDialog
        With FileDlg
            .Filter = "Pile Foundation Design File (*.pfd)|*.pfd"
            .RestoreDirectory = True
            If .ShowDialog = Windows.Forms.DialogResult.OK Then
                SYS_File_Project2 = .FileName
            Else
                Exit Sub
            End If
        End With
        Project_Save()
    End Sub
    ''' <summary>
    ''' The flow is: pick a file, load it into the tables, refresh the values, then redraw. The
    ''' refresh and redraw run whether the load succeeded or fell back to defaults.
    ''' </summary>
    Sub Project_Open2()
        Dim FileDlg As New OpenFileDialog
        Dim Open_Done As Boolean
        With FileDlg
            .FileName = ""
            .RestoreDirectory = True
            .Filter = "Pile Foundation Design File (*.pfd)|*.pfd"
            If .ShowDialog = Windows.Forms.DialogResult.OK Then
                ' The project path is replaced before reading. If the read fails, the path is
                ' cleared below, while the tables hold defaults.
                SYS_File_Project2 = .FileName
            Else
                Exit Sub
            End If
        End With
        Open_Done = False

        ' File_Open_Ex clears the tables before parsing, so a failed read leaves partial data.
        ' Default_Data below replaces it.
        File_Open_Ex(SYS_File_Project2, Open_Done)
        If Open_Done = False Then
            MsgBox("Đọc file không thành công!", vbCritical, "Thông báo !")
            SYS_File_Project2 = ""
            Default_Data()
        End If
        ' The flag is raised only while Update_Value runs and is lowered before the model is
        ' drawn.
        SYS_Load_File_Status2 = True
        Update_Value()
        SYS_Load_File_Status2 = False
        GRAPHIC_Draw_Model()

    End Sub
    Sub File_Save_Temp()
        ' The file name is appended directly to the returned path, so that path must already end
        ' with a separator for the file to land inside the folder.
        Dim File_Name As String = Return_App_Path2() & "pfd1.arx"
        Dim Save_Done As Boolean
        ' The save result is ignored here, so a temp save that fails does so silently.
        File_Save_Ex(File_Name, Save_Done)
    End Sub
    Sub File_Open_Temp()
        Dim File_Name As String = Return_App_Path2() & "pfd1.arx"
        Dim Open_Done As Boolean = False
        ' A missing temp file leaves Open_Done False, which takes the fallback branch below.
        If File.Exists(File_Name) Then
            File_Open_Ex(File_Name, Open_Done)
        End If

        ' An unreadable temp file is deleted so it is not read again. Deleting a file that does
        ' not exist does not throw, so a missing file also just reaches the defaults. Any other
        ' delete error is swallowed.
        If Open_Done = False Then
            Try
                File.Delete(File_Name)
            Catch ex As Exception
            End Try
            'Default
            Default_Data()
        End If
    End Sub
    Sub File_Save_Ex(ByVal File_Name As String, ByRef Save_Done As Boolean)

        Try
            ' The StreamWriter below opens in append mode. Without this delete, new content would
            ' be added after the old file's lines and read back as duplicate rows.
            If File.Exists(File_Name) Then File.Delete(File_Name)
            Save_Done = True
        Catch ex As Exception
            Save_Done = False
            Exit Sub
        End Try

        ' Writing as UTF8 with a byte order mark lets File_Open_Ex detect the encoding. That keeps
        ' non-ASCII labels such as the default "ĐC-1" intact.
        Dim sw As StreamWriter = New StreamWriter(File_Name, True, System.Text.Encoding.UTF8)
        'Save
        Dim LineOut As String = ""

        'table 1

        sw.WriteLine("TABLE*" & Data_Pilecap_Table.TableName)
        ' Each value is turned into text by string concatenation, and Booleans become "True" or
        ' "False". The field order here must match the Tmp indices in File_Open_Ex: 32 fields,
        ' Tmp(0) to Tmp(31).
        For Each row As DataRow In Data_Pilecap_Table.Rows
            'Save data and row value by value...
            LineOut = row("label") & "#"
            LineOut = LineOut & row("so_canh") & "#"
            LineOut = LineOut & row("phuong_ve") & "#"
            LineOut = LineOut & row("phuong_chinh") & "#"
            LineOut = LineOut & row("lx") & "#"
            LineOut = LineOut & row("ly") & "#"
            LineOut = LineOut & row("lx1") & "#"
            LineOut = LineOut & row("ly1") & "#"
            LineOut = LineOut & row("h") & "#"
            LineOut = LineOut & row("pile_shape") & "#"
            LineOut = LineOut & row("pile_size") & "#"
            LineOut = LineOut & row("is_x_section") & "#"
            LineOut = LineOut & row("is_lap_at_bottom") & "#"
            LineOut = LineOut & row("lap_lenght") & "#"
            LineOut = LineOut & row("ht") & "#"
            LineOut = LineOut & row("el") & "#"
            LineOut = LineOut & row("is_have_beam_left") & "#"
            LineOut = LineOut & row("is_have_beam_right") & "#"
            LineOut = LineOut & row("is_have_beam_up") & "#"
            LineOut = LineOut & row("is_have_beam_down") & "#"
            LineOut = LineOut & row("beam_xl") & "#"
            LineOut = LineOut & row("beam_bl") & "#"
            LineOut = LineOut & row("beam_hl") & "#"
            LineOut = LineOut & row("beam_xr") & "#"
            LineOut = LineOut & row("beam_br") & "#"
            LineOut = LineOut & row("beam_hr") & "#"
            LineOut = LineOut & row("beam_xu") & "#"
            LineOut = LineOut & row("beam_bu") & "#"
            LineOut = LineOut & row("beam_hu") & "#"
            LineOut = LineOut & row("beam_xd") & "#"
            LineOut = LineOut & row("beam_bd") & "#"
            ' The last field has no trailing "#", so Split yields exactly 32 parts rather than an
            ' extra empty one.
            LineOut = LineOut & row("beam_hd")
            sw.WriteLine(LineOut)
        Next

        ' Each pile line holds only x and y. The default pile at (-300, 300) is written as
        ' "-300#300".
        sw.WriteLine("TABLE*" & Data_Pile_Table.TableName)
        'table 3
        For Each row As DataRow In Data_Pile_Table.Rows
            'Save data and row value by value...
            LineOut = row("x") & "#"
            LineOut = LineOut & row("y")
            sw.WriteLine(LineOut)
        Next
        'table 4
        sw.WriteLine("TABLE*" & Data_Rebar_Table.TableName)

        For Each row As DataRow In Data_Rebar_Table.Rows
            'Save data and row value by value...
            LineOut = row("is_have_top_bar") & "#"
            LineOut = LineOut & row("is_have_mid_bar") & "#"
            LineOut = LineOut & row("is_have_typical_bar") & "#"
            LineOut = LineOut & row("fxb") & "#"
            LineOut = LineOut & row("axb") & "#"
            LineOut = LineOut & row("shxb") & "#"
            LineOut = LineOut & row("fyb") & "#"
            LineOut = LineOut & row("ayb") & "#"
            LineOut = LineOut & row("shyb") & "#"
            LineOut = LineOut & row("fxt") & "#"
            LineOut = LineOut & row("axt") & "#"
            LineOut = LineOut & row("shxt") & "#"
            LineOut = LineOut & row("fyt") & "#"
            LineOut = LineOut & row("ayt") & "#"
            LineOut = LineOut & row("shyt") & "#"
            LineOut = LineOut & row("fm") & "#"
            LineOut = LineOut & row("am") & "#"
            LineOut = LineOut & row("shm") & "#"
            LineOut = LineOut & row("ft") & "#"
            LineOut = LineOut & row("at") & "#"
            LineOut = LineOut & row("sht") & "#"
            LineOut = LineOut & row("sht2") & "#"
            LineOut = LineOut & row("sht3") & "#"

            ' These four fields follow sht3 as positions 23 to 26. File_Open_Ex reads them only
            ' when a line has at least 27 parts, so files without them still load.
            LineOut = LineOut & row("is_have_basement_floor") & "#"
            LineOut = LineOut & row("bend_lenght") & "#"
            LineOut = LineOut & row("basement_floor_thick") & "#"
            LineOut = LineOut & row("sht4")

            sw.WriteLine(LineOut)
        Next
        'table 5
        sw.WriteLine("TABLE*" & Data_Column_Table.TableName)

        For Each row As DataRow In Data_Column_Table.Rows
            'Save data and row value by value...
            LineOut = row("shape") & "#"
            LineOut = LineOut & row("cx") & "#"
            LineOut = LineOut & row("cy") & "#"
            LineOut = LineOut & row("x") & "#"
            LineOut = LineOut & row("y") & "#"
            LineOut = LineOut & row("ncx") & "#"
            LineOut = LineOut & row("ncy") & "#"
            LineOut = LineOut & row("is_single") & "#"
            LineOut = LineOut & row("f1") & "#"
            LineOut = LineOut & row("sh1") & "#"
            LineOut = LineOut & row("f2") & "#"
            LineOut = LineOut & row("sh2") & "#"
            LineOut = LineOut & row("f3") & "#"
            LineOut = LineOut & row("a3") & "#"
            LineOut = LineOut & row("sh3")
            sw.WriteLine(LineOut)
        Next
        ' Closing flushes the buffered lines to disk. Until then the file may be incomplete.
        sw.Close()

    End Sub
    ''' <summary>
    ''' Open_Done is True only if the whole file was read without any exception. Every failure,
    ''' including a missing file, a short line or a value that will not convert, lands in the Catch.
    ''' </summary>
    Sub File_Open_Ex(ByVal File_Name As String, ByRef Open_Done As Boolean)

        Dim sr As StreamReader = Nothing
        Try
            ' The True argument lets the reader pick the encoding from a byte order mark, matching
            ' the UTF8 writer in File_Save_Ex.
            sr = New StreamReader(File_Name, True)
            Dim LineIn As String = ""

            'Clear data
            Data_Pilecap_Table.Clear()
            ' The tables are emptied before parsing starts. An exception partway through therefore
            ' leaves only the rows read so far, which both callers replace with Default_Data.
            Data_Pile_Table.Clear()
            Data_Column_Table.Clear()
            Data_Rebar_Table.Clear()

            'read line by line
            Dim Table_Name_Active As String = ""
            Dim Tmp() As String
            Do
                LineIn = sr.ReadLine()
                ' In Visual Basic a Nothing string equals "", so both blank lines and end of file
                ' take this empty branch. The loop condition below then stops only on end of file.
                If LineIn = Nothing Or LineIn = "" Then
                    'If another line then doing nothing
                ElseIf Left(LineIn, Len("TABLE*")) = "TABLE*" Then
                    ' Everything after "TABLE*" becomes the active table name. A name matching no
                    ' table makes the Select Case below skip the following rows.
                    Table_Name_Active = Mid(LineIn, Len("TABLE*") + 1)
                Else

                    'read table only

                    Tmp = LineIn.Split("#")

                    ' Rows are sent to a table by comparing the last header against each table's
                    ' TableName. Data lines before any header match no case and are dropped.
                    Select Case Table_Name_Active
                        Case Data_Pilecap_Table.TableName
                            Dim pilecap1Row As DataRow = Data_Pilecap_Table.NewRow
                            ' Each string is converted to the column's type on assignment. A value
                            ' that will not convert, or a line with fewer than 32 parts, throws
                            ' into the Catch and the whole open fails.
                            pilecap1Row("label") = Tmp(0)
                            pilecap1Row("so_canh") = Tmp(1)
                            pilecap1Row("phuong_ve") = Tmp(2)
                            pilecap1Row("phuong_chinh") = Tmp(3)
                            pilecap1Row("lx") = Tmp(4)
                            pilecap1Row("ly") = Tmp(5)
                            pilecap1Row("lx1") = Tmp(6)
                            pilecap1Row("ly1") = Tmp(7)
                            pilecap1Row("h") = Tmp(8)
                            pilecap1Row("pile_shape") = Tmp(9)
                            pilecap1Row("pile_size") = Tmp(10)
                            pilecap1Row("is_x_section") = Tmp(11)
                            pilecap1Row("is_lap_at_bottom") = Tmp(12)
                            pilecap1Row("lap_lenght") = Tmp(13)
                            pilecap1Row("ht") = Tmp(14)
                            pilecap1Row("el") = Tmp(15)

                            pilecap1Row("is_have_beam_left") = Tmp(16)
                            pilecap1Row("is_have_beam_right") = Tmp(17)
                            pilecap1Row("is_have_beam_up") = Tmp(18)
                            pilecap1Row("is_have_beam_down") = Tmp(19)


                            pilecap1Row("beam_xl") = Tmp(20)
                            pilecap1Row("beam_bl") = Tmp(21)
                            pilecap1Row("beam_hl") = Tmp(22)
                            pilecap1Row("beam_xr") = Tmp(23)
                            pilecap1Row("beam_br") = Tmp(24)
                            pilecap1Row("beam_hr") = Tmp(25)
                            pilecap1Row("beam_xu") = Tmp(26)
                            pilecap1Row("beam_bu") = Tmp(27)
                            pilecap1Row("beam_hu") = Tmp(28)
                            pilecap1Row("beam_xd") = Tmp(29)
                            pilecap1Row("beam_bd") = Tmp(30)
                            pilecap1Row("beam_hd") = Tmp(31)
                            Data_Pilecap_Table.Rows.Add(pilecap1Row)
                        Case Data_Pile_Table.TableName

                            Dim pile1Row As DataRow = Data_Pile_Table.NewRow
                            pile1Row("x") = Tmp(0)
                            pile1Row("y") = Tmp(1)
                            Data_Pile_Table.Rows.Add(pile1Row)
                        Case Data_Rebar_Table.TableName

                            Dim rebar1Row As DataRow = Data_Rebar_Table.NewRow

                            rebar1Row("is_have_top_bar") = Tmp(0)
                            rebar1Row("is_have_mid_bar") = Tmp(1)
                            rebar1Row("is_have_typical_bar") = Tmp(2)


                            rebar1Row("fxb") = Tmp(3)
                            rebar1Row("axb") = Tmp(4)
                            rebar1Row("shxb") = Tmp(5)
                            rebar1Row("fyb") = Tmp(6)
                            rebar1Row("ayb") = Tmp(7)
                            rebar1Row("shyb") = Tmp(8)

                            rebar1Row("fxt") = Tmp(9)
                            rebar1Row("axt") = Tmp(10)
                            rebar1Row("shxt") = Tmp(11)
                            rebar1Row("fyt") = Tmp(12)
                            rebar1Row("ayt") = Tmp(13)
                            rebar1Row("shyt") = Tmp(14)
                            rebar1Row("fm") = Tmp(15)
                            rebar1Row("am") = Tmp(16)
                            rebar1Row("shm") = Tmp(17)
                            rebar1Row("ft") = Tmp(18)
                            rebar1Row("at") = Tmp(19)
                            rebar1Row("sht") = Tmp(20)
                            rebar1Row("sht2") = Tmp(21)
                            rebar1Row("sht3") = Tmp(22)

                            ' For example, a 23-part line skips this block and leaves the four
                            ' extra columns at their defaults. A 27-part line fills them from
                            ' Tmp(23) to Tmp(26).
                            If Not (Tmp.Length < 27) Then

                                rebar1Row("is_have_basement_floor") = Tmp(23)
                                rebar1Row("bend_lenght") = Tmp(24)

                                rebar1Row("basement_floor_thick") = Tmp(25)
                                rebar1Row("sht4") = Tmp(26)
                            End If


                            Data_Rebar_Table.Rows.Add(rebar1Row)
                        Case Data_Column_Table.TableName

                            Dim col1Row As DataRow = Data_Column_Table.NewRow

                            col1Row("shape") = Tmp(0)
                            col1Row("cx") = Tmp(1)
                            col1Row("cy") = Tmp(2)
                            col1Row("x") = Tmp(3)
                            col1Row("y") = Tmp(4)
                            col1Row("ncx") = Tmp(5)
                            col1Row("ncy") = Tmp(6)
                            col1Row("is_single") = Tmp(7)
                            col1Row("f1") = Tmp(8)
                            col1Row("sh1") = Tmp(9)
                            col1Row("f2") = Tmp(10)
                            col1Row("sh2") = Tmp(11)
                            col1Row("f3") = Tmp(12)
                            col1Row("a3") = Tmp(13)
                            col1Row("sh3") = Tmp(14)

                            Data_Column_Table.Rows.Add(col1Row)
                    End Select
                End If

            Loop Until LineIn Is Nothing
            ' The reader is closed here on success. The Catch closes it on failure.
            sr.Close()

            Open_Done = True

        Catch ex As Exception
            ' sr is still Nothing if the StreamReader constructor itself threw, so only an opened
            ' reader is closed.
            If sr IsNot Nothing Then sr.Close()
            Open_Done = False
            Exit Sub
        End Try
    End Sub


End Module
