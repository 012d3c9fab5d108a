''' <summary>
''' One column section as CotMatCatWPF reads it from its fields and VeCotMatCat / CotMatCat_canvas
''' draw it: sizes in mm, bar counts and diameters, tie spacing, and the drawing options.
''' </summary>
Public Class CotMatCat
    Public Property TenCK As String
    Public Property SoLuongCK As Double
    Public Property H As Double
    Public Property Cx As Double
    Public Property Cy As Double
    Public Property NorlazoVeThep As Double
    Public Property SLCx As Double
    Public Property SLCy As Double
    Public Property DK As Double
    Public Property DKBS As Double
    Public Property DKDai As Double
    Public Property ADai As Double
    Public Property MocThep As Double
    Public Property Lnoi As Double
    Public Property Tylebanve As Double
    Public Property LoaiDaiBS As Integer
    Public Property cCotVuong As Boolean
    Public Property cCotTron As Boolean
    Public Property cDKBS As Boolean
    Public Property ThepThang As Boolean
    Public Property motdauneo As Boolean
    Public Property haidauneo As Boolean
    Public Property cachvedaiBS As Boolean
End Class
