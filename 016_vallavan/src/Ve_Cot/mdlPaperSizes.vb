Imports System.IO

Namespace Ve_Cot
Module mdlPaperSizes
    ''' <summary>
    ''' Hàm kiểm tra file config page size đã tồn tại chưa, nếu chưa tồn tại thì ghi dữ liệu mặc định.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Config_Load_Page_Size()
        'jika file settingan sudah ada lalu terbaca dengan normal, maka dibaca, kalu tidak maka di buat ulang
        Dim ccd_conf As String = Return_App_Pathc()
        ' This is joined without a separator, so the application path must already end with one.
        Dim ccd_file As String = ccd_conf & "Data\ccd1.arx"

        If System.IO.File.Exists(ccd_file) Then
            'jika ada settingan yang normal, dibaca lalu break
            Dim fn As Integer = FreeFile()
            Try
                SYS_Config_Page_Num = 0

                ' These are fixed-length random-access records numbered from 1, so slot 0 of
                ' SYS_Config_Page_Size stays unused. The record length must match the one used in
                ' Config_Save_Page_Size.
                FileOpen(fn, ccd_file, OpenMode.Random, OpenAccess.Read, OpenShare.Default, Len(Data_Page_Size_List(0)))
                Do While Not EOF(fn)
                    SYS_Config_Page_Num += 1
                    ReDim Preserve SYS_Config_Page_Size(SYS_Config_Page_Num)
                    FileGet(fn, SYS_Config_Page_Size(SYS_Config_Page_Num), SYS_Config_Page_Num)
                Loop
                FileClose(fn)

            Catch ex As Exception
                FileClose(fn)
                ' A file that cannot be read is removed.
                File.Delete(ccd_file)
            End Try

            ' A file with no records falls through to the defaults.
            If SYS_Config_Page_Num = 0 Then GoTo KhoiTaoPage
            Exit Sub

        Else
        End If

KhoiTaoPage:

        SYS_Config_Page_Num = 4
        ' ReDim without Preserve throws away anything partly read. Slots 1 to 4 are filled and
        ' slot 0 stays unused.
        ReDim SYS_Config_Page_Size(SYS_Config_Page_Num)
        SYS_Config_Page_Size(1) = New PAGE_SIZE_INFO("A1", 18340, 14030)
        SYS_Config_Page_Size(2) = New PAGE_SIZE_INFO("A2", 12970, 9920)
        SYS_Config_Page_Size(3) = New PAGE_SIZE_INFO("A3", 10500, 7425)
        SYS_Config_Page_Size(4) = New PAGE_SIZE_INFO("A4", 7425, 5250)

    End Sub

    ''' <summary>
    ''' Hàm lưu dữ liệu các page size.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Config_Save_Page_Size()
        Dim ccd_conf As String = Return_App_Pathc()
        Dim ccd_file As String = ccd_conf & "Data\ccd1.arx"
        Dim ccd_tPS As Integer

        ' Random mode writes in place. Deleting first keeps a shorter list from leaving old
        ' records at the end of the file.
        If System.IO.File.Exists(ccd_file) Then
            File.Delete(ccd_file)
        End If

        ccd_tPS = FreeFile()
        FileOpen(ccd_tPS, ccd_file, OpenMode.Random, OpenAccess.Write, OpenShare.Default, Len(New PAGE_SIZE_INFO()))

        ' Records are written 1 to SYS_Config_Page_Num, the same numbering the loader reads.
        For j As Integer = 1 To SYS_Config_Page_Num
            FilePut(ccd_tPS, SYS_Config_Page_Size(j), j)
        Next
        FileClose(ccd_tPS)

    End Sub


End Module
End Namespace
