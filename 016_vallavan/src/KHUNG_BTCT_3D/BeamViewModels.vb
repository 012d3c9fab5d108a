' Holds the input data for reinforced concrete beams as plain mutable property containers with no
' methods, so no call order is required. A span owns one section and two slab sides. A support and
' a special point each own a section. Every bar and stirrup class owns its own BeamBarShape, and a
' stirrup owns two. Node numbers, labels and type codes are plain integers that these classes
' store without checking.
Option Explicit On

Namespace KHUNG_BTCT_3D
    ''' <summary>Mặt cắt tiết diện dầm (tại vị trí nút/gối hoặc giữa span).</summary>
    Public Class BeamSectionVM
        ''' <summary>
        ''' Dimensions use Decimal, so sums and comparisons of entered sizes avoid binary
        ''' floating-point rounding.
        ''' </summary>
        Public Property B As Decimal
        Public Property H As Decimal
        Public Property Dx As Decimal
        Public Property Dy As Decimal
    End Class

    ''' <summary>Thông số tấm sàn kết hợp trên dầm (1 mặt: trái hoặc phải).</summary>
    Public Class BeamSlabVM
        ''' <summary>
        ''' A new slab side starts disabled, so a span's slabs are off until Enable is set
        ''' explicitly.
        ''' </summary>
        Public Property Enable As Boolean = False
        Public Property Hf As Decimal
        Public Property Cf As Decimal
    End Class

    ''' <summary>Thông số khoảng (span) giữa 2 gối trên 1 nhịp dầm.</summary>
    Public Class BeamSpanVM
        Public Property [Length] As Decimal
        ''' <summary>
        ''' Created with New for each span, so code can set section fields without a null check.
        ''' Assigning one instance to several spans would make them share the same values.
        ''' </summary>
        Public Property Section As New BeamSectionVM
        ''' <summary>
        ''' Left and right are separate instances, so editing one side never changes the other.
        ''' </summary>
        Public Property SlabLeft As New BeamSlabVM()
        Public Property SlabRight As New BeamSlabVM()
        Public Property SubPointNum As Integer
        Public Property BarCapacityId As Integer
    End Class

    ''' <summary>Hình dạng thanh thép.</summary>
    Public Class BeamBarShape
        Public Property ShapeType As Integer
        Public Property X1 As Decimal
        Public Property X2 As Decimal
        Public Property Y1 As Decimal
        Public Property Y2 As Decimal
        Public Property Y3 As Decimal
        Public Property Xt1 As Decimal
        Public Property Xt2 As Decimal
        Public Property L1 As Decimal
        Public Property L2 As Decimal
    End Class


    ''' <summary>Thông số gối đỡ trên dầm.</summary>
    Public Class BeamSupportVM
        ''' <summary>
        ''' SupportType starts at 1 rather than the Integer default of 0.
        ''' </summary>
        Public Property SupportType As Integer = 1
        Public Property Section As New BeamSectionVM()
        Public Property AxisLabel As String = ""
        Public Property AxisLabelEnable As Boolean = True
        Public Property HasStirrupTypical As Boolean = False
        ''' <summary>
        ''' Starts at 0 to match HasStirrupTypical, which starts as False.
        ''' </summary>
        Public Property StirrupTypicalNum As Integer = 0
    End Class

    ''' <summary>Thép chịu lực hai đầu dầm.</summary>
    Public Class BeamBarMainVM
        Public Property Label As Integer
        Public Property Fi As Integer
        Public Property Quantity As Integer
        Public Property SNode As Integer
        Public Property ENode As Integer
        ''' <summary>
        ''' Each bar gets its own shape instance, so changing one bar's shape never affects another
        ''' bar.
        ''' </summary>
        Public Property Shape As New BeamBarShape()
    End Class

    ''' <summary>Thép chịu lực giữa dầm.</summary>
    Public Class BeamBarAddVM
        Public Property Label As Integer
        Public Property Fi As Integer
        Public Property Quantity As Integer
        Public Property Loc As Integer
        Public Property SNode As Integer
        Public Property SType As Integer
        Public Property ENode As Integer
        Public Property EType As Integer
        Public Property Shape As New BeamBarShape()
    End Class

    ''' <summary>Vị trí/giá trị cốt đai.</summary>
    Public Class BeamStirrupVM
        Public Property Label As Integer
        Public Property Fi As Integer
        ''' <summary>
        ''' DistrType starts at 1, while the other integer fields start at 0.
        ''' </summary>
        Public Property DistrType As Integer = 1
        Public Property A1 As Decimal
        Public Property A2 As Decimal
        Public Property TypeId As Integer
        Public Property Shape As New BeamBarShape()
        Public Property SubLabel As Integer
        ''' <summary>
        ''' SubShape is a separate instance from Shape, so the stirrup keeps two independent shapes.
        ''' </summary>
        Public Property SubShape As New BeamBarShape()
    End Class


    ''' <summary>Thông số điểm đặc biệt trên dầm.</summary>
    Public Class BeamSubPointVM
        Public Property SubType As Integer
        Public Property X As Decimal
        ''' <summary>
        ''' Each special point has its own section, separate from the span's section.
        ''' </summary>
        Public Property Section As New BeamSectionVM()
        Public Property HasTypical As Boolean
        Public Property TypicalType As Integer
        Public Property BarNum As Integer
        Public Property BarFi As Integer
    End Class

    ''' <summary>Thép lớp giữa chồng.</summary>
    Public Class BeamBarTypicalMidVM
        Public Property BarLabel As Integer
        Public Property StirrupLabel As Integer
        Public Property LayerQuantity As Integer
        Public Property SNode As Integer
        Public Property ENode As Integer
        Public Property Shape As New BeamBarShape()
    End Class

    ''' <summary>Thép chịu lực.</summary>
    Public Class BeamBarTypicalTopVM
        Public Property Label As Integer
        ''' <summary>
        ''' Status has no initializer, so it starts as False.
        ''' </summary>
        Public Property Status As Boolean
        Public Property Fi As Integer
        Public Property Quantity As Integer
        Public Property Shape As New BeamBarShape()
    End Class
End Namespace
