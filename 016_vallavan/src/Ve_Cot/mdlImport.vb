' Loads a concrete column design project into shared module-level arrays. Project_Openc settles
' which project file to use, taking it from the held path, the registry setting or a file dialog,
' and hands it to an opening routine that reports success through a ByRef flag. Project_Openc_Ex
' derives a data folder from the project path and reads five random-access record files in a fixed
' order: stories, story groups, columns, then per-column properties and stirrups. The counts set
' by the first three reads size the arrays and bound the loops of the last two, so that order must
' be kept.
Imports System.Runtime.InteropServices
Imports System.Runtime.InteropServices.Marshal

Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Colors

Imports acadApp = Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports Microsoft.Office.Interop
Imports System.Windows.Forms

Namespace Ve_Cot
    Module mdlImport
        Public Sub Project_Openc(ByRef Open_Done As Boolean, Optional ReOpen As Boolean = False)
            ' Falls back to the saved registry value, defaulting to D:\\, when no project path is
            ' held or the held file no longer exists.
            If SYS_FILE_PROJECT Is Nothing OrElse IO.File.Exists(SYS_FILE_PROJECT) = False Then
                SYS_FILE_PROJECT = Regs.Get("ObveRia\NT\SELROTEC", "SYS_FILE_PROJECT", "D:\\", Nothing)
            End If

            ' The dialog is skipped only when ReOpen is set and the path exists; if ReOpen is set
            ' but the file is missing, the user is still asked to pick a file.
            If ReOpen = True AndAlso IO.File.Exists(SYS_FILE_PROJECT) = True Then
                Open_Done = Project_Open_Ex(SYS_FILE_PROJECT)

                If Open_Done = False Then
                    MsgBox("Đọc file không thành công!", MsgBoxStyle.Information, "Thông báo!")
                Else
                End If

            Else
                Dim Open_File_Dialog As New OpenFileDialog
                With Open_File_Dialog
                    .RestoreDirectory = True
                    .Filter = "Concrete Column Design File (*.ccd)|*.ccd"

                    ' Cancelling returns without touching Open_Done or SYS_FILE_PROJECT, so the
                    ' caller keeps whatever values it already had.
                    If Open_File_Dialog.ShowDialog = DialogResult.Cancel Then Exit Sub

                    ' The chosen path is stored before opening, so it stays remembered even when
                    ' reading then fails.
                    SYS_FILE_PROJECT = .FileName

                    Open_Done = molOpen.Project_Open_Ex(SYS_FILE_PROJECT)

                    If Open_Done = False Then
                        MsgBox("Đọc file không thành công!", MsgBoxStyle.Information, "Thông báo!")
                    Else
                    End If
                End With
            End If
        End Sub

        ''' <summary>
        ''' Returns the project path without its extension, for example C:\Jobs\tower.ccd gives
        ''' C:\Jobs\tower; the backslash check avoids a doubled separator when the file sits in a
        ''' drive root, where GetDirectoryName already returns C:\.
        ''' </summary>
        Public Function Return_Project_Data_Folder_Namec(ByVal File_Name As String) As String
            Dim Output As String = ""
            Dim tPath As String = System.IO.Path.GetDirectoryName(File_Name)
            If Right(tPath, 1) <> "\" Then tPath &= "\"

            Output = tPath & System.IO.Path.GetFileNameWithoutExtension(File_Name)

            Return Output
        End Function

        Public Sub Project_Openc_Ex(ByVal tFile_Name As String, ByRef Open_Done As Boolean)
            Dim tFolder As String = Return_Project_Data_Folder_Namec(tFile_Name)
            ' The folder is created if absent, so a new project gets an empty data folder and the
            ' reads below find no files and clear Open_Done.
            If System.IO.Directory.Exists(tFolder) = False Then System.IO.Directory.CreateDirectory(tFolder)
            Dim tStruct_Folder As String = tFolder & "\"

            Dim tFile_Names, tFile_Name_3, tFile_Name_4, tFile_Name_5 As String
            tFile_Names = tStruct_Folder & "tha.ccd"

            tFile_Name_3 = tStruct_Folder & "hai.ccd"
            tFile_Name_4 = tStruct_Folder & "vie.ccd"
            tFile_Name_5 = tStruct_Folder & "nhi.ccd"

            Dim tFile_No As Integer

            ' Starts as success; each section below that throws clears it, but the later sections
            ' still run, so one bad file does not stop the others from loading.
            Open_Done = True

            '------------------------------------------------------------------------------------------------------------------------------------

            tFile_No = FreeFile()
            Try
                Data_Story_Num = 0
                ' Story records come from the project file passed in, not from the data folder;
                ' the record length is taken from element 0, and position -1 reads the next record
                ' in turn.
                FileOpen(tFile_No, tFile_Name, Microsoft.VisualBasic.OpenMode.Random, OpenAccess.Read, , Len(Data_Story_List(0)))
                ' Lists are 1-based with slot 0 unused: each record grows the array by one, so a
                ' file of three records leaves Data_Story_Num at 3 and fills slots 1 to 3.
                Do Until EOF(tFile_No)
                    Data_Story_Num += 1
                    ReDim Preserve Data_Story_List(Data_Story_Num)
                    FileGet(tFile_No, Data_Story_List(Data_Story_Num), -1)
                Loop
                FileClose(tFile_No)

            Catch ex As Exception
                ' On any error the handle is closed and the load marked as failed; the array keeps
                ' the records read before the error.
                Call FileClose(tFile_No)
                Open_Done = False
            End Try

            '------------------------------------------------------------------------------------------------------------------------------------
            Try
                tFile_No = FreeFile()
                Data_Story_Group_Num = 0
                ' Story groups are read from tha.ccd in the same way; their count, not the story
                ' count, bounds the inner loops of the property and stirrup reads.
                FileOpen(tFile_No, tFile_Names, Microsoft.VisualBasic.OpenMode.Random, OpenAccess.Read, , Len(Data_Story_Group_List(0)))
                Do Until EOF(tFile_No)
                    Data_Story_Group_Num += 1
                    ReDim Preserve Data_Story_Group_List(Data_Story_Group_Num)
                    FileGet(tFile_No, Data_Story_Group_List(Data_Story_Group_Num), -1)
                Loop
                FileClose(tFile_No)

            Catch ex As Exception
                Call FileClose(tFile_No)
                Open_Done = False
            End Try
            '------------------------------------------------------------------------------------------------------------------------------------
            Try
                tFile_No = FreeFile()
                Data_Column_Num = 0
                ' Columns come from hai.ccd; Data_Column_Num sets the outer loop of both reads
                ' that follow.
                FileOpen(tFile_No, tFile_Name_3, Microsoft.VisualBasic.OpenMode.Random, OpenAccess.Read, , Len(Data_Column_List(0)))
                Do Until EOF(tFile_No)
                    Data_Column_Num += 1
                    ReDim Preserve Data_Column_List(Data_Column_Num)
                    FileGet(tFile_No, Data_Column_List(Data_Column_Num), -1)
                Loop
                FileClose(tFile_No)

            Catch ex As Exception
                Call FileClose(tFile_No)
                Open_Done = False
            End Try
            '------------------------------------------------------------------------------------------------------------------------------------
            Try
                tFile_No = FreeFile()

                ' ReDim without Preserve discards the properties of any earlier load before
                ' reading.
                ReDim Data_Column_Properties_List(Data_Column_Num, Data_Story_Num)
                FileOpen(tFile_No, tFile_Name_4, Microsoft.VisualBasic.OpenMode.Random, OpenAccess.Read, , Len(Data_Column_Properties_List(0, 0)))
                Dim Column_Index As Integer
                Dim Story_Group_Index As Integer
                ' vie.ccd holds no count of its own: records are read column by column, one per
                ' story group, so the file must have been written in that same order.
                For Column_Index = 1 To Data_Column_Num
                    For Story_Group_Index = 1 To Data_Story_Group_Num
                        FileGet(tFile_No, Data_Column_Properties_List(Column_Index, Story_Group_Index), -1)
                    Next Story_Group_Index
                Next Column_Index
                ' Called without a file number, FileClose closes every file opened through
                ' FileOpen, this one included.
                FileClose()

            Catch ex As Exception
                Call FileClose(tFile_No)
                Open_Done = False
            End Try

            '------------------------------------------------------------------------------------------------------------------------------------
            Try
                tFile_No = FreeFile()
                ' Both stirrup arrays are cleared and sized for Stirrup_Max_Num entries per column
                ' and story.
                ReDim Data_Column_Stirrup_X_List(Data_Column_Num, Data_Story_Num, Stirrup_Max_Num)
                ReDim Data_Column_Stirrup_Y_List(Data_Column_Num, Data_Story_Num, Stirrup_Max_Num)
                FileOpen(tFile_No, tFile_Name_5, Microsoft.VisualBasic.OpenMode.Random, OpenAccess.Read, , Len(Data_Column_Stirrup_X_List(0, 0, 0)))

                Dim Column_Index As Integer
                Dim Story_Group_Index As Integer
                Dim Stirrup_Index As Integer

                ' nhi.ccd holds all X stirrups first, then all Y stirrups, each in column, story
                ' group, stirrup order; with 2 columns, 3 groups and Stirrup_Max_Num of 4 that is
                ' 24 X records followed by 24 Y records.
                For Column_Index = 1 To Data_Column_Num
                    For Story_Group_Index = 1 To Data_Story_Group_Num
                        For Stirrup_Index = 1 To Stirrup_Max_Num
                            FileGet(tFile_No, Data_Column_Stirrup_X_List(Column_Index, Story_Group_Index, Stirrup_Index), -1)
                        Next Stirrup_Index
                    Next Story_Group_Index
                Next Column_Index

                For Column_Index = 1 To Data_Column_Num
                    For Story_Group_Index = 1 To Data_Story_Group_Num
                        For Stirrup_Index = 1 To Stirrup_Max_Num
                            FileGet(tFile_No, Data_Column_Stirrup_Y_List(Column_Index, Story_Group_Index, Stirrup_Index), -1)
                        Next Stirrup_Index
                    Next Story_Group_Index
                Next Column_Index
                FileClose(tFile_No)

            Catch ex As Exception
                Call FileClose(tFile_No)
                Open_Done = False
            End Try

        End Sub

    End Module
End Namespace
