' Saves and loads the foundation model as a text file and fills the four shared data tables with a
' starting model. File_Save_Ex writes each table as a "TABLE*" header line followed by one
' "#"-separated line per row. File_Open_Ex reads that layout back, using the field positions
' File_Save_Ex writes. The project and temp wrappers choose the path, show messages and fall back
' to Default_Data when loading fails. After a project opens, Update_Value runs while
' SYS_Load_File_Status2 is True, and then the model is redrawn.
Imports Acad = Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports System.Windows.Forms
Imports Microsoft.Win32
Imports System.IO

Module molFile2
    ''' <summary>
    ''' Resets the model to one starting pilecap with four piles, one rebar set and one column, so
    ''' every table has at least one row after a failed load.
    ''' </summary>
    Public Sub Default_Data()
        Data_Pilecap_Table.Clear()
        Data_Pile_Table.Clear()
        Data_Column_Table.Clear()
        Data_Rebar_Table.Clear()

        ' Positional Rows.Add relies on the table's column order, which matches the save order: 36
        ' values, ending with the same 1200, 1, -50 and -600 that File_Open_Ex uses when those
        ' trailing fields are missing.
        Data_Pilecap_Table.Rows.Add("ĐC-1", 1, 4, 2, 1200, 1200, 500, 500, 700,
                                1, 200, False, True, 30, 4200, -1.1, True, True, True, True, 0, 220, 500, 0, 220, 550, 0, 220, 500, 0, 220, 500, 1200, 1, -50D, -600D)

        ' The first column is left empty; only x and y are saved and loaded. The four rows place
        ' piles at the corners of a 600 by 600 square centred on the origin.
        Data_Pile_Table.Rows.Add(Nothing, -300, -300)
        Data_Pile_Table.Rows.Add(Nothing, -300, 300)
        Data_Pile_Table.Rows.Add(Nothing, 300, -300)
        Data_Pile_Table.Rows.Add(Nothing, 300, 300)

        ' Positional values in the rebar save order, 27 fields from is_have_top_bar to sht4.
        Data_Rebar_Table.Rows.Add(False, False, False, False, 10, 150, 1, 10, 200, 2, 14, 150, 3, 14, 200, 4, 12, 400, 5, 10, 800, 6, 7, 8, 9, 200, 400)

        ' Unlike the other tables, the column row is filled by name, so its values do not depend
        ' on column order.
        Dim nr = Data_Column_Table.NewRow
        nr("shape") = 1
        nr("cx") = 220
        nr("cy") = 220
        nr("x") = 0 * 1000
        nr("y") = 0 * 1000
        nr("ncx") = 2
        nr("ncy") = 2
        nr("is_single") = True
        nr("f1") = 22
        nr("sh1") = 9
        nr("f2") = 22
        nr("sh2") = 9
        nr("f3") = 6
        nr("a3") = 400
        nr("sh3") = 10

        Data_Column_Table.Rows.Add(nr)
    End Sub
    ''' <summary>
    ''' Without a current path this goes through Save As, which sets the path and calls back here.
    ''' The second pass takes the Else branch, so the two methods call each other only once.
    ''' </summary>
    Public Sub Project_Save()
        If (SYS_File_Project2 = "") Then
            Project_Save_As()
        Else
            Dim fs As Boolean
            ' fs comes back False only when an existing file could not be deleted. In that case
            ' nothing is written.
            File_Save_Ex(SYS_File_Project2, fs)
            If (fs = False) Then MsgBox("Không lưu được file! Nguyên nhân có thể do file đang được mở, khởi động lại máy có thể giải quyết được vấn đề.", MsgBoxStyle.Critical, "Thông báo !")
        End If
        ' The window title shows the current project path after every save attempt.
        frmMain1c.Text = SYS_File_Project2
    End Sub
    ''' <summary>
    ''' If the dialog is cancelled, SYS_File_Project2 and the file stay unchanged.
    ''' </summary>
    Public Sub Project_Save_As()
        Dim p As New System.Windows.Forms.SaveFileDialog()
        With p
            .Filter = "Pile Foundation Design File (*.pfd)|*.pfd"
            .RestoreDirectory = True
            If (.ShowDialog() = DialogResult.OK) Then SYS_File_Project2 = .FileName Else Exit Sub
        End With
        Project_Save()
    End Sub
    ''' <summary>
    ''' Asks for a .pfd file. Cancelling leaves the current model and path unchanged.
    ''' </summary>
    Public Sub Project_Open2()
        Dim new_open_file As New System.Windows.Forms.OpenFileDialog
        With new_open_file
            .FileName = ""
            .RestoreDirectory = True
            .Filter = "Pile Foundation Design File (*.pfd)|*.pfd"

            If (.ShowDialog() = DialogResult.OK) Then SYS_File_Project2 = .FileName Else Exit Sub
        End With

        Dim openDone = False
        ' File_Open_Ex clears all tables before reading, so a failed read can leave them partly
        ' filled. The failure branch clears the path and rebuilds the starting model.
        File_Open_Ex(SYS_File_Project2, openDone)
        If Not openDone Then
            MsgBox("Đọc file không thành công!", MsgBoxStyle.Critical, "Thông báo !")
            SYS_File_Project2 = ""
            Default_Data()
        End If
        ' The flag is True only while Update_Value runs, after either a good load or the defaults,
        ' and GRAPHIC_Draw_Model redraws afterwards.
        SYS_Load_File_Status2 = True
        Update_Value()
        SYS_Load_File_Status2 = False
        GRAPHIC_Draw_Model()
    End Sub

    ''' <summary>
    ''' Writes the current model to a fixed file in the application's Data folder and returns that
    ''' path. The save success flag is not checked.
    ''' </summary>
    Public Function File_Save_Temp() As String
        Dim path = Return_App_Path2() & "Data\pfd.arx"
        Dim fs As Boolean

        File_Save_Ex(path, fs)

        Return path
    End Function
    ''' <summary>
    ''' Reads back the fixed temp file. If it is absent or unreadable, the file is removed and the
    ''' starting model is loaded.
    ''' </summary>
    Public Sub File_Open_Temp()
        Dim path = Return_App_Path2() & "Data\pfd.arx"
        Dim or_Done As Boolean = False

        If (System.IO.File.Exists(path) = True) Then
            File_Open_Ex(path, or_Done)
        End If

        ' This covers both a missing file, where or_Done stays False, and a failed parse.
        If Not or_Done Then
            ' Delete errors are ignored because the defaults are loaded either way.
            Try
                System.IO.File.Delete(path)
            Catch ex As Exception

            End Try
            Default_Data()
        End If

    End Sub

    ''' <summary>
    ''' Writes every table in a fixed order: pilecap, pile, rebar, column. Each section is a
    ''' "TABLE*" plus table name header, then one line per row with values joined by "#" and no
    ''' trailing separator.
    ''' </summary>
    Public Sub File_Save_Ex(ByVal File_Name As String, ByRef Save_Done As Boolean)
        Try
            ' The existing file is deleted first, so the StreamWriter below, opened in append
            ' mode, starts from an empty file. If the delete throws, the method returns with
            ' Save_Done False and writes nothing.
            If (System.IO.File.Exists(File_Name) = True) Then System.IO.File.Delete(File_Name)
            Save_Done = True
        Catch IOEx As Exception
            Save_Done = False
            Exit Sub
        End Try

        Dim s As String = ""
        ' Values are turned into text by string concatenation, so Booleans are written as True or
        ' False and numbers as their default string form. File_Open_Ex converts them back when
        ' assigning to the typed columns.
        Using sw As StreamWriter = New StreamWriter(File_Name, True, System.Text.Encoding.UTF8)
            sw.WriteLine("TABLE*" & Data_Pilecap_Table.TableName)
            For Each ws As DataRow In Data_Pilecap_Table.Rows
                ' The field order below is also the index order File_Open_Ex reads, so columns
                ' must be added or moved in both methods together.
                s = ws("label") & "#"
                s = s & ws("so_canh") & "#"
                s = s & ws("phuong_ve") & "#"
                s = s & ws("phuong_chinh") & "#"
                s = s & ws("lx") & "#"
                s = s & ws("ly") & "#"
                s = s & ws("lx1") & "#"
                s = s & ws("ly1") & "#"
                s = s & ws("h") & "#"
                s = s & ws("pile_shape") & "#"
                s = s & ws("pile_size") & "#"
                s = s & ws("is_x_section") & "#"
                s = s & ws("is_lap_at_bottom") & "#"
                s = s & ws("lap_lenght") & "#"
                s = s & ws("ht") & "#"
                s = s & ws("el") & "#"
                s = s & ws("is_have_beam_left") & "#"
                s = s & ws("is_have_beam_right") & "#"
                s = s & ws("is_have_beam_up") & "#"
                s = s & ws("is_have_beam_down") & "#"
                s = s & ws("beam_xl") & "#"
                s = s & ws("beam_bl") & "#"
                s = s & ws("beam_hl") & "#"
                s = s & ws("beam_xr") & "#"
                s = s & ws("beam_br") & "#"
                s = s & ws("beam_hr") & "#"
                s = s & ws("beam_xu") & "#"
                s = s & ws("beam_bu") & "#"
                s = s & ws("beam_hu") & "#"
                s = s & ws("beam_xd") & "#"
                s = s & ws("beam_bd") & "#"
                s = s & ws("beam_hd") & "#"
                s = s & ws("h_cocot") & "#"
                s = s & ws("slck_dai_mong") & "#"
                s = s & ws("tCaoDoNen") & "#"
                s = s & ws("tCaoDoTN")
                sw.WriteLine(s)
            Next

            ' Pile rows keep only the x and y coordinates.
            sw.WriteLine("TABLE*" & Data_Pile_Table.TableName)
            For Each ws As DataRow In Data_Pile_Table.Rows
                s = ws("x") & "#"
                s = s & ws("y")
                sw.WriteLine(s)
            Next

            sw.WriteLine("TABLE*" & Data_Rebar_Table.TableName)
            For Each ws As DataRow In Data_Rebar_Table.Rows
                s = ws("is_have_top_bar") & "#"

                s = s & ws("is_have_mid_bar") & "#"

                s = s & ws("is_have_typical_bar") & "#"

                s = s & ws("fxb") & "#"
                s = s & ws("axb") & "#"
                s = s & ws("shxb") & "#"

                s = s & ws("fyb") & "#"
                s = s & ws("ayb") & "#"
                s = s & ws("shyb") & "#"

                s = s & ws("fxt") & "#"
                s = s & ws("axt") & "#"
                s = s & ws("shxt") & "#"

                s = s & ws("fyt") & "#"
                s = s & ws("ayt") & "#"
                s = s & ws("shyt") & "#"

                s = s & ws("fm") & "#"
                s = s & ws("am") & "#"
                s = s & ws("shm") & "#"

                s = s & ws("ft") & "#"
                s = s & ws("at") & "#"
                s = s & ws("sht") & "#"

                s = s & ws("sht2") & "#"

                s = s & ws("sht3") & "#"

                s = s & ws("is_have_basement_floor") & "#"

                s = s & ws("bend_lenght") & "#"

                s = s & ws("basement_floor_thick") & "#"

                ' sht4 is the 27th field. The loader reads the last four rebar fields only when
                ' all 27 are present.
                s = s & ws("sht4")
                sw.WriteLine(s)
            Next

            sw.WriteLine("TABLE*" & Data_Column_Table.TableName)
            For Each ws As DataRow In Data_Column_Table.Rows
                s = ws("shape") & "#"
                s = s & ws("cx") & "#"
                s = s & ws("cy") & "#"
                s = s & ws("x") & "#"
                s = s & ws("y") & "#"
                s = s & ws("ncx") & "#"
                s = s & ws("ncy") & "#"
                s = s & ws("is_single") & "#"
                s = s & ws("f1") & "#"
                s = s & ws("sh1") & "#"
                s = s & ws("f2") & "#"
                s = s & ws("sh2") & "#"
                s = s & ws("f3") & "#"
                s = s & ws("a3") & "#"
                s = s & ws("sh3")
                sw.WriteLine(s)
            Next
        End Using
    End Sub
    ''' <summary>
    ''' Clears all four tables, then rebuilds them line by line. Open_Done is True only if the whole
    ''' file was read without an exception.
    ''' </summary>
    Public Sub File_Open_Ex(ByVal File_Name As String, ByRef Open_Done As Boolean)
        Try
            Dim s As String = ""
            Data_Pilecap_Table.Clear()
            Data_Pile_Table.Clear()
            Data_Column_Table.Clear()
            Data_Rebar_Table.Clear()
            ' The second argument lets the StreamReader detect the encoding from a byte order
            ' mark, such as the UTF-8 one the writer emits.
            Using sr As StreamReader = New StreamReader(File_Name, True)
                Dim str As String
                Dim t As String = ""

                Do
                    str = sr.ReadLine
                    ' Blank lines are skipped and do not change the current section.
                    If str = Nothing Or str = "" Then
                    ElseIf Left(str, Len("TABLE*")) = "TABLE*" Then
                        ' Stores the table name after the "TABLE*" prefix. Every following data
                        ' line goes to that table until the next header.
                        t = Mid(str, Len("TABLE*") + 1)
                    Else
                        ' Data lines before any header, or under an unknown table name, match no
                        ' Case and are dropped.
                        Dim a = str.Split("#")
                        Select Case t
                            Case Data_Pilecap_Table.TableName
                                Dim nr = Data_Pilecap_Table.NewRow()
                                ' A line with fewer than 32 fields throws IndexOutOfRangeException
                                ' here, which the Catch turns into Open_Done False. A text value
                                ' that a typed column cannot convert fails the same way.
                                nr("label") = a(0)
                                nr("so_canh") = a(1)
                                nr("phuong_ve") = a(2)
                                nr("phuong_chinh") = a(3)
                                nr("lx") = a(4)
                                nr("ly") = a(5)
                                nr("lx1") = a(6)
                                nr("ly1") = a(7)
                                nr("h") = a(8)
                                nr("pile_shape") = a(9)
                                nr("pile_size") = a(10)
                                nr("is_x_section") = a(11)
                                nr("is_lap_at_bottom") = a(12)
                                nr("lap_lenght") = a(13)
                                nr("ht") = a(14)
                                nr("el") = a(15)
                                nr("is_have_beam_left") = a(16)
                                nr("is_have_beam_right") = a(17)
                                nr("is_have_beam_up") = a(18)
                                nr("is_have_beam_down") = a(19)
                                nr("beam_xl") = a(20)
                                nr("beam_bl") = a(21)
                                nr("beam_hl") = a(22)
                                nr("beam_xr") = a(23)
                                nr("beam_br") = a(24)
                                nr("beam_hr") = a(25)
                                nr("beam_xu") = a(26)
                                nr("beam_bu") = a(27)
                                nr("beam_hu") = a(28)
                                nr("beam_xd") = a(29)
                                nr("beam_bd") = a(30)
                                nr("beam_hd") = a(31)
                                ' The four trailing pilecap fields are optional. A missing or
                                ' empty field gets the same value Default_Data uses; for example,
                                ' a 33-field line keeps a(32) and gets 1, -50 and -600 for the
                                ' rest.
                                nr("h_cocot") = If(a.Length > 32 AndAlso a(32) <> "", a(32), 1200)
                                nr("slck_dai_mong") = If(a.Length > 33 AndAlso a(33) <> "", a(33), 1)
                                nr("tCaoDoNen") = If(a.Length > 34 AndAlso a(34) <> "", a(34), -50D)
                                nr("tCaoDoTN") = If(a.Length > 35 AndAlso a(35) <> "", a(35), -600D)
                                Data_Pilecap_Table.Rows.Add(nr)
                            Case Data_Pile_Table.TableName
                                Dim nr = Data_Pile_Table.NewRow()
                                nr("x") = a(0)
                                nr("y") = a(1)
                                Data_Pile_Table.Rows.Add(nr)
                            Case Data_Rebar_Table.TableName
                                Dim nr = Data_Rebar_Table.NewRow()

                                nr("is_have_top_bar") = a(0)
                                nr("is_have_mid_bar") = a(1)
                                nr("is_have_typical_bar") = a(2)

                                nr("fxb") = a(3)
                                nr("axb") = a(4)
                                nr("shxb") = a(5)

                                nr("fyb") = a(6)
                                nr("ayb") = a(7)
                                nr("shyb") = a(8)

                                nr("fxt") = a(9)
                                nr("axt") = a(10)
                                nr("shxt") = a(11)

                                nr("fyt") = a(12)
                                nr("ayt") = a(13)
                                nr("shyt") = a(14)

                                nr("fm") = a(15)
                                nr("am") = a(16)
                                nr("shm") = a(17)

                                nr("ft") = a(18)
                                nr("at") = a(19)
                                nr("sht") = a(20)

                                nr("sht2") = a(21)

                                nr("sht3") = a(22)

                                ' All four optional rebar fields depend on the line having at
                                ' least 27 fields. For example, a 25-field line still gets False,
                                ' 0, 0 and 0, even though a(23) and a(24) exist.
                                nr("is_have_basement_floor") = If(a.Length >= 27 AndAlso a(23) <> "", a(23), False)

                                nr("bend_lenght") = If(a.Length >= 27 AndAlso a(24) <> "", a(24), 0)

                                nr("basement_floor_thick") = If(a.Length >= 27 AndAlso a(25) <> "", a(25), 0)

                                nr("sht4") = If(a.Length >= 27 AndAlso a(26) <> "", a(26), 0)


                                Data_Rebar_Table.Rows.Add(nr)
                            Case Data_Column_Table.TableName
                                Dim nr = Data_Column_Table.NewRow
                                nr("shape") = a(0)
                                nr("cx") = a(1)
                                nr("cy") = a(2)
                                nr("x") = a(3)
                                nr("y") = a(4)
                                nr("ncx") = a(5)
                                nr("ncy") = a(6)
                                nr("is_single") = a(7)
                                nr("f1") = a(8)
                                nr("sh1") = a(9)
                                nr("f2") = a(10)
                                nr("sh2") = a(11)
                                nr("f3") = a(12)
                                nr("a3") = a(13)
                                nr("sh3") = a(14)
                                Data_Column_Table.Rows.Add(nr)
                        End Select
                    End If
                Loop Until str Is Nothing
            End Using
            Open_Done = True
        Catch ex As Exception
            ' Any exception leaves the tables as far as they were filled. Callers handle this by
            ' loading Default_Data.
            Open_Done = False
        End Try
    End Sub
End Module
