' Holds the steel design data for one column at one story: the bar layout, the stirrup settings
' and two stirrup item lists, one for X and one for Y, each starting from the defaults in the
' property initializers. CopyFrom overwrites every field with an independent copy of another
' instance, building new bar, stirrup and item objects so the two instances never share
' references.
Namespace KHUNG_BTCT_3D
    Public Class SteelBarData
        Public Property KieuBoTri As Integer = 1
        Public Property FiMain As Integer = 18
        Public Property FiSub As Integer = 16
        Public Property UseSubFi As Boolean = False
        Public Property NCx As Integer = 4
        Public Property NCy As Integer = 4
    End Class

    Public Class SteelStirrupData
        Public Property FiMain As Integer = 8
        Public Property KieuPhanBo As Integer = 1
        Public Property A1 As Integer = 150
        Public Property A3 As Integer = 0
        Public Property A2 As Integer = 200
        Public Property SubFi As Integer = 8
        Public Property SubA As Integer = 400
        Public Property SubNx As Integer = 0
        Public Property SubNy As Integer = 0
    End Class
    Public Class SteelStirrupItem
        Public Property Label As Integer
        Public Property TypeId As Integer
        Public Property BarId1 As Integer
        Public Property BarId2 As Integer
    End Class
    ''' <summary>
    ''' Dữ liệu thép cho 1 cột tại 1 tầng
    ''' </summary>
    Public Class SteelColumnStoryData
        Public Property HasDesign As Boolean = False
        Public Property Bar As New SteelBarData
        Public Property Stirrup As New SteelStirrupData
        ''' <summary>
        ''' Both lists start empty rather than Nothing, so a freshly built source can be copied
        ''' without a null check.
        ''' </summary>
        Public Property StirrupsX As List(Of SteelStirrupItem) = New List(Of SteelStirrupItem)
        Public Property StirrupsY As List(Of SteelStirrupItem) = New List(Of SteelStirrupItem)

        ''' <summary>
        ''' src and its Bar, Stirrup, StirrupsX and StirrupsY must not be Nothing, or the copy
        ''' throws partway through. Every property is an Integer or Boolean, so copying them one by
        ''' one gives a full deep copy.
        ''' </summary>
        Public Sub CopyFrom(src As SteelColumnStoryData)
            HasDesign = src.HasDesign

            Bar = New SteelBarData With {
                .KieuBoTri = src.Bar.KieuBoTri,
                .FiMain = src.Bar.FiMain,
                .FiSub = src.Bar.FiSub,
                .UseSubFi = src.Bar.UseSubFi,
                .NCx = src.Bar.NCx,
                .NCy = src.Bar.NCy
            }

            ' All nine properties are listed here, and any property later added to
            ' SteelStirrupData must also be added, or the copy falls back to its default value.
            Stirrup = New SteelStirrupData With {
                .FiMain = src.Stirrup.FiMain,
                .KieuPhanBo = src.Stirrup.KieuPhanBo,
                .A1 = src.Stirrup.A1,
                .A2 = src.Stirrup.A2,
                .A3 = src.Stirrup.A3,
                .SubFi = src.Stirrup.SubFi,
                .SubA = src.Stirrup.SubA,
                .SubNx = src.Stirrup.SubNx,
                .SubNy = src.Stirrup.SubNy
            }

            ' ToList runs at once, so a source holding 3 items gives 3 new items in the same
            ' order, and later edits to the source list do not reach this one.
            StirrupsX = src.StirrupsX.Select(
            Function(s) New SteelStirrupItem With {
                .Label = s.Label,
                .TypeId = s.TypeId,
                .BarId1 = s.BarId1,
                .BarId2 = s.BarId2
            }).ToList()

            StirrupsY = src.StirrupsY.Select(
            Function(s) New SteelStirrupItem With {
                .Label = s.Label,
                .TypeId = s.TypeId,
                .BarId1 = s.BarId1,
                .BarId2 = s.BarId2
            }).ToList()
        End Sub

    End Class
End Namespace
