' Loads and saves the list of page sizes held in the shared mdl6 arrays, using a fixed-length
' random-access file named ccd1.arx in the application folder. Loading fills SYS_Config_Page_Size
' from index 1 and sets SYS_Config_Page_Num. It falls back to four built-in entries when the file
' is missing, unreadable or empty. Saving writes the records back in the same layout that the load
' expects.
Namespace Ve_Cot
Module mdlPaperSizes

    Public Sub Config_Load_Page_Size()
        Dim mainPath As String = mdl4.Return_App_Pathc()


        Dim mFileName1 As String = mainPath & "ccd1.arx"
        If IO.File.Exists(mFileName1) Then
            Dim mFileNum As Integer
            mFileNum = FreeFile()
            Try
                mdl6.SYS_Config_Page_Num = 0

                ' The record length comes from an empty PAGE_SIZE_INFO, which is the same length
                ' the save routine uses, so records line up between the two.
                FileOpen(mFileNum, mFileName1, OpenMode.Random, OpenAccess.Read, , Len(New mdl5.PAGE_SIZE_INFO))
                Do While Not EOF(mFileNum)
                    mdl6.SYS_Config_Page_Num += 1
                    ReDim Preserve mdl6.SYS_Config_Page_Size(mdl6.SYS_Config_Page_Num)
                    FileGet(mFileNum, mdl6.SYS_Config_Page_Size(mdl6.SYS_Config_Page_Num))
                Loop
                FileClose(mFileNum)
            Catch ex As Exception
                FileClose(mFileNum)
                ' A file that fails to read is deleted before the code falls back to the defaults.
                IO.File.Delete(mFileName1)
                GoTo AAA
            End Try

            ' An empty file also falls back to the defaults.
            If mdl6.SYS_Config_Page_Num = 0 Then GoTo AAA

            Exit Sub

        End If

AAA:
        '------------------------
        mdl6.SYS_Config_Page_Num = 4
        ReDim mdl6.SYS_Config_Page_Size(mdl6.SYS_Config_Page_Num)

        mdl6.SYS_Config_Page_Size(1) = New mdl5.PAGE_SIZE_INFO("A1", 18340, 14030)
        mdl6.SYS_Config_Page_Size(2) = New mdl5.PAGE_SIZE_INFO("A2", 12970, 9920)
        mdl6.SYS_Config_Page_Size(3) = New mdl5.PAGE_SIZE_INFO("A3", 10500, 7425)
        mdl6.SYS_Config_Page_Size(4) = New mdl5.PAGE_SIZE_INFO("A4", 7425, 5250)

    End Sub

    Public Sub Config_Save_Page_Size()
        Dim mainPath As String = mdl4.Return_App_Pathc()

        '---------------------
        Dim mFileName1 As String = mainPath & "ccd1.arx"
        ' The file is deleted first so that no old records remain past the new count.
        If IO.File.Exists(mFileName1) Then IO.File.Delete(mFileName1)
        Dim mFileNum As Integer
        mFileNum = FreeFile()

        FileOpen(mFileNum, mFileName1, OpenMode.Random, OpenAccess.Write, , Len(New mdl5.PAGE_SIZE_INFO))
        For i = 1 To mdl6.SYS_Config_Page_Num
            ' Each record goes to its own position, 1 through SYS_Config_Page_Num, matching the
            ' 1-based array.
            FilePut(mFileNum, mdl6.SYS_Config_Page_Size(i), i)
        Next
        FileClose(mFileNum)


    End Sub

End Module
End Namespace
