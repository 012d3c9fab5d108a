' Collects the drawing data gathered from AutoCAD for an ETABS export, together with the load
' settings that go with it. Columns, beams and walls are grouped into batches, and each batch has
' its own origin beside the buffer-wide Origin. GetLoadConfig builds load settings from an ini
' file. TotalElements counts what was collected, and Clear empties the element lists before a
' fresh collection.
Imports Autodesk.AutoCAD.Geometry
Imports vallavan.Mat_Bang_Dam
Imports System.IO
Namespace ETABS
''' <summary>
''' Bộ đệm trung tâm ETABS — chứa toàn bộ dữ liệu mô hình AutoCAD.
''' </summary>
Public Class EtabsBuffer
    ' ── Hệ trục ──
    Public Property Grids As New List(Of GridInfor)
    ' ── Cột / Tường / Dầm / Sàn ── (Mặt bằng)
    Public Property Stories As New List(Of TangItem)
    Public Property ColumnBatches As New List(Of EtabsBatch(Of ColumnInfor))
    Public Property BeamBatches As New List(Of EtabsBatch(Of Mat_Bang_Dam.BeamInfor))
    Public Property WallBatches As New List(Of EtabsBatch(Of WallInfor))
    Public Property Floors As New List(Of Mat_Bang_Dam.FloorSumary)

    ' ── Tường (Chuyển đổi từ Mặt đứng) ──
    Public Property WallLoads As New List(Of WallLoadResult)

    ' ── Gốc tọa độ mô hình ---
    Public Property Origin As Point3d = Point3d.Origin

    ' ── Vật liệu bê tông ---
    Public Property CapBeTong As String = "B25"

    ' ── Tải trọng ETABS ---
    Public Property LoadConfig As New LoadCombinationConfig()

    ' ── Đọc cấu hình tải trọng từ file ini ──
    Public Shared Function GetLoadConfig() As LoadCombinationConfig
        ' Defaults stay in force for any key the file lacks, and for all keys when the file is
        ' missing or unreadable.
        Dim cfg As New LoadCombinationConfig()
        Dim path = molFunc.Return_App_Path() & "\Settings\ETABS_TaiTrong.ini"
        If File.Exists(path) Then
            Try
                Dim dict As New System.Collections.Generic.Dictionary(Of String, String)
                For Each line In File.ReadAllLines(path)
                    ' Splits at the first '=' only; lines without one, or starting with it, are
                    ' skipped, and a repeated key keeps its last value.
                    Dim idx = line.IndexOf("="c)
                    If idx > 0 Then dict(line.Substring(0, idx)) = line.Substring(idx + 1)
                Next
                ' Example: DL1=1.15 gives 1.15, while DL1=abc falls back to 1.1; the current
                ' culture decides the decimal separator.
                If dict.ContainsKey("DL1") Then cfg.DL1 = TaiTrongWPF_Parse(dict("DL1"), 1.1)
                If dict.ContainsKey("DW1") Then cfg.DW1 = TaiTrongWPF_Parse(dict("DW1"), 1.2)
                If dict.ContainsKey("Gamma") Then cfg.Gamma_Brick = TaiTrongWPF_Parse(dict("Gamma"), WallLoadCalculator.GAMMA_DEFAULT)
                If dict.ContainsKey("QTrat") Then cfg.Q_Trat = TaiTrongWPF_Parse(dict("QTrat"), WallLoadCalculator.Q_TRAT_PER_M2)
            Catch
            End Try
        End If
        Return cfg
    End Function

    Private Shared Function TaiTrongWPF_Parse(text As String, defaultVal As Double) As Double
        Dim v As Double
        If Double.TryParse(text, v) Then Return v
        Return defaultVal
    End Function

    Public ReadOnly Property TotalElements As Integer
        Get
            Dim total As Integer = 0
            ' Stories and Grids are not counted; column batches of 3 and 4 items, one beam batch
            ' of 5 and 2 floors give 14.
            total += ColumnBatches.Sum(Function(b) b.Items.Count)
            total += BeamBatches.Sum(Function(b) b.Items.Count)
            total += WallBatches.Sum(Function(b) b.Items.Count)
            total += Floors.Count
            total += WallLoads.Count
            Return total
        End Get
    End Property

    Public Sub Clear()
        ' Stories, Origin, CapBeTong and LoadConfig keep their values.
        Grids.Clear()
        ColumnBatches.Clear()
        BeamBatches.Clear()
        WallBatches.Clear()
        Floors.Clear()
        WallLoads.Clear()
    End Sub
End Class
End Namespace
