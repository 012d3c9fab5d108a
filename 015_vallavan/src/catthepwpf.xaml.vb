' WPF panel code that loads four wall rebar-cutting settings from a text file under the
' application path, lets the user edit them, and writes them back. The file holds one value per
' line: the three text box values, then "2" or "1" for the combo choice. AddCOB runs on
' Initialized so the combo's items exist before Loaded selects one by its string. The buttons save
' the settings or queue AutoCAD commands on the active document.
Imports System.IO
Imports System.Windows
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Windows

Public Class CatThepWPF
    ''' <summary>
    ''' Computed once per instance, when the control is constructed.
    ''' </summary>
    Public FILE_PATH_CatThep = Return_App_Path() & "CatThep\sysCatThep.sxc"
    Private Sub UserControl_Initialized(sender As Object, e As EventArgs)
        AddCOB()
    End Sub
    Private Sub UserControl_Loaded(sender As Object, e As RoutedEventArgs)
        Open_Data_text_CatThep()
    End Sub

    Private Sub btn_Mac_Dinh_Click(sender As Object, e As RoutedEventArgs)
        Save_default_Ssetup_text_CatThep()
    End Sub
    Private Sub btn_Dong_Y_Click(sender As Object, e As RoutedEventArgs)
        Save_Data_text_CatThep()
    End Sub
    Private Sub btn_Cat_thep_excel_Click(sender As Object, e As RoutedEventArgs)
        Dim doc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        ' The trailing space submits the command like Enter. The command is queued and runs after
        ' this handler returns, with the document activated and no echo.
        doc.SendStringToExecute("CTE_VALLAVAN ", True, False, False)
    End Sub

    Private Sub btn_Cat_thep_Acad_Click(sender As Object, e As RoutedEventArgs)
        ' Writes the panel's current values to the file before the command is queued.
        Save_Data_text_CatThep()
        Khoi_Tao_sxcad()

        ' The document is locked while the command string is sent from this modeless panel.
        Using EDs.DOC().LockDocument()
            Dim doc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            doc.SendStringToExecute("CATTHEP_VALLAVAN ", True, False, False)
        End Using

    End Sub
    Private Sub btn_Xuat_bang_Excel_Click(sender As Object, e As RoutedEventArgs)
        Dim doc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        doc.SendStringToExecute("TOEXCEL ", True, False, False)
    End Sub

    Public Sub Save_default_Ssetup_text_CatThep()
        Try
            txt_Dai_max.Text = "11.7"
            txt_Lech_Thep_cat.Text = "0.25"
            txt_Dai_Noi_Chong.Text = "30"
            cob_PA_Cat_Thep.SelectedIndex = 0

            ' The final "2" is the code Save_Data_text_CatThep writes for the first combo item,
            ' which matches SelectedIndex 0 above.
            Dim tkval() As String = New String() {"11.7", "0.25", "30", "2"}
            Dim content As String = String.Join(Environment.NewLine, tkval)
            File.WriteAllText(FILE_PATH_CatThep, content)

        Catch ex As System.Exception
            MessageBox.Show(ex.Message)
        End Try

    End Sub

    Public Sub Save_Data_text_CatThep()
        Try
            Dim selectedItem As String = cob_PA_Cat_Thep.Text

            Dim giatri_tan_dung As String
            ' Only the first item maps to "2". Any other text, including an empty selection, maps
            ' to "1".
            If selectedItem = "Tận dụng đoạn thừa" Then
                giatri_tan_dung = "2"
            Else
                giatri_tan_dung = "1"
            End If

            Dim tkval As String() = New String() {txt_Dai_max.Text, txt_Lech_Thep_cat.Text, txt_Dai_Noi_Chong.Text, giatri_tan_dung}
            Dim content As String = String.Join(Environment.NewLine, tkval)
            File.WriteAllText(FILE_PATH_CatThep, content)

        Catch ex As System.Exception
            MessageBox.Show(ex.Message)
        End Try

    End Sub
    Public Sub Open_Data_text_CatThep()
        Try

            If IO.File.Exists(FILE_PATH_CatThep) Then
                ' If the file has fewer than four lines, the index error is swallowed below.
                ' Values assigned before the error stay: with three lines, the text boxes update
                ' but the combo keeps its state.
                Dim lines() As String = IO.File.ReadAllLines(FILE_PATH_CatThep)
                txt_Dai_max.Text = lines(0)
                txt_Lech_Thep_cat.Text = lines(1)
                txt_Dai_Noi_Chong.Text = lines(2)

                Dim giatri_tan_dung = lines(3)
                Select Case giatri_tan_dung
                    Case "2"
                        ' The selection works by string equality with the items that AddCOB put in
                        ' ItemsSource.
                        cob_PA_Cat_Thep.SelectedItem = "Tận dụng đoạn thừa"
                    Case Else
                        cob_PA_Cat_Thep.SelectedItem = "Không tận dụng đoạn thừa"
                End Select
            Else
                ' On first use, the defaults are both shown and written, so the file exists from
                ' then on.
                Save_default_Ssetup_text_CatThep()
            End If

        Catch ex As Exception

        End Try

    End Sub

    Public Sub AddCOB()
        Dim pa_list As List(Of String) = New List(Of String)

        pa_list.Add("Tận dụng đoạn thừa")
        pa_list.Add("Không tận dụng đoạn thừa")

        cob_PA_Cat_Thep.ItemsSource = pa_list
    End Sub

End Class
