' Represents a located count-and-size text label together with the string parsing that feeds it.
' The DBText constructor cleans the label with TrimFirstorLast and parses count/size pairs with
' ExtractNumberPairs. It stores the first pair's size as SteelInfor.DK and derives position, a
' bottom anchor, height, rotation and a tolerance from the text entity. The other constructors
' build an instance from an existing SteelInfor and point, or an empty one whose DK is "0".
Imports System.Collections.Generic
Imports System.Text.RegularExpressions
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Namespace PR_Tool
Public Class PointProfile
    Public SteelInfor As Mat_Bang_Dam.SteelInfor
    Public Text As DBText
    Public Height As Double
    Public Rotation As Double
    ''' <summary>
    ''' This default of 10 is replaced by each constructor that takes arguments.
    ''' </summary>
    Public Tolerance As Double = 10
    Public isCount As Boolean = False
    Public Property Position As Point3d
    Public Property Bottom As Point3d
    Public D0 As Double = 0

    Public Sub New(pp As Mat_Bang_Dam.SteelInfor, pt As Point3d)
        SteelInfor = pp
        Position = pt
        ' The tolerance is never below 10 and grows when DK is larger.
        Tolerance = Max(10, CDbl(pp.DK))
    End Sub
    Public Property Diameters As List(Of Shop_Thep_Dam.SteelItem)
    Public Property Dimensions As List(Of String)
    Public Property Note As String

    Public Sub New()
        SteelInfor = New Mat_Bang_Dam.SteelInfor With {.DK = "0"}
    End Sub


    Public Sub New(txt As DBText)
        SteelInfor = New Mat_Bang_Dam.SteelInfor With {.DK = "0"}
        ' Leading and trailing commas are removed, for example ", 2D16 ," becomes "2D16".
        Dim t = txt.TextString.TrimFirstorLast(",")
        Diameters = t.ExtractNumberPairs()
        ' Keeps each pair's size as text, in parse order.
        Dimensions = Diameters.Select(Function(x) x.DK.ToString()).ToList()
        ' Falls back to 1 when no pair was parsed, for example for the text "ABC".
        SteelInfor.DK = If(sxBasic.VbLanguageExts.IsNN(Diameters) AndAlso Diameters.Count > 0, Diameters.FirstOrDefault.DK, 1)
        D0 = Math.Round(CDouble(SteelInfor.DK, 0), 2)
        Position = Mat_Bang_Dam.GeometryExtensions.MiddleCenter(txt)
        Dim ext = txt.Bounds.Value
        ' Bottom is chosen by Near from a point offset one text height at the text rotation minus
        ' a quarter turn, plus four points on the text's bounding box.
        Bottom = Mat_Bang_Dam.Point3dExtensions.Near(Mat_Bang_Dam.Point3dExtensions.Polar(Position, txt.Rotation - Mat_Bang_Dam.Maths.HALFPI, txt.Height), Mat_Bang_Dam.GeometryExtensions.TopCenter(ext), Mat_Bang_Dam.GeometryExtensions.BottomCenter(ext), Mat_Bang_Dam.GeometryExtensions.MiddleLeft(ext), Mat_Bang_Dam.GeometryExtensions.MiddleRight(ext))
        Text = txt
        Height = txt.Height
        If Height < 0.001 Then Height = txt.Height
        Rotation = txt.Rotation
        ' In this constructor the tolerance floor is 1, not 10.
        Tolerance = Max(1, mdl_MatBangLuoi.ToDouble(SteelInfor.DK))
    End Sub
End Class

Public Module PointProfileExtensions
    ' Function to extract number pairs from a string
    <System.Runtime.CompilerServices.Extension>
    Public Function ExtractNumberPairs(input As String) As List(Of Shop_Thep_Dam.SteelItem)
        Dim result1 As New List(Of Shop_Thep_Dam.SteelItem)

        Dim patterns As New List(Of String)() From {
            "(\d+)D(\d+)", "(\d+)d(\d+)", "(\d+)%%c(\d+)", "(\d+)%%C(\d+)", "(\d+)Þ(\d+)", "(\d+)∅(\d+)", "(\d+)p(\d+)", "(\d+)P(\d+)", "(\d+)t(\d+)", "(\d+)T(\d+)", "(\d+)/G(\d+)", "(\d+)Ø(\d+)", "(\d+)`(\d+)"
        }

        ' Patterns are tried in the listed order.
        For Each pattern In patterns
            ' For example, "2D16 3D20" yields the pairs SL 2 DK 16 and SL 3 DK 20.
            Dim matches As MatchCollection = Regex.Matches(input.ToUpper(), pattern)

            For Each match As Match In matches
                ' Integer.Parse throws when a digit run exceeds the Integer range.
                Dim n As Integer = Integer.Parse(match.Groups(1).Value)
                Dim d As Integer = Integer.Parse(match.Groups(2).Value)

                result1.Add(New Shop_Thep_Dam.SteelItem() With {.SL = n, .DK = d})
            Next
            ' The first pattern that produces any match wins and later patterns are not tried, so
            ' only one separator style is read per string.
            If result1.Count > 0 Then Exit For
        Next
        Return result1
    End Function
    <System.Runtime.CompilerServices.Extension>
    Public Function TrimFirstorLast(_TextString As String, Optional split As String = ",") As String
        Dim TextString As String = _TextString.Trim
        ' Strips repeated leading separators, re-trimming whitespace each time.
        While Equals(Mat_Bang_Dam.StringExtensions.Left(TextString, 1), split)
            TextString = TextString.Substring(split.Length).Trim() ' Sử dụng Trim() để loại bỏ dấu phẩy và khoảng trắng
        End While
        While Equals(Mat_Bang_Dam.StringExtensions.Right(TextString, 1), split)
            TextString = TextString.Substring(0, TextString.Length - split.Length).Trim() ' Sử dụng Trim() để loại bỏ dấu phẩy và khoảng trắng
        End While
        ' Compatibility normalization maps characters such as full-width digits to their standard
        ' forms.
        Return TextString.Normalize(System.Text.NormalizationForm.FormKC)
    End Function
End Module
End Namespace
