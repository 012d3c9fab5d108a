' A WPF panel for one floor, built around a FloorSumary (FLS) whose name and prefix come from the
' tbTenSan text box. The Apply button reads the named floors from the drawing into FLS and shows
' their area and perimeter in a tooltip. It then collects beams from the returned ids into
' FLS.Beams and lists each one as a BeamInforWPF row that shares the same FLS. FullValue colours
' the Static element red until FLS has a curve, columns and beams. ExportKLDamWPF.Export later
' reads FLS.Beams from these panels.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Documents
Imports System.Windows.Input
Imports System.Windows.Media
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Imports vallavan.Mat_bang_dam

Namespace Mat_Bang_Dam
    Partial Public Class KLDamWPF
        Inherits UserControl
        Public Property Beam As BeamInfor

        Friend FLS As New FloorSumary
        Public Sub New()
            InitializeComponent()

        End Sub

        Private Sub UserControl_Loaded(sender As Object, e As System.Windows.RoutedEventArgs)
            FullValue()
        End Sub
        ''' <summary>
        ''' Called before each read, so FLS picks up the current text box value for both Name and
        ''' Prefix; it recreates FLS if it is Nothing.
        ''' </summary>
        Private Sub InitFLS()
            If Me.FLS Is Nothing Then FLS = New FloorSumary
            Me.FLS.Name = tbTenSan.Text
            Me.FLS.Prefix = Me.tbTenSan.Text
        End Sub
        Private Sub bApplyFloor_Click(sender As Object, e As System.Windows.RoutedEventArgs)
            InitFLS()
            Try
                Dim ids0 As New List(Of ObjectId)
                ' ids0 is checked after this call, so beams are gathered only when the call leaves
                ' it non-empty.
                ApplyFloorNames.ReadNamedFloors(Me.FLS, ids0, False, False)
                If Me.FLS IsNot Nothing AndAlso Me.FLS.Floors IsNot Nothing AndAlso FLS.Floors.Any Then
                    Me.lbFloorInfor.ToolTip = "Tên sàn: " & Me.FLS.Name _
                            & vbLf & "Diện tích: " & Me.FLS.S.ToString("0.00") _
                            & " Chu vi: " & Me.FLS.P.ToString("0.00") _
                            & vbLf & "Danh sách sàn con: " & String.Join(", ", Me.FLS.Floors.Select(Function(x) x.Name & " " & x.S.ToString("(0.00)")))
                    EDs.WriteLine(vbLf & lbFloorInfor.ToolTip, "")
                    ' With no ids, the existing rows and FLS.Beams are left as they were.
                    If ids0.Any Then
                        'xác định dầm ở vùng chọn
                        Dim bnames As New List(Of String)
                        Me.FLS.Beams = DocMatBangDam.TongHopDam(ids0, bnames, Me.FLS)
                        ' Goals is cleared here, so each apply replaces any existing rows.
                        Me.Goals.Children.Clear()
                        For Each bm As BeamInfor In Me.FLS.Beams
                            ' IndexOf gives a 1-based row number, so the first beam is labelled
                            ' "1.".
                            Dim wpf As New BeamInforWPF(bm, Me.FLS.Beams.IndexOf(bm) + 1)
                            ' Each row gets the panel's own FLS instance rather than a copy of it.
                            wpf.FLS = Me.FLS
                            Me.Goals.Children.Add(wpf)
                        Next
                    End If
                End If
                ' The status colour is refreshed even when no floors were found.
                FullValue()
            Catch ex As Exception
                EDs.WriteLine(ex.Message, "")
            End Try
        End Sub

        ''' <summary>
        ''' Clicking the info label echoes its tooltip to the command line again.
        ''' </summary>
        Private Sub lbFloorInfor_MouseLeftButtonUp(sender As Object, e As System.Windows.Input.MouseButtonEventArgs)
            Dim lb As Control = TryCast(sender, Control)
            If lb IsNot Nothing Then
                If lb.ToolTip IsNot Nothing Then
                    EDs.WriteLine(vbLf & lb.ToolTip, "")
                End If
            End If
        End Sub
        ''' <summary>
        ''' Returns True and shows slate gray only when FLS has a curve, at least one column and at
        ''' least one beam; any missing part leaves the element red.
        ''' </summary>
        Public Function FullValue() As Boolean
            Call InitFLS()
            Me.Static.Background = Brushes.Red
            If Me.FLS.Curve Is Nothing Then Return False
            If Me.FLS.Columns Is Nothing OrElse Not Me.FLS.Columns.Any Then Return False
            If Me.FLS.Beams Is Nothing OrElse Not Me.FLS.Beams.Any Then Return False
            Me.Static.Background = Brushes.LightSlateGray
            Return True
        End Function
    End Class
End Namespace
