' A WPF panel that reads a named floor from the drawing, summarizes it and lists its beams. The
' load handler and the apply button both go through InitFLS, which creates the shared FLS if
' needed and copies the floor name text box into its Name and Prefix. Applying a floor fills FLS
' through ApplyFloorNames.ReadNamedFloors and writes a summary tooltip to the command line. It
' then builds one BeamInforWPF row per beam and calls FullValue to recolor the status indicator.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Acadapp = Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports System.Windows.Media
Imports System.Windows
Namespace Mat_Bang_Dam
Public Class KLDamWPF

    Property Beam As BeamInfor
    ''' <summary>
    ''' Every BeamInforWPF row created below is given this same FLS object.
    ''' </summary>
    Friend FLS As New FloorSumary

    Private Sub UserControl_Loaded(sender As Object, e As RoutedEventArgs)
        FullValue()
    End Sub
    Private Sub InitFLS()
        ' The name text is reapplied on every call, so edits to the text box take effect on the
        ' next apply or status check.
        If FLS Is Nothing Then FLS = New FloorSumary
        FLS.Name = tbTenSan.Text
        FLS.Prefix = tbTenSan.Text
    End Sub

    Private Sub bApplyFloor_Click(sender As Object, e As RoutedEventArgs)
        InitFLS()
        Try
            Dim List_ss As New List(Of ObjectId)
            ApplyFloorNames.ReadNamedFloors(FLS, List_ss, False, False, False)
            If FLS IsNot Nothing AndAlso FLS.Floors IsNot Nothing AndAlso FLS.Floors.Any Then
                lbFloorInfor.ToolTip = "Tên sàn: " & FLS.Name & vbLf _
                                & "Diện tích: " & FLS.S.ToString("0.00") & " Chu vi: " & FLS.P.ToString("0.00") & vbLf _
                                & "Danh sách sàn con: " & String.Join(", ", FLS.Floors.Select(Function(x) x.Name & " " & x.S.ToString("(0.00)")))
                EDs.WriteLine(vbLf & lbFloorInfor.ToolTip, "")
                ' Beams are rebuilt only when the read returned object ids; otherwise the previous
                ' rows and FLS.Beams stay as they were.
                If List_ss.Any Then
                    Dim Fails As New List(Of String)
                    FLS.Beams = DocMatBangDam.TongHopDam(List_ss, Fails, FLS)
                    Goals.Children.Clear()
                    For Each a In FLS.Beams
                        ' Row numbers are 1-based, so the first beam shows 1. Equal entries get
                        ' the number of the first match from IndexOf.
                        Dim m = New BeamInforWPF(a, FLS.Beams.IndexOf(a) + 1)
                        m.FLS = FLS
                        Goals.Children.Add(m)
                    Next

                End If
            End If
            ' This also runs when no floor was found, so the indicator still turns red in that
            ' case.
            FullValue()
        Catch ex As Exception
            EDs.WriteLine(ex.Message, "")
        End Try
    End Sub

    Private Sub lbFloorInfor_MouseLeftButtonUp(sender As Object, e As Input.MouseButtonEventArgs)
        Dim clickedLabel = TryCast(sender, Controls.Control)

        If clickedLabel IsNot Nothing AndAlso clickedLabel.ToolTip IsNot Nothing Then
            EDs.WriteLine(vbLf & clickedLabel.ToolTip, "")
        End If
    End Sub

    Function FullValue() As Boolean
        InitFLS()
        ' The indicator starts red and turns LightSlateGray only when a curve, at least one column
        ' and at least one beam are all present.
        [Static].Background = System.Windows.Media.Brushes.Red

        If FLS.Curve Is Nothing Then
            Return False
        Else
            If FLS.Columns Is Nothing OrElse Not FLS.Columns.Any Then
                Return False
            Else
                If FLS.Beams Is Nothing OrElse Not FLS.Beams.Any Then
                    Return False
                Else
                    [Static].Background = System.Windows.Media.Brushes.LightSlateGray
                    Return True
                End If
            End If
        End If


    End Function

End Class

End Namespace
