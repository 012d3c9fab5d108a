Option Explicit On
Option Strict On
Imports System.Globalization
Imports System.IO

Namespace Shop_Tuong
    ''' <summary>
    ''' Drawing options for placing walls. Defaults below apply to any key missing from the settings
    ''' file or whose value fails to parse.
    ''' </summary>
    Public Class WallSettings
        Public Property WallName As String = "T1"
        Public Property MaterialSymbol As String = "GDN"
        Public Property WallWidth As Double = 200.0
        Public Property Justification As String = "Tim"
        Public Property DrawFill As Boolean = False
        Public Property FillPattern As String = "ANSI31"
        Public Property FillScale As Double = 20.0
        Public Property FloorBottomElev As Double = 0.0
        Public Property FloorTopElev As Double = 3600.0
        Public Property BeamHeight As Double = 400.0
        Public Property UseDirectHeight As Boolean = False
        Public Property DirectHeight As Double = 3200.0

        ''' <summary>
        ''' With UseDirectHeight set, DirectHeight is returned as is, with no clamp. Otherwise the
        ''' floor-to-floor height less the beam depth, floored at 0. Example: 3600 - 0 - 400 = 3200;
        ''' a beam deeper than the storey gives 0, not a negative height.
        ''' </summary>
        Public ReadOnly Property WallHeight As Double
            Get
                If UseDirectHeight Then Return DirectHeight
                Return Math.Max(0.0, FloorTopElev - FloorBottomElev - BeamHeight)
            End Get
        End Property

        Public Property PlasterLeftSide As New PlasterSide()
        Public Property PlasterRightSide As New PlasterSide()
        Public Property PlasterTopSide As New PlasterSide()
        Public Property PlasterBottomSide As New PlasterSide()

        Public Property CenterLayer As String = "SXC_TIMTUONG"
        Public Property CenterColor As Short = 8
        Public Property WallLayer As String = "SXC_TUONG"
        Public Property WallColor As Short = 7
        Public Property PlasterInLayer As String = "SXC_TRAT_TRONG"
        Public Property PlasterInColor As Short = 4
        Public Property PlasterOutLayer As String = "SXC_TRAT_NGOAI"
        Public Property PlasterOutColor As Short = 6
        Public Property FillLayer As String = "SXC_TUONG_HATCH"
        Public Property FillColor As Short = 8
        Public Property TagLayer As String = "SXC_GHICHUTUONG"
        Public Property TagColor As Short = 3
        Public Property DoorLayer As String = "SXC_CUA"
        Public Property DoorColor As Short = 2
        Public Property ColumnLayer As String = "SXC_COT"
        Public Property ColumnColor As Short = 1
        Public Property TagDoorLayer As String = "SXC_GHICHUCUA"
        Public Property TagDoorColor As Short = 2
        Public Property TextLayer As String = "SXC_TEXT"
        Public Property TextColor As Short = 7
        Public Property DimLayer As String = "SXC_DIM"
        Public Property DimColor As Short = 8
        Public Property Dim2Lop As Boolean = False
        Public Property TyLeBanVe As Double = 100.0

        ''' <summary>
        ''' Scales 2.5 by the drawing scale, with any scale below 1 treated as 1. Example: TyLeBanVe
        ''' 100 gives 250; 0.5 or a negative scale gives 2.5.
        ''' </summary>
        Public ReadOnly Property CaoChu As Double
            Get
                Return 2.5 * Math.Max(1.0, TyLeBanVe)
            End Get
        End Property

        Public Property AppName As String = "SXCAD.SHOPTUONG"

        Private Shared _current As WallSettings = Nothing
        ''' <summary>
        ''' Loaded from file on first read and then kept for the process. A later Load call builds a
        ''' separate instance and does not replace this one.
        ''' </summary>
        Public Shared ReadOnly Property Current As WallSettings
            Get
                If _current Is Nothing Then _current = Load()
                Return _current
            End Get
        End Property

        ''' <summary>
        ''' Creates the folder on every call, so Save works on a first run. A failure here throws
        ''' into the caller's Try.
        ''' </summary>
        Private Shared Function ConfigPath() As String
            Dim dir = IO.Path.Combine(System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "sxCAD", "ShopTuong")
            IO.Directory.CreateDirectory(dir)
            Return IO.Path.Combine(dir, "settings.txt")
        End Function

        ''' <summary>
        ''' Any exception, from the path, the read or a token, is swallowed. Keys read before the
        ''' failure keep their values and the rest stay at defaults. A missing file gives all
        ''' defaults.
        ''' </summary>
        Public Shared Function Load() As WallSettings
            Dim s As New WallSettings()
            Try
                Dim path = ConfigPath()
                If IO.File.Exists(path) Then
                    For Each line In IO.File.ReadAllLines(path)
                        ' Splits at the first "=", so a value may itself contain "=". Lines with
                        ' no "=", or with an empty key, are skipped.
                        Dim i = line.IndexOf("="c)
                        If i <= 0 Then Continue For
                        Dim k = line.Substring(0, i).Trim()
                        Dim v = line.Substring(i + 1).Trim()
                        ' Keys must match the property names exactly, case included, and the same
                        ' names Save writes. Unknown keys are ignored, and for a repeated key the
                        ' last line wins.
                        Select Case k
                            Case NameOf(WallName) : s.WallName = v
                            Case NameOf(MaterialSymbol) : s.MaterialSymbol = v
                            Case NameOf(WallWidth) : s.WallWidth = ParseDouble(v, s.WallWidth)
                            Case NameOf(Justification) : s.Justification = v
                            Case NameOf(DrawFill) : s.DrawFill = LaTrue(v)
                            Case NameOf(FillPattern) : s.FillPattern = v
                            Case NameOf(FillScale) : s.FillScale = ParseDouble(v, s.FillScale)
                            Case NameOf(FloorBottomElev) : s.FloorBottomElev = ParseDouble(v, s.FloorBottomElev)
                            Case NameOf(FloorTopElev) : s.FloorTopElev = ParseDouble(v, s.FloorTopElev)
                            Case NameOf(BeamHeight) : s.BeamHeight = ParseDouble(v, s.BeamHeight)
                            Case NameOf(UseDirectHeight) : s.UseDirectHeight = LaTrue(v)
                            Case NameOf(DirectHeight) : s.DirectHeight = ParseDouble(v, s.DirectHeight)
                            Case NameOf(PlasterLeftSide) : s.PlasterLeftSide = PlasterSide.FromToken(v)
                            Case NameOf(PlasterRightSide) : s.PlasterRightSide = PlasterSide.FromToken(v)
                            Case NameOf(PlasterTopSide) : s.PlasterTopSide = PlasterSide.FromToken(v)
                            Case NameOf(PlasterBottomSide) : s.PlasterBottomSide = PlasterSide.FromToken(v)
                            Case NameOf(CenterLayer) : s.CenterLayer = v
                            Case NameOf(CenterColor) : s.CenterColor = ParseShort(v, s.CenterColor)
                            Case NameOf(WallLayer) : s.WallLayer = v
                            Case NameOf(WallColor) : s.WallColor = ParseShort(v, s.WallColor)
                            Case NameOf(PlasterInLayer) : s.PlasterInLayer = v
                            Case NameOf(PlasterInColor) : s.PlasterInColor = ParseShort(v, s.PlasterInColor)
                            Case NameOf(PlasterOutLayer) : s.PlasterOutLayer = v
                            Case NameOf(PlasterOutColor) : s.PlasterOutColor = ParseShort(v, s.PlasterOutColor)
                            Case NameOf(FillLayer) : s.FillLayer = v
                            Case NameOf(FillColor) : s.FillColor = ParseShort(v, s.FillColor)
                            Case NameOf(TagLayer) : s.TagLayer = v
                            Case NameOf(TagColor) : s.TagColor = ParseShort(v, s.TagColor)
                            Case NameOf(DoorLayer) : s.DoorLayer = v
                            Case NameOf(DoorColor) : s.DoorColor = ParseShort(v, s.DoorColor)
                            Case NameOf(ColumnLayer) : s.ColumnLayer = v
                            Case NameOf(ColumnColor) : s.ColumnColor = ParseShort(v, s.ColumnColor)
                            Case NameOf(TagDoorLayer) : s.TagDoorLayer = v
                            Case NameOf(TagDoorColor) : s.TagDoorColor = ParseShort(v, s.TagDoorColor)
                            Case NameOf(TextLayer) : s.TextLayer = v
                            Case NameOf(TextColor) : s.TextColor = ParseShort(v, s.TextColor)
                            Case NameOf(DimLayer) : s.DimLayer = v
                            Case NameOf(DimColor) : s.DimColor = ParseShort(v, s.DimColor)
                            Case NameOf(Dim2Lop) : s.Dim2Lop = LaTrue(v)
                            Case NameOf(TyLeBanVe) : s.TyLeBanVe = ParseDouble(v, s.TyLeBanVe)
                            Case NameOf(AppName) : s.AppName = v
                        End Select
                    Next
                End If
            Catch
            End Try
            Return s
        End Function

        ''' <summary>
        ''' Only "1" or "true" in any case is true. Anything else, such as "yes" or an empty value,
        ''' reads as false.
        ''' </summary>
        Private Shared Function LaTrue(val As String) As Boolean
            Return val = "1" OrElse String.Equals(val, "true", StringComparison.OrdinalIgnoreCase)
        End Function

        ''' <summary>
        ''' Invariant culture matches the format Save writes. AllowThousands means "1,200" reads as
        ''' 1200. On failure the current value is kept.
        ''' </summary>
        Private Shared Function ParseDouble(text As String, fallback As Double) As Double
            Dim v As Double
            If Double.TryParse(text, Globalization.NumberStyles.Float Or Globalization.NumberStyles.AllowThousands,
                               Globalization.CultureInfo.InvariantCulture, v) Then Return v
            Return fallback
        End Function

        ''' <summary>
        ''' Only 1 to 255 is accepted; 0 or a larger number keeps the current value.
        ''' </summary>
        Private Shared Function ParseShort(text As String, fallback As Short) As Short
            Dim v As Short
            If Short.TryParse(text, v) AndAlso v >= 1 AndAlso v <= 255 Then Return v
            Return fallback
        End Function

        ''' <summary>
        ''' Rewrites the whole file in the key order Load expects. Doubles use the invariant culture
        ''' so Load reads them back on any locale. A write failure is ignored, and the values then
        ''' last only for this session.
        ''' </summary>
        Public Sub Save()
            Try
                Dim lines As New System.Collections.Generic.List(Of String)
                lines.Add("WallName=" & WallName)
                lines.Add("MaterialSymbol=" & MaterialSymbol)
                lines.Add("WallWidth=" & WallWidth.ToString(CultureInfo.InvariantCulture))
                lines.Add("Justification=" & Justification)
                lines.Add("DrawFill=" & If(DrawFill, "1", "0"))
                lines.Add("FillPattern=" & FillPattern)
                lines.Add("FillScale=" & FillScale.ToString(CultureInfo.InvariantCulture))
                lines.Add("FloorBottomElev=" & FloorBottomElev.ToString(CultureInfo.InvariantCulture))
                lines.Add("FloorTopElev=" & FloorTopElev.ToString(CultureInfo.InvariantCulture))
                lines.Add("BeamHeight=" & BeamHeight.ToString(CultureInfo.InvariantCulture))
                lines.Add("UseDirectHeight=" & If(UseDirectHeight, "1", "0"))
                lines.Add("DirectHeight=" & DirectHeight.ToString(CultureInfo.InvariantCulture))
                lines.Add("PlasterLeftSide=" & PlasterLeftSide.ToToken())
                lines.Add("PlasterRightSide=" & PlasterRightSide.ToToken())
                lines.Add("PlasterTopSide=" & PlasterTopSide.ToToken())
                lines.Add("PlasterBottomSide=" & PlasterBottomSide.ToToken())
                lines.Add("CenterLayer=" & CenterLayer)
                lines.Add("CenterColor=" & CenterColor)
                lines.Add("WallLayer=" & WallLayer)
                lines.Add("WallColor=" & WallColor)
                lines.Add("PlasterInLayer=" & PlasterInLayer)
                lines.Add("PlasterInColor=" & PlasterInColor)
                lines.Add("PlasterOutLayer=" & PlasterOutLayer)
                lines.Add("PlasterOutColor=" & PlasterOutColor)
                lines.Add("FillLayer=" & FillLayer)
                lines.Add("FillColor=" & FillColor)
                lines.Add("TagLayer=" & TagLayer)
                lines.Add("TagColor=" & TagColor)
                lines.Add("DoorLayer=" & DoorLayer)
                lines.Add("DoorColor=" & DoorColor)
                lines.Add("ColumnLayer=" & ColumnLayer)
                lines.Add("ColumnColor=" & ColumnColor)
                lines.Add("TagDoorLayer=" & TagDoorLayer)
                lines.Add("TagDoorColor=" & TagDoorColor)
                lines.Add("TextLayer=" & TextLayer)
                lines.Add("TextColor=" & TextColor)
                lines.Add("DimLayer=" & DimLayer)
                lines.Add("DimColor=" & DimColor)
                lines.Add("Dim2Lop=" & If(Dim2Lop, "1", "0"))
                lines.Add("TyLeBanVe=" & TyLeBanVe.ToString(CultureInfo.InvariantCulture))
                lines.Add("AppName=" & AppName)
                IO.File.WriteAllLines(ConfigPath(), lines.ToArray())
            Catch
            End Try
        End Sub

        ''' <summary>
        ''' Height takes the derived WallHeight, so the direct-height switch and the zero floor both
        ''' apply here.
        ''' </summary>
        Public Function TaoWallData() As WallData
            Return New WallData() With {
                .Name = WallName, .MaterialSymbol = MaterialSymbol,
                .Width = WallWidth, .Height = WallHeight,
                .PlasterLeft = PlasterLeftSide.Clone(), .PlasterRight = PlasterRightSide.Clone(),
                .PlasterTop = PlasterTopSide.Clone(), .PlasterBottom = PlasterBottomSide.Clone()
            }
        End Function
    End Class
End Namespace
