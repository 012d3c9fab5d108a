' Fills the steel form's per-length weight box from the profile designation chosen in the
' designation combo box. TrongluongThanh compares CobQuyCach.Text against a fixed list of
' designation strings and writes the matching number into txtTrongLuongM.Text. Nothing is
' calculated: every number is a literal taken from the table in the code. Data flows only one way,
' from the combo's text to the weight box. The method belongs to the partial Main_Steel form, so
' it shares those two controls with the rest of the form, and the combo text has to be set before
' the call for the box to reflect it.
Imports System.IO.Directory
Imports System.IO.Path
Imports System.Runtime.InteropServices.Marshal
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports AcadApp = Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.GraphicsInterface
Imports Autodesk.AutoCAD.GraphicsSystem
Imports Autodesk.AutoCAD.PlottingServices
Imports Autodesk.AutoCAD.LayerManager

Partial Public Class Main_Steel
    Inherits System.Windows.Forms.Form

#Region "Function To Handle Options"

    ''' <summary>
    ''' Maps a profile designation to its weight through a chain of independent If blocks instead of
    ''' If/ElseIf or Select Case, so every comparison runs on each call, even after a match. All the
    ''' strings in the chain are distinct, so at most one block fires and the order of the blocks
    ''' does not change the result. Matching is plain equality on the whole text. A designation that
    ''' differs by a space, an extra character or another separator matches nothing, and so does an
    ''' empty combo; in each case txtTrongLuongM keeps whatever it showed before, possibly a stale
    ''' weight from an earlier selection.
    ''' </summary>
    Public Sub TrongluongThanh()
        ' Designations of the form L axaxt, where the first two numbers are the same, run from
        ' here down to L 250x250x35, ordered by the first number and then by the last. Each Double
        ' literal becomes text through the implicit conversion that Option Strict Off permits.
        ' That conversion uses the current culture, so 0.882 shows as 0.882 under a period decimal
        ' separator and as 0,882 under a comma one.
        If CobQuyCach.Text = "L 20x20x3" Then
            txtTrongLuongM.Text = 0.882
        End If
        If CobQuyCach.Text = "L 20x20x4" Then
            txtTrongLuongM.Text = 1.14
        End If
        If CobQuyCach.Text = "L 25x25x3" Then
            txtTrongLuongM.Text = 1.12
        End If
        If CobQuyCach.Text = "L 25x25x4" Then
            txtTrongLuongM.Text = 1.45
        End If
        If CobQuyCach.Text = "L 30x30x3" Then
            txtTrongLuongM.Text = 1.36
        End If
        If CobQuyCach.Text = "L 30x30x4" Then
            txtTrongLuongM.Text = 1.78
        End If
        If CobQuyCach.Text = "L 35x35x4" Then
            txtTrongLuongM.Text = 2.09
        End If
        If CobQuyCach.Text = "L 35x35x5" Then
            txtTrongLuongM.Text = 2.57
        End If
        If CobQuyCach.Text = "L 40x40x3" Then
            txtTrongLuongM.Text = 1.84
        End If
        If CobQuyCach.Text = "L 40x40x4" Then
            txtTrongLuongM.Text = 2.42
        End If
        If CobQuyCach.Text = "L 40x40x5" Then
            txtTrongLuongM.Text = 2.97
        End If
        If CobQuyCach.Text = "L 45x45x4" Then
            txtTrongLuongM.Text = 2.74
        End If
        If CobQuyCach.Text = "L 45x45x5" Then
            txtTrongLuongM.Text = 3.38
        End If
        If CobQuyCach.Text = "L 50x50x4" Then
            txtTrongLuongM.Text = 3.06
        End If
        If CobQuyCach.Text = "L 50x50x5" Then
            txtTrongLuongM.Text = 3.77
        End If
        If CobQuyCach.Text = "L 50x50x6" Then
            txtTrongLuongM.Text = 4.47
        End If
        If CobQuyCach.Text = "L 60x60x5" Then
            txtTrongLuongM.Text = 4.57
        End If
        If CobQuyCach.Text = "L 60x60x6" Then
            txtTrongLuongM.Text = 5.42
        End If
        If CobQuyCach.Text = "L 60x60x8" Then
            txtTrongLuongM.Text = 7.09
        End If
        If CobQuyCach.Text = "L 65x65x6" Then
            txtTrongLuongM.Text = 5.91
        End If
        If CobQuyCach.Text = "L 65x65x8" Then
            txtTrongLuongM.Text = 7.73
        End If
        If CobQuyCach.Text = "L 70x70x6" Then
            txtTrongLuongM.Text = 6.38
        End If
        If CobQuyCach.Text = "L 70x70x7" Then
            txtTrongLuongM.Text = 7.38
        End If
        If CobQuyCach.Text = "L 75x75x6" Then
            txtTrongLuongM.Text = 6.85
        End If
        If CobQuyCach.Text = "L 75x75x8" Then
            txtTrongLuongM.Text = 8.99
        End If
        If CobQuyCach.Text = "L 80x80x6" Then
            txtTrongLuongM.Text = 7.34
        End If
        If CobQuyCach.Text = "L 80x80x8" Then
            txtTrongLuongM.Text = 9.63
        End If
        ' Example: with the combo reading L 80x80x10, this test is the only one that succeeds, so
        ' the box ends up showing 11.9. The remaining tests further down still execute but change
        ' nothing.
        If CobQuyCach.Text = "L 80x80x10" Then
            txtTrongLuongM.Text = 11.9
        End If
        If CobQuyCach.Text = "L 90x90x7" Then
            txtTrongLuongM.Text = 9.61
        End If
        If CobQuyCach.Text = "L 90x90x8" Then
            txtTrongLuongM.Text = 10.9
        End If
        If CobQuyCach.Text = "L 90x90x9" Then
            txtTrongLuongM.Text = 12.2
        End If
        If CobQuyCach.Text = "L 90x90x10" Then
            txtTrongLuongM.Text = 13.4
        End If
        If CobQuyCach.Text = "L 100x100x8" Then
            txtTrongLuongM.Text = 12.2
        End If
        If CobQuyCach.Text = "L 100x100x10" Then
            ' Whole-number literals such as 15 convert to text without a decimal part, so the box
            ' shows 15, not 15.0.
            txtTrongLuongM.Text = 15
        End If
        If CobQuyCach.Text = "L 100x100x12" Then
            txtTrongLuongM.Text = 17.8
        End If
        If CobQuyCach.Text = "L 120x120x8" Then
            txtTrongLuongM.Text = 14.7
        End If
        If CobQuyCach.Text = "L 120x120x10" Then
            txtTrongLuongM.Text = 18.2
        End If
        If CobQuyCach.Text = "L 120x120x12" Then
            txtTrongLuongM.Text = 21.6
        End If
        If CobQuyCach.Text = "L 125x125x8" Then
            txtTrongLuongM.Text = 15.3
        End If
        If CobQuyCach.Text = "L 125x125x10" Then
            txtTrongLuongM.Text = 19
        End If
        If CobQuyCach.Text = "L 125x125x12" Then
            txtTrongLuongM.Text = 22.6
        End If
        If CobQuyCach.Text = "L 150x150x10" Then
            txtTrongLuongM.Text = 23
        End If
        If CobQuyCach.Text = "L 150x150x12" Then
            txtTrongLuongM.Text = 27.3
        End If
        If CobQuyCach.Text = "L 150x150x15" Then
            txtTrongLuongM.Text = 33.8
        End If
        If CobQuyCach.Text = "L 180x180x15" Then
            txtTrongLuongM.Text = 40.9
        End If
        If CobQuyCach.Text = "L 180x180x18" Then
            txtTrongLuongM.Text = 48.6
        End If
        ' The blocks are ordered by designation, not by weight, and weight does not rise with the
        ' first number alone. L 200x200x16 gives 48.5, just below the 48.6 of L 180x180x18 above
        ' it.
        If CobQuyCach.Text = "L 200x200x16" Then
            txtTrongLuongM.Text = 48.5
        End If
        If CobQuyCach.Text = "L 200x200x20" Then
            txtTrongLuongM.Text = 59.9
        End If
        If CobQuyCach.Text = "L 200x200x24" Then
            txtTrongLuongM.Text = 71.1
        End If
        If CobQuyCach.Text = "L 250x250x28" Then
            txtTrongLuongM.Text = 104
        End If
        If CobQuyCach.Text = "L 250x250x35" Then
            txtTrongLuongM.Text = 128
        End If
        ' Designations of the form L axbxt, with two different first numbers, begin here and
        ' continue to L 200x150x25, ordered by the first number, then the second, then the last.
        ' Several share a weight with each other or with entries above: L 120x80x8, L 125x75x8 and
        ' L 135x65x8 all give 12.2, as do L 90x90x9 and L 100x100x8. The table is keyed only on
        ' the exact string, so equal weights do not conflict.
        If CobQuyCach.Text = "L 30x20x3" Then
            txtTrongLuongM.Text = 1.12
        End If
        If CobQuyCach.Text = "L 30x20x4" Then
            txtTrongLuongM.Text = 1.46
        End If
        If CobQuyCach.Text = "L 40x20x4" Then
            txtTrongLuongM.Text = 1.77
        End If
        If CobQuyCach.Text = "L 40x25x4" Then
            txtTrongLuongM.Text = 1.93
        End If
        If CobQuyCach.Text = "L 45x30x5" Then
            txtTrongLuongM.Text = 2.76
        End If
        If CobQuyCach.Text = "L 50x30x4" Then
            txtTrongLuongM.Text = 2.41
        End If
        If CobQuyCach.Text = "L 50x30x5" Then
            txtTrongLuongM.Text = 2.96
        End If
        If CobQuyCach.Text = "L 50x40x5" Then
            txtTrongLuongM.Text = 3.36
        End If
        ' L 60x30x5 gives the same 3.36 as L 50x40x5 just above, so the weight box alone cannot
        ' tell which of the two was chosen.
        If CobQuyCach.Text = "L 60x30x5" Then
            txtTrongLuongM.Text = 3.36
        End If
        If CobQuyCach.Text = "L 60x30x6" Then
            txtTrongLuongM.Text = 3.98
        End If
        If CobQuyCach.Text = "L 60x40x5" Then
            txtTrongLuongM.Text = 3.76
        End If
        If CobQuyCach.Text = "L 60x40x6" Then
            txtTrongLuongM.Text = 4.46
        End If
        If CobQuyCach.Text = "L 60x50x6" Then
            txtTrongLuongM.Text = 4.93
        End If
        If CobQuyCach.Text = "L 60x50x8" Then
            txtTrongLuongM.Text = 6.44
        End If
        If CobQuyCach.Text = "L 65x50x5" Then
            txtTrongLuongM.Text = 4.35
        End If
        If CobQuyCach.Text = "L 65x50x6" Then
            txtTrongLuongM.Text = 5.16
        End If
        If CobQuyCach.Text = "L 65x50x8" Then
            txtTrongLuongM.Text = 6.75
        End If
        If CobQuyCach.Text = "L 70x50x6" Then
            txtTrongLuongM.Text = 5.41
        End If
        If CobQuyCach.Text = "L 70x50x7" Then
            txtTrongLuongM.Text = 6.25
        End If
        If CobQuyCach.Text = "L 75x50x6" Then
            txtTrongLuongM.Text = 5.65
        End If
        If CobQuyCach.Text = "L 75x50x8" Then
            txtTrongLuongM.Text = 7.39
        End If
        If CobQuyCach.Text = "L 80x40x6" Then
            txtTrongLuongM.Text = 5.41
        End If
        If CobQuyCach.Text = "L 80x40x8" Then
            txtTrongLuongM.Text = 7.07
        End If
        If CobQuyCach.Text = "L 80x60x6" Then
            txtTrongLuongM.Text = 6.37
        End If
        If CobQuyCach.Text = "L 80x60x7" Then
            txtTrongLuongM.Text = 7.36
        End If
        If CobQuyCach.Text = "L 80x60x8" Then
            txtTrongLuongM.Text = 8.34
        End If
        If CobQuyCach.Text = "L 90x60x8" Then
            txtTrongLuongM.Text = 8.97
        End If
        If CobQuyCach.Text = "L 90x65x6" Then
            txtTrongLuongM.Text = 7.07
        End If
        If CobQuyCach.Text = "L 90x65x8" Then
            txtTrongLuongM.Text = 9.29
        End If
        If CobQuyCach.Text = "L 90x75x8" Then
            txtTrongLuongM.Text = 9.91
        End If
        ' Within one pair of leg sizes the weight grows with the last number: L 90x75x8, L
        ' 90x75x10 and L 90x75x13 give 9.91, 12.2 and 15.6.
        If CobQuyCach.Text = "L 90x75x10" Then
            txtTrongLuongM.Text = 12.2
        End If
        If CobQuyCach.Text = "L 90x75x13" Then
            txtTrongLuongM.Text = 15.6
        End If
        If CobQuyCach.Text = "L 100x50x6" Then
            txtTrongLuongM.Text = 6.84
        End If
        If CobQuyCach.Text = "L 100x50x8" Then
            txtTrongLuongM.Text = 8.97
        End If
        If CobQuyCach.Text = "L 100x50x10" Then
            txtTrongLuongM.Text = 11
        End If
        If CobQuyCach.Text = "L 100x65x7" Then
            txtTrongLuongM.Text = 8.77
        End If
        If CobQuyCach.Text = "L 100x65x8" Then
            txtTrongLuongM.Text = 9.94
        End If
        If CobQuyCach.Text = "L 100x65x10" Then
            txtTrongLuongM.Text = 12.3
        End If
        If CobQuyCach.Text = "L 100x75x8" Then
            txtTrongLuongM.Text = 10.6
        End If
        If CobQuyCach.Text = "L 100x75x10" Then
            txtTrongLuongM.Text = 13
        End If
        If CobQuyCach.Text = "L 100x75x12" Then
            txtTrongLuongM.Text = 15.4
        End If
        If CobQuyCach.Text = "L 100x90x10" Then
            txtTrongLuongM.Text = 14.2
        End If
        If CobQuyCach.Text = "L 100x90x13" Then
            txtTrongLuongM.Text = 18.1
        End If
        If CobQuyCach.Text = "L 120x80x8" Then
            txtTrongLuongM.Text = 12.2
        End If
        If CobQuyCach.Text = "L 120x80x10" Then
            txtTrongLuongM.Text = 15
        End If
        If CobQuyCach.Text = "L 120x80x12" Then
            txtTrongLuongM.Text = 17.8
        End If
        If CobQuyCach.Text = "L 125x75x8" Then
            txtTrongLuongM.Text = 12.2
        End If
        If CobQuyCach.Text = "L 125x75x10" Then
            txtTrongLuongM.Text = 15
        End If
        If CobQuyCach.Text = "L 125x75x12" Then
            txtTrongLuongM.Text = 17.8
        End If
        If CobQuyCach.Text = "L 125x90x10" Then
            txtTrongLuongM.Text = 16.2
        End If
        If CobQuyCach.Text = "L 125x90x13" Then
            txtTrongLuongM.Text = 20.7
        End If
        If CobQuyCach.Text = "L 135x65x8" Then
            txtTrongLuongM.Text = 12.2
        End If
        If CobQuyCach.Text = "L 135x65x10" Then
            txtTrongLuongM.Text = 15
        End If
        If CobQuyCach.Text = "L 150x75x9" Then
            txtTrongLuongM.Text = 15.4
        End If
        If CobQuyCach.Text = "L 150x75x10" Then
            txtTrongLuongM.Text = 17
        End If
        If CobQuyCach.Text = "L 150x75x12" Then
            txtTrongLuongM.Text = 20.2
        End If
        If CobQuyCach.Text = "L 150x75x15" Then
            txtTrongLuongM.Text = 24.8
        End If
        If CobQuyCach.Text = "L 150x90x10" Then
            txtTrongLuongM.Text = 18.2
        End If
        If CobQuyCach.Text = "L 150x90x12" Then
            txtTrongLuongM.Text = 21.6
        End If
        If CobQuyCach.Text = "L 150x90x15" Then
            txtTrongLuongM.Text = 26.6
        End If
        If CobQuyCach.Text = "L 150x100x10" Then
            txtTrongLuongM.Text = 19
        End If
        If CobQuyCach.Text = "L 150x100x12" Then
            txtTrongLuongM.Text = 22.5
        End If
        If CobQuyCach.Text = "L 150x100x16" Then
            txtTrongLuongM.Text = 29.5
        End If
        If CobQuyCach.Text = "L 180x90x10" Then
            txtTrongLuongM.Text = 20.5
        End If
        If CobQuyCach.Text = "L 200x100x10" Then
            txtTrongLuongM.Text = 23
        End If
        If CobQuyCach.Text = "L 200x100x12" Then
            txtTrongLuongM.Text = 27.3
        End If
        If CobQuyCach.Text = "L 200x100x14" Then
            txtTrongLuongM.Text = 31.6
        End If
        If CobQuyCach.Text = "L 200x100x16" Then
            txtTrongLuongM.Text = 35.9
        End If
        If CobQuyCach.Text = "L 200x150x12" Then
            txtTrongLuongM.Text = 32
        End If
        If CobQuyCach.Text = "L 200x150x15" Then
            txtTrongLuongM.Text = 39.6
        End If
        If CobQuyCach.Text = "L 200x150x20" Then
            txtTrongLuongM.Text = 52
        End If
        If CobQuyCach.Text = "L 200x150x25" Then
            txtTrongLuongM.Text = 64
        End If
        ' U designations carry two numbers after the letter, from U 80x8 to U 400x59, and their
        ' weights rise along the list from 8.23 to 58.9. Nothing is parsed out of the string; the
        ' number written comes only from the literal in the matching block. Adding a new U size
        ' therefore means adding a new block with its own literal, whose string has to match
        ' exactly what CobQuyCach.Text will hold.
        If CobQuyCach.Text = "U 80x8" Then
            txtTrongLuongM.Text = 8.23
        End If
        If CobQuyCach.Text = "U 100x10" Then
            txtTrongLuongM.Text = 10.3
        End If
        If CobQuyCach.Text = "U 120x12" Then
            txtTrongLuongM.Text = 12.5
        End If
        If CobQuyCach.Text = "U 140x15" Then
            txtTrongLuongM.Text = 15
        End If
        If CobQuyCach.Text = "U 160x18" Then
            txtTrongLuongM.Text = 18.2
        End If
        If CobQuyCach.Text = "U 180x21" Then
            txtTrongLuongM.Text = 21.3
        End If
        If CobQuyCach.Text = "U 200x25" Then
            txtTrongLuongM.Text = 25.2
        End If
        If CobQuyCach.Text = "U 220x29" Then
            txtTrongLuongM.Text = 28.7
        End If
        If CobQuyCach.Text = "U 250x34" Then
            txtTrongLuongM.Text = 33.9
        End If
        If CobQuyCach.Text = "U 300x45" Then
            txtTrongLuongM.Text = 45.2
        End If
        If CobQuyCach.Text = "U 350x52" Then
            txtTrongLuongM.Text = 51.8
        End If
        If CobQuyCach.Text = "U 400x59" Then
            txtTrongLuongM.Text = 58.9
        End If
        If CobQuyCach.Text = "I 80x6" Then
            txtTrongLuongM.Text = 6.03
        End If
        If CobQuyCach.Text = "I 100x8" Then
            txtTrongLuongM.Text = 8.57
        End If
        If CobQuyCach.Text = "I 120x12" Then
            txtTrongLuongM.Text = 11.5
        End If
        If CobQuyCach.Text = "I 140x15" Then
            txtTrongLuongM.Text = 14.8
        End If
        If CobQuyCach.Text = "I 160x18" Then
            txtTrongLuongM.Text = 18.5
        End If
        If CobQuyCach.Text = "I 180x23" Then
            txtTrongLuongM.Text = 22.7
        End If
        If CobQuyCach.Text = "I 200x27" Then
            txtTrongLuongM.Text = 27.2
        End If
        If CobQuyCach.Text = "I 220x32" Then
            txtTrongLuongM.Text = 32.1
        End If
        If CobQuyCach.Text = "I 240x36" Then
            txtTrongLuongM.Text = 36.4
        End If
        If CobQuyCach.Text = "I 250x38" Then
            txtTrongLuongM.Text = 38.4
        End If
        If CobQuyCach.Text = "I 270x41" Then
            txtTrongLuongM.Text = 41.3
        End If
        If CobQuyCach.Text = "I 300x46" Then
            txtTrongLuongM.Text = 45.8
        End If
        If CobQuyCach.Text = "I 350x56" Then
            txtTrongLuongM.Text = 58.8
        End If
        If CobQuyCach.Text = "I 400x66" Then
            txtTrongLuongM.Text = 65.5
        End If
        If CobQuyCach.Text = "I 450x76" Then
            txtTrongLuongM.Text = 76.1
        End If
        If CobQuyCach.Text = "I 500x91" Then
            txtTrongLuongM.Text = 91.2
        End If
        ' I 550x107 and I 600x131 write whole numbers, so the box shows 107 and 131 with no
        ' decimal part.
        If CobQuyCach.Text = "I 550x107" Then
            txtTrongLuongM.Text = 107
        End If
        If CobQuyCach.Text = "I 600x131" Then
            txtTrongLuongM.Text = 131
        End If
        ' H designations carry a single number and no x, from H 100 to H 250. A string such as H
        ' 100x20 would therefore fall through every test in the method and leave the box
        ' unchanged.
        If CobQuyCach.Text = "H 100" Then
            txtTrongLuongM.Text = 20
        End If
        If CobQuyCach.Text = "H 120" Then
            txtTrongLuongM.Text = 26.2
        End If
        If CobQuyCach.Text = "H 140" Then
            txtTrongLuongM.Text = 33.3
        End If
        If CobQuyCach.Text = "H 160" Then
            txtTrongLuongM.Text = 41.9
        End If
        If CobQuyCach.Text = "H 180" Then
            txtTrongLuongM.Text = 50.5
        End If
        If CobQuyCach.Text = "H 200" Then
            ' Example: the text H 200 sets the box to 60.3, while H 200 with a doubled space is a
            ' different string and matches nothing.
            txtTrongLuongM.Text = 60.3
        End If
        If CobQuyCach.Text = "H 220" Then
            txtTrongLuongM.Text = 70.4
        End If
        ' H 250 is the last entry. If the text matches none of the blocks, including this one, the
        ' method returns without touching the box.
        If CobQuyCach.Text = "H 250" Then
            txtTrongLuongM.Text = 85.6
        End If
    End Sub

#End Region

End Class
