' Holds the program's page sizes in a fixed array whose slots 1 to 50 are used, with
' SYS_Config_Page_Num giving how many are valid, and loads and saves them through a text file
' under G_CAD_PATH_BASE. The file has a marker line and a count line, then label, width and height
' on three lines per entry. Loading reads that layout back. When the marker is absent, it falls
' back to three built-in sizes and saves them at once.
Imports ExcelDataReader
Imports sxCAD.ET.sxCAD_Autodesk
Imports Microsoft.Office.Interop
Imports Microsoft.VisualBasic.Interaction

Namespace Ve_Cot
Public Module mdlPaperSizes

    Public Structure Ve_Cot_Page_Size
        Public A_Label As String
        Public B_Width As Double
        Public C_Height As Double
    End Structure

    Public SYS_Config_Page_Size(0 To 50) As Ve_Cot_Page_Size, SYS_Config_Page_Num As Integer

    Public Sub Config_Load_Page_Size()
        Dim FilePath As String

        ' Clearing first means a stored count of "00" leaves the list empty.
        Clear_Default_Page_Size()

        FilePath = G_CAD_PATH_BASE & "\DATA\Paper_Sizes.txt"


        If sxRead.Text_Find_Line(FilePath, "#0#") Then
            Dim sCountLine As String = sxRead.Text_Read_Line
            If sCountLine <> "00" Then ' Không phải lần đầu tiên...
                Call Clear_Default_Page_Size()
                ' The count and sizes are converted implicitly from the text lines, so a
                ' non-numeric line makes the conversion fail.
                SYS_Config_Page_Num = sCountLine
                For n As Integer = 1 To SYS_Config_Page_Num
                    With SYS_Config_Page_Size(n)
                        .A_Label = sxRead.Text_Read_Line
                        .B_Width = sxRead.Text_Read_Line
                        .C_Height = sxRead.Text_Read_Line
                    End With
                Next
            End If
        Else
            Call Clear_Default_Page_Size()
            ' Thực hiện nạp các giá trị mặc định...
            SYS_Config_Page_Num = 3
            SYS_Config_Page_Size(1) = New Ve_Cot_Page_Size With {.A_Label = "A4", .B_Width = 210, .C_Height = 297}
            SYS_Config_Page_Size(2) = New Ve_Cot_Page_Size With {.A_Label = "A3", .B_Width = 297, .C_Height = 420}
            SYS_Config_Page_Size(3) = New Ve_Cot_Page_Size With {.A_Label = "A5", .B_Width = 148, .C_Height = 210}
            ' Tiến hành lưu luôn... để lần sau mới có thể load được...
            Call Config_Save_Page_Size()
        End If

    End Sub

    Public Sub Config_Save_Page_Size()
        Dim FilePath As String

        FilePath = G_CAD_PATH_BASE & "\DATA\Paper_Sizes.txt"


        Dim fileExists As Boolean
        fileExists = sxWrite.Text_Find_Line(FilePath, "#0#")
        sxWrite.Text_Write_Line(SYS_Config_Page_Num)
        For n As Integer = 1 To SYS_Config_Page_Num
            With SYS_Config_Page_Size(n)
                ' Label, width and height are joined by line breaks so each lands on its own line,
                ' matching the three reads per entry in Config_Load_Page_Size.
                sxWrite.Text_Write_Line(.A_Label & vbCrLf & .B_Width & vbCrLf & .C_Height)
            End With
        Next


    End Sub

    Private Sub Clear_Default_Page_Size()
        SYS_Config_Page_Num = 0

        ' Slot 0 is left alone; only slots 1 to 50 are reset.
        For I As Integer = 1 To 50
            SYS_Config_Page_Size(I) = New Ve_Cot_Page_Size With {.A_Label = "", .B_Width = 0, .C_Height = 0}
        Next
    End Sub

End Module
End Namespace
