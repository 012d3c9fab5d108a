''' <summary>
''' Keeps the shared SYS_Work_Log_LT settings record in step with the myPalette_LT form and with a
''' one-record random-access file in the add-in's Data folder. Work_Log_Save_LT copies the form's
''' boxes into the record and writes it. Work_Log_Load_LT reads the record back, falls back to
''' Default_Config when the file is missing or unreadable, then fills the form from the record.
''' Config_Width_Index has no box on the form, so it is carried only inside the saved record.
''' </summary>
Module molFileLT
    Public Sub Default_Config()
        With SYS_Work_Log_LT


            .is_Lanhto = True

            .Kichthuoc_B = 220
            .Kichthuoc_T = 60
            .Kichthuoc_L1 = 600
            .Config_Lke = 150

            .Config_PLWidth = 50

            .Config_Width_Index = "110^220^330^440"
            .Config_Plan_DScale = 50

        End With
    End Sub
    Public Sub Work_Log_Save_LT()

        With myPalette_LT

            SYS_Work_Log_LT.is_Lanhto = .radMelroNia.Checked

            SYS_Work_Log_LT.Kichthuoc_B = CDbl(.txtB.Text)
            SYS_Work_Log_LT.Kichthuoc_L1 = CDbl(.txtL1.Text)
            SYS_Work_Log_LT.Kichthuoc_T = CDbl(.txtT.Text)
            SYS_Work_Log_LT.Config_Lke = CDbl(.txtLk.Text)

            SYS_Work_Log_LT.Config_PLWidth = CDbl(.txtPLWidth.Text)

            SYS_Work_Log_LT.Config_Plan_DScale = CDbl(.txtPlan_DScale.Text)

        End With

        ' The old file is deleted before opening so the new single record replaces it; a
        ' non-numeric box makes CDbl throw above, before the file is touched.
        Dim strFile As String = Return_App_Path_LT() & "Data\Tem_lt.dwg"
        If System.IO.File.Exists(strFile) Then
            System.IO.File.Delete(strFile)
        End If
        Dim fNum As Integer = FreeFile() ' Get a unique file number
        FileOpen(fNum, strFile, OpenMode.Random, OpenAccess.Write, , Len(SYS_Work_Log_LT))

        FilePut(fNum, SYS_Work_Log_LT, 1)
        FileClose(fNum)

    End Sub
    Public Sub Work_Log_Load_LT()
        Dim strFile As String
        Dim fNum As Integer

        strFile = Return_App_Path_LT() & "Data\Tem_lt.dwg"
        If System.IO.File.Exists(strFile) Then
            fNum = FreeFile() ' Get a unique file number
            Try
                FileOpen(fNum, strFile, OpenMode.Random, OpenAccess.Read, , Len(SYS_Work_Log_LT))
                FileGet(fNum, SYS_Work_Log_LT, -1)

            Catch ex As Exception
                Default_Config()
            End Try
            FileClose(fNum)

        Else
            Default_Config()
        End If


        With myPalette_LT

            .txtB.Text = SYS_Work_Log_LT.Kichthuoc_B
            .txtL1.Text = SYS_Work_Log_LT.Kichthuoc_L1
            .txtT.Text = SYS_Work_Log_LT.Kichthuoc_T
            .txtLk.Text = SYS_Work_Log_LT.Config_Lke

            .txtPLWidth.Text = SYS_Work_Log_LT.Config_PLWidth

            .txtPlan_DScale.Text = SYS_Work_Log_LT.Config_Plan_DScale


            If SYS_Work_Log_LT.is_Lanhto Then
                .radMelroNia.Checked = True
            Else
                .radO_Vang.Checked = True
            End If

            ' An empty index is refilled here with only two widths, not the four that
            ' Default_Config sets.
            If SYS_Work_Log_LT.Config_Width_Index = "" Then SYS_Work_Log_LT.Config_Width_Index = "110^220"
        End With

    End Sub

End Module
