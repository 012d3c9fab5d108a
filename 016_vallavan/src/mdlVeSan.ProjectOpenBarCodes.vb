' Loads a saved slab-steel project, manages unique six-letter codes kept in a data file beside the
' add-in, and provides palette, rounding and plane-geometry helpers. Project_Open_Ex_SAN reads one
' header record from the chosen file into SYS_Section_Work_Log, then fills the axis, border, span
' and support arrays from four sibling files. The support read depends on the span count found
' just before it, so the span file must be read first. CREATE_NEW_OBJECT_CODE chains the code
' helpers: CREATE_RANDOM_CODE, then Return_Bar_Code_List, then a Check_Bar_Code_Free retry loop,
' then Save_Bar_Code_List. Work_Log_Save copies palette inputs into SYS_Work_Log and writes it as
' a single record.
Option Explicit On
Imports System.Math
Imports System.Windows.Forms
Imports System.IO

Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry


Imports Autodesk.AutoCAD.EditorInput

Imports vallavan.Mat_Bang_Dam


Partial Module mdlVeSan

    ''' <summary>
    ''' Returns its outcome through Open_Done rather than raising. True only if all five files were
    ''' read. On any exception the message is shown and Open_Done is set to False, but whatever
    ''' arrays were already filled stay filled.
    ''' </summary>
    Public Sub Project_Open_Ex_SAN(ByVal File_Name As String, ByRef Open_Done As Boolean)

        Dim Path As String = IO.Path.GetDirectoryName(File_Name)
        Dim FileName As String = IO.Path.GetFileNameWithoutExtension(File_Name)

        'sua ngay 14/12/2009
        If Not Path.Right(1) = "\" Then Path = Path & "\"

        ' The four data files share the project's folder and base name, with a digit suffix. For
        ' example, Slab.dat in a folder gives Slab1.arx through Slab4.arx in that same folder.
        Dim Axis_File_Name As String = Path & FileName & "1" & ".arx"
        Dim Border_File_Name As String = Path & FileName & "2" & ".arx"
        Dim Span_File_Name As String = Path & FileName & "3" & ".arx"
        Dim Support_File_Name As String = Path & FileName & "4" & ".arx"

        ' A single file number is reused for each file in turn. A fresh FreeFile is taken after
        ' every close, so the Catch block can always close whichever file was open when the error
        ' occurred.
        Dim Read_Num As Integer
        Read_Num = FreeFile()

        Try
            'Mở file lưu thông số "Bố Trí Thép Sàn"
            FileOpen(Read_Num, File_Name, Microsoft.VisualBasic.OpenMode.Random, OpenAccess.Read, OpenShare.Default, Len(SYS_Section_Work_Log))
            'Trong file chỉ có một record nên ghi record thứ 1
            FileGet(Read_Num, SYS_Section_Work_Log, -1)
            FileClose(Read_Num)

            Read_Num = FreeFile()

            'Mở file lưu thông số "File trục"
            Data_Section_Axis_Num = 0
            'Bảng tin đọc vô chỉ để so sánh kiểu dữ liệu thôi
            ReDim Data_Section_Axis_List(0)
            'Mở file, chỉ đọc
            FileOpen(Read_Num, Axis_File_Name, Microsoft.VisualBasic.OpenMode.Random, OpenAccess.Read, OpenShare.Default, Len(Data_Section_Axis_List(0)))
            ' Element 0 exists only so Len can size the records. Records go into slots 1 to
            ' Data_Section_Axis_Num, so an empty file leaves the count at 0 with just the
            ' placeholder. Record number -1 reads the next record in sequence.
            While Not EOF(Read_Num)
                Data_Section_Axis_Num = Data_Section_Axis_Num + 1
                ReDim Preserve Data_Section_Axis_List(Data_Section_Axis_Num)
                FileGet(Read_Num, Data_Section_Axis_List(Data_Section_Axis_Num), -1)
            End While
            FileClose(Read_Num)


            Read_Num = FreeFile()
            'Mở File lưu thông số "biên"
            Data_Section_Border_Num = 0
            'Bảng tin đọc vô chỉ để so sánh kiểu dữ liệu thôi
            ReDim Data_Section_Border_List(0)
            'Mở file, chỉ đọc
            FileOpen(Read_Num, Border_File_Name, Microsoft.VisualBasic.OpenMode.Random, OpenAccess.Read, OpenShare.Default, Len(Data_Section_Border_List(0)))
            ' Uses the same layout as the axis list: slot 0 is a placeholder, and border records
            ' occupy slots 1 to Data_Section_Border_Num.
            While Not EOF(Read_Num)
                Data_Section_Border_Num = Data_Section_Border_Num + 1
                ReDim Preserve Data_Section_Border_List(Data_Section_Border_Num)
                FileGet(Read_Num, Data_Section_Border_List(Data_Section_Border_Num), -1)
            End While
            FileClose(Read_Num)

            Read_Num = FreeFile()
            'Mở file lưu thông số "span"
            Data_Section_Span_Num = 0
            'Bảng tin đọc vô chỉ để so sánh kiểu dữ liệu thôi
            ReDim Data_Section_Span_List(0)
            'Mở file, chỉ đọc
            FileOpen(Read_Num, Span_File_Name, Microsoft.VisualBasic.OpenMode.Random, OpenAccess.Read, OpenShare.Default, Len(Data_Section_Span_List(0)))
            ' Data_Section_Span_Num set here also sizes the support list read next.
            While Not EOF(Read_Num)
                Data_Section_Span_Num = Data_Section_Span_Num + 1
                ReDim Preserve Data_Section_Span_List(Data_Section_Span_Num)
                FileGet(Read_Num, Data_Section_Span_List(Data_Section_Span_Num), -1)
            End While
            FileClose(Read_Num)

            'Mở file lưu thông số support
            Read_Num = FreeFile()
            'Gán số chỗ chứa bằng số Data_Section_Span_Num
            ReDim Preserve Data_Section_Support_List(Data_Section_Span_Num)
            'Mở file, mở chế độ chỉ đọc, mỗi record theo kiểu dữ liệu 
            FileOpen(Read_Num, Support_File_Name, Microsoft.VisualBasic.OpenMode.Random, OpenAccess.Read, OpenShare.Default, Len(Data_Section_Support_List(0)))

            ' Reads from index 0, so Data_Section_Span_Num + 1 support records are expected. For
            ' example, a span file with 3 records leads to 4 reads into slots 0 to 3.
            For i As Integer = 0 To Data_Section_Span_Num
                FileGet(Read_Num, Data_Section_Support_List(i), -1) 'ghi mẩu tin vào biến Data_Section_Support_List(i)
            Next
            FileClose(Read_Num)

            Open_Done = True
        Catch ex As System.Exception
            MsgBox(ex.Message)
            FileClose(Read_Num)
            Open_Done = False
        End Try

    End Sub

    ''' <summary>
    ''' Returns the folder of the running assembly, always ending in a backslash, so callers can
    ''' append relative paths such as Data\csd3.arx directly.
    ''' </summary>
    Public Function Return_App_Path_SAN() As String
        Dim ss As String
        ss = System.Reflection.Assembly.GetExecutingAssembly().Location
        ss = System.IO.Path.GetDirectoryName(ss)
        If Not ss.Right(1) = CStr("\") Then
            ss = ss & "\"
        End If
        Return ss
    End Function

    ''' <summary>
    ''' Returns the system temp folder, with a trailing backslash guaranteed in the same way.
    ''' </summary>
    Public Function Return_Temp_Path() As String
        Dim ss As String = System.IO.Path.GetTempPath
        If Not ss.Right(1) = CStr("\") Then
            ss = ss & "\"
        End If
        Return ss
    End Function

    ''' <summary>
    ''' Maps a displayed steel-type name to its numeric id. A name matching none of the cases falls
    ''' through to Return Nothing, which yields 0 for an Integer.
    ''' </summary>
    Public Function Return_Bar_Type_by_Name(ByVal tName As String) As Integer

        Select Case tName
            Case SYS_TEXT_STEEL_TYPE_01_THEP_DUOI_MOC
                Return 1
            Case SYS_TEXT_STEEL_TYPE_02_THEP_DUOI_THANG_LOAI_1
                Return 2
            Case SYS_TEXT_STEEL_TYPE_06_THEP_TREN_MU_LOAI_1
                Return 6
            Case SYS_TEXT_STEEL_TYPE_07_THEP_TREN_MU_LOAI_2
                Return 7
            Case SYS_TEXT_STEEL_TYPE_08_THEP_TREN_MU_LOAI_3
                Return 8
            Case SYS_TEXT_STEEL_TYPE_09_THEP_TREN_THANG
                Return 9
            Case SYS_TEXT_STEEL_TYPE_101_THEP_GIA_CHO_THEP_MU
                Return SYS_ID_STEEL_TYPE_101_THEP_GIA_CHO_THEP_MU
        End Select

        Return Nothing

    End Function

    ''' <summary>
    ''' Returns the file name of the database behind the active AutoCAD document.
    ''' </summary>
    Public Function Return_DWG_File_Path() As String
        Dim dwgDoc As Document
        dwgDoc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Return dwgDoc.Database.Filename
    End Function

    ''' <summary>
    ''' Produces a six-character code that is not already in Data\csd2.arx under the assembly
    ''' folder, and records it there.
    ''' </summary>
    Public Function CREATE_NEW_OBJECT_CODE() As String
        Dim ss As String

        Dim ss1 As String
        ss1 = System.Reflection.Assembly.GetExecutingAssembly().Location
        ss = System.IO.Directory.GetParent(ss1).ToString
        If Not ss.Right(1) = "\" Then
            ss = ss & "\"
        End If

        ss = ss & "Data\csd2.arx"    'luu tru cac ma hien co

        If System.IO.File.Exists(ss) = True Then
            'ss da co ma duoc tao tu truoc
            Try

                'tao code moi
                Dim tCode As DATA_BAR_CODE_INFO
                ' Regenerates until the code is absent from the stored list, then appends it and
                ' rewrites the whole file.
                tCode = CREATE_RANDOM_CODE()

                Dim tArr As New ArrayList

                'doc ds cac ma da co tu file DATA
                Call Return_Bar_Code_List(ss, tArr)

                'kiem tra xem code moi nay da ton tai hay chua
                Do While Check_Bar_Code_Free(tCode, tArr) = False
                    'neu ma moi bi trung thi tao ra ma khac de kiem tra
                    tCode = CREATE_RANDOM_CODE()
                Loop

                'bo code nay vao ds
                tArr.Add(tCode)

                'luu ds nay lai
                Call Save_Bar_Code_List(ss, tArr)

                Return tCode.A_CODE

            Catch ex As System.Exception

            End Try

        End If

        ' Reached when csd2.arx does not exist, or when anything in the Try above throws. In
        ' either case the file is rewritten holding only this one new code.
        Dim tCode1 As DATA_BAR_CODE_INFO
        tCode1 = CREATE_RANDOM_CODE()

        Dim tArr1 As New ArrayList
        tArr1.Add(tCode1)

        'luu ds nay lai
        Call Save_Bar_Code_List(ss, tArr1)

        Return tCode1.A_CODE
    End Function

    ''' <summary>
    ''' Builds the code one character at a time. Each of the six positions keeps drawing random
    ''' numbers until one is accepted.
    ''' </summary>
    Public Function CREATE_RANDOM_CODE() As DATA_BAR_CODE_INFO
        Dim tCode As DATA_BAR_CODE_INFO
        Dim ss As String = ""
        For j As Integer = 1 To 6
            Dim tHL As Boolean = False

            Do While tHL = False

                Dim tStr As String = Str(Rnd())
                ' The last two characters of the text form of Rnd() become a two-digit number from
                ' 0 to 99. For example, " .7055475" gives 75.
                Dim tInt As Integer = CInt(tStr.Right(2))

                ' Accepts only values from 65 up to SYS_TK_ROW_HEIGHT. Anything else, including
                ' all values below 65, is redrawn, and an accepted value is turned into its
                ' character with Chr.
                If (tInt >= 65) And (tInt <= SYS_TK_ROW_HEIGHT) Or (tInt >= 65) And (tInt <= SYS_TK_ROW_HEIGHT) Then

                    ss = ss & Chr(tInt)

                    tHL = True

                Else
                    tHL = False
                End If

            Loop

        Next

        tCode.A_CODE = ss
        Return tCode

    End Function

    ''' <summary>
    ''' Appends each stored record to Code_Array without clearing it first. The caller must pass an
    ''' empty list to get only the file's contents.
    ''' </summary>
    Public Sub Return_Bar_Code_List(ByVal tFileName As String, ByRef Code_Array As ArrayList)
        Dim Read_Num As Integer = FreeFile()

        Dim tCode As New DATA_BAR_CODE_INFO
        tCode.A_CODE = "ABCDEF"

        Dim mRecLen As Integer
        ' The record length is measured from a sample whose code is six characters long, matching
        ' what CREATE_RANDOM_CODE produces. Save_Bar_Code_List sizes its records the same way, so
        ' both sides agree on the layout.
        mRecLen = Len(tCode)

        FileOpen(Read_Num, tFileName, Microsoft.VisualBasic.OpenMode.Random, OpenAccess.Read, OpenShare.Default, mRecLen)
        Do While Not EOF(Read_Num)

            FileGet(Read_Num, tCode, -1)
            Code_Array.Add(tCode)
        Loop

        FileClose(Read_Num)

    End Sub

    ''' <summary>
    ''' Replaces the file completely. The old file is deleted first, so the codes written are
    ''' exactly those in Code_Array, in list order.
    ''' </summary>
    Public Sub Save_Bar_Code_List(ByVal tFileName As String, ByVal Code_Array As ArrayList)

        Dim Wrire_Num As Integer = FreeFile
        Dim tCode As New DATA_BAR_CODE_INFO
        tCode.A_CODE = "ABCDEF"

        If IO.File.Exists(tFileName) = True Then
            IO.File.Delete(tFileName)
        End If

        FileOpen(Wrire_Num, tFileName, Microsoft.VisualBasic.OpenMode.Random, OpenAccess.Write, OpenShare.Default, Len(tCode))

        For i As Integer = 1 To Code_Array.Count
            tCode = CType(Code_Array.Item(i - 1), DATA_BAR_CODE_INFO)
            ' Record numbers in random files start at 1, while the list index starts at 0, hence
            ' the i - 1.
            FilePut(Wrire_Num, tCode, i)
        Next

        FileClose(Wrire_Num)

    End Sub

    ''' <summary>
    ''' Performs a linear, case-sensitive comparison of A_CODE. An empty list always returns True.
    ''' </summary>
    Public Function Check_Bar_Code_Free(ByVal tCode As DATA_BAR_CODE_INFO, ByVal Code_Array As ArrayList) As Boolean

        For i As Integer = 0 To Code_Array.Count - 1
            Dim tCode1 As DATA_BAR_CODE_INFO
            tCode1 = CType(Code_Array.Item(i), DATA_BAR_CODE_INFO)

            If tCode.A_CODE = tCode1.A_CODE Then
                'ma nay da ton tai
                Return False
            End If
        Next

        Return True

    End Function

    ''' <summary>
    ''' Shows the picture for SYS_BAR_TYPE on the palette. Types 5 to 8 also show the L, L1 and L3
    ''' labels and the L1 and L3 boxes, while types 1 to 4 and 9 hide them. Any other value leaves
    ''' the palette as it was.
    ''' </summary>
    Public Sub Set_Pic_Bar_Type()

        Dim tF As ctrMain
        tF = myPalette


        Select Case SYS_BAR_TYPE
            Case 1
                tF.picBarType.Image = My.Resources.Thep_Duoi_Moc
                tF.txtL1.Visible = False
                tF.txtL3.Visible = False

                tF.lblL.Visible = False
                tF.lblL1.Visible = False
                tF.lblL3.Visible = False
            Case 2
                tF.picBarType.Image = My.Resources.thep_duoi_thang
                tF.txtL1.Visible = False
                tF.txtL3.Visible = False

                tF.lblL.Visible = False
                tF.lblL1.Visible = False
                tF.lblL3.Visible = False
            Case 3
                tF.picBarType.Image = My.Resources.Thep_Duoi_Thang_Loai_2
                tF.txtL1.Visible = False
                tF.txtL3.Visible = False

                tF.lblL.Visible = False
                tF.lblL1.Visible = False
                tF.lblL3.Visible = False
            Case 4
                tF.picBarType.Image = My.Resources.Thep_Duoi_Thang_Loai_3
                tF.txtL1.Visible = False
                tF.txtL3.Visible = False

                tF.lblL.Visible = False
                tF.lblL1.Visible = False
                tF.lblL3.Visible = False
            Case 5
                tF.picBarType.Image = My.Resources.Thep_Duoi_Mu
                tF.txtL1.Visible = True
                tF.txtL3.Visible = True

                tF.lblL.Visible = True
                tF.lblL1.Visible = True
                tF.lblL3.Visible = True
            Case 6
                tF.picBarType.Image = My.Resources.Thep_Tren_Mu_Loai_1
                tF.txtL1.Visible = True
                tF.txtL3.Visible = True

                tF.lblL.Visible = True
                tF.lblL1.Visible = True
                tF.lblL3.Visible = True
            Case 7
                tF.picBarType.Image = My.Resources.thep_tren_bien
                tF.txtL1.Visible = True
                tF.txtL3.Visible = True

                tF.lblL.Visible = True
                tF.lblL1.Visible = True
                tF.lblL3.Visible = True
            Case 8
                tF.picBarType.Image = My.Resources.Thep_Tren_Mu_Loai_3
                tF.txtL1.Visible = True
                tF.txtL3.Visible = True

                tF.lblL.Visible = True
                tF.lblL1.Visible = True
                tF.lblL3.Visible = True
            Case 9
                tF.picBarType.Image = My.Resources.Thep_Tren_Thang
                tF.txtL1.Visible = False
                tF.txtL3.Visible = False

                tF.lblL.Visible = False
                tF.lblL1.Visible = False
                tF.lblL3.Visible = False
        End Select

        tF = Nothing

    End Sub

    ''' <summary>
    ''' Rounds to the nearest multiple of 50. Math.Round uses banker's rounding on exact halves: 130
    ''' gives 150, 125 gives 100 (2.5 goes to 2), and 175 gives 200 (3.5 goes to 4).
    ''' </summary>
    Public Function Round_50_SAN(ByVal A As Integer) As Integer
        Dim A1 As Double
        A1 = Round(A / 50, 0)

        'Trả ra giá trị làm tròn
        Round_50_SAN = A1 * 50
    End Function

    ''' <summary>
    ''' Swaps the two ByRef arguments through a temporary variable.
    ''' </summary>
    Public Sub Trao_Doi_Gia_Tri_SAN(ByRef A_1 As Object, ByRef A_2 As Object)
        Dim b_1 As Object
        b_1 = A_1
        A_1 = A_2
        A_2 = b_1
    End Sub

    Public Function Khoang_Cach_Hai_Diem_by_Point(ByVal PT1 As Point3d, ByVal PT2 As Point3d) As Double
        'tinh khoang cach giua hai diem
        Dim tReturn As Double
        ' Measures distance in the XY plane only, ignoring Z. For example, points (0,0) and (3,4)
        ' give 5.
        tReturn = Pow(Pow(PT1.X - PT2.X, 2) + Pow(PT1.Y - PT2.Y, 2), 0.5)

        Return tReturn
    End Function

    Public Function Goc_Doan_Thang_by_Point(ByVal PT1 As Point3d, ByVal PT2 As Point3d) As Double
        Dim tReturn As Double
        ' Returns the direction from PT1 to PT2 in radians, from -π to π. For example, (0,0) to
        ' (0,1) gives π/2.
        tReturn = Atan2(PT2.Y - PT1.Y, PT2.X - PT1.X)

        Return tReturn
    End Function

    Public Sub Work_Log_Save()

        Dim tF As ctrMain
        tF = myPalette

        ' These conversions sit outside the Try block. Empty or non-numeric text makes CInt throw,
        ' and that error reaches the caller before anything is written.
        SYS_Work_Log.A_Draw_Scale_SAN = CInt(tF.txtTyLeBanVe.Text)
        ' Val reads the leading number, so text like "12mm" becomes 12 instead of raising an
        ' error.
        SYS_Work_Log.B_FI = CInt(Val(tF.txtBar_Fi.Text))
        SYS_Work_Log.C_A = CInt(tF.txtBar_A.Text)
        SYS_Work_Log.D_BarType = SYS_BAR_TYPE
        'neu la loai thep mu thi them gia tri L1
        SYS_Work_Log.E_L1 = CInt(tF.txtL1.Text)
        SYS_Work_Log.F_L3 = CInt(tF.txtL3.Text)
        'luu phuong thep

        If tF.optPhuongX.Checked = True Then
            ' If no direction option is checked, G_PHUONG keeps its previous value.
            SYS_Work_Log.G_PHUONG = 1
        End If

        If tF.optPhuongY.Checked = True Then
            SYS_Work_Log.G_PHUONG = 2
        End If

        If tF.optPhuongKhac.Checked = True Then
            SYS_Work_Log.G_PHUONG = 3
        End If

        tF = Nothing

        'xóa nội dung cu đi
        Try
            Dim ss As String
            ' The log file is deleted and rewritten as one record. The Catch handles only AutoCAD
            ' runtime exceptions, so file I/O errors still propagate to the caller.
            ss = Return_App_Path_SAN() & "Data\csd3.arx"
            If System.IO.File.Exists(ss) = True Then
                System.IO.File.Delete(ss)
            End If

            Dim Read_Num As Integer = FreeFile()
            'ghi noi dung vào file
            FileOpen(Read_Num, ss, Microsoft.VisualBasic.OpenMode.Random, OpenAccess.Write, OpenShare.Default, Len(SYS_Work_Log))
            FilePut(Read_Num, SYS_Work_Log, 1)
            FileClose(Read_Num)

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try


    End Sub





End Module
