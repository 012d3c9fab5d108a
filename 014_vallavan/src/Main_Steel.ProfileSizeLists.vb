' Fills the CobQuyCach combo box with fixed lists of steel profile size strings, one routine per
' profile family, and switches between those lists when one of the L, I, U or H controls raises
' CheckedChanged. Each handler calls HienImg, empties the combo box, sets its text to the first
' size of the family it is about to load, and then calls the matching fill routine. Setting that
' text raises CobQuyCach.TextChanged, which reruns TrongluongThanh, TinhTrongLuongCK and
' TinhTongChieuDaiThanh, so a family switch immediately triggers a recalculation. The fill
' routines only append and never clear, so they depend on the handlers clearing the list first.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports System.Data.OleDb
Partial Public Class Main_Steel
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Appends the L sizes in two ordered runs and ends with one entry that has no dimensions, the
    ''' same last entry every family list gets.
    ''' </summary>
    Public Sub Thep_L()
        ' In the first run the first two numbers are equal, and entries ascend by that number and
        ' then by the third (20x20x3, 20x20x4, 25x25x3 and so on up to 250x250x35).
        CobQuyCach.Items.Add("L 20x20x3")
        CobQuyCach.Items.Add("L 20x20x4")
        CobQuyCach.Items.Add("L 25x25x3")
        CobQuyCach.Items.Add("L 25x25x4")
        CobQuyCach.Items.Add("L 30x30x3")
        CobQuyCach.Items.Add("L 30x30x4")
        CobQuyCach.Items.Add("L 35x35x4")
        CobQuyCach.Items.Add("L 35x35x5")
        CobQuyCach.Items.Add("L 40x40x3")
        CobQuyCach.Items.Add("L 40x40x4")
        CobQuyCach.Items.Add("L 40x40x5")
        CobQuyCach.Items.Add("L 45x45x4")
        CobQuyCach.Items.Add("L 45x45x5")
        CobQuyCach.Items.Add("L 50x50x4")
        CobQuyCach.Items.Add("L 50x50x5")
        CobQuyCach.Items.Add("L 50x50x6")
        CobQuyCach.Items.Add("L 60x60x5")
        CobQuyCach.Items.Add("L 60x60x6")
        CobQuyCach.Items.Add("L 60x60x8")
        CobQuyCach.Items.Add("L 65x65x6")
        CobQuyCach.Items.Add("L 65x65x8")
        CobQuyCach.Items.Add("L 70x70x6")
        CobQuyCach.Items.Add("L 70x70x7")
        CobQuyCach.Items.Add("L 75x75x6")
        CobQuyCach.Items.Add("L 75x75x8")
        CobQuyCach.Items.Add("L 80x80x6")
        CobQuyCach.Items.Add("L 80x80x8")
        CobQuyCach.Items.Add("L 80x80x10")
        CobQuyCach.Items.Add("L 90x90x7")
        CobQuyCach.Items.Add("L 90x90x8")
        CobQuyCach.Items.Add("L 90x90x9")
        CobQuyCach.Items.Add("L 90x90x10")
        CobQuyCach.Items.Add("L 100x100x8")
        CobQuyCach.Items.Add("L 100x100x10")
        CobQuyCach.Items.Add("L 100x100x12")
        CobQuyCach.Items.Add("L 120x120x8")
        CobQuyCach.Items.Add("L 120x120x10")
        CobQuyCach.Items.Add("L 120x120x12")
        CobQuyCach.Items.Add("L 125x125x8")
        CobQuyCach.Items.Add("L 125x125x10")
        CobQuyCach.Items.Add("L 125x125x12")
        CobQuyCach.Items.Add("L 150x150x10")
        CobQuyCach.Items.Add("L 150x150x12")
        CobQuyCach.Items.Add("L 150x150x15")
        CobQuyCach.Items.Add("L 180x180x15")
        CobQuyCach.Items.Add("L 180x180x18")
        CobQuyCach.Items.Add("L 200x200x16")
        CobQuyCach.Items.Add("L 200x200x20")
        CobQuyCach.Items.Add("L 200x200x24")
        CobQuyCach.Items.Add("L 250x250x28")
        CobQuyCach.Items.Add("L 250x250x35")
        ' The second run starts here: the first two numbers differ, and entries ascend by the
        ' first number, then the second, then the third (30x20x3 through 200x150x25).
        CobQuyCach.Items.Add("L 30x20x3")
        CobQuyCach.Items.Add("L 30x20x4")
        CobQuyCach.Items.Add("L 40x20x4")
        CobQuyCach.Items.Add("L 40x25x4")
        CobQuyCach.Items.Add("L 45x30x5")
        CobQuyCach.Items.Add("L 50x30x4")
        CobQuyCach.Items.Add("L 50x30x5")
        CobQuyCach.Items.Add("L 50x40x5")
        CobQuyCach.Items.Add("L 60x30x5")
        CobQuyCach.Items.Add("L 60x30x6")
        CobQuyCach.Items.Add("L 60x40x5")
        CobQuyCach.Items.Add("L 60x40x6")
        CobQuyCach.Items.Add("L 60x50x6")
        CobQuyCach.Items.Add("L 60x50x8")
        CobQuyCach.Items.Add("L 65x50x5")
        CobQuyCach.Items.Add("L 65x50x6")
        CobQuyCach.Items.Add("L 65x50x8")
        CobQuyCach.Items.Add("L 70x50x6")
        CobQuyCach.Items.Add("L 70x50x7")
        CobQuyCach.Items.Add("L 75x50x6")
        CobQuyCach.Items.Add("L 75x50x8")
        CobQuyCach.Items.Add("L 80x40x6")
        CobQuyCach.Items.Add("L 80x40x8")
        CobQuyCach.Items.Add("L 80x60x6")
        CobQuyCach.Items.Add("L 80x60x7")
        CobQuyCach.Items.Add("L 80x60x8")
        CobQuyCach.Items.Add("L 90x60x8")
        CobQuyCach.Items.Add("L 90x65x6")
        CobQuyCach.Items.Add("L 90x65x8")
        CobQuyCach.Items.Add("L 90x75x8")
        CobQuyCach.Items.Add("L 90x75x10")
        CobQuyCach.Items.Add("L 90x75x13")
        CobQuyCach.Items.Add("L 100x50x6")
        CobQuyCach.Items.Add("L 100x50x8")
        CobQuyCach.Items.Add("L 100x50x10")
        CobQuyCach.Items.Add("L 100x65x7")
        CobQuyCach.Items.Add("L 100x65x8")
        CobQuyCach.Items.Add("L 100x65x10")
        CobQuyCach.Items.Add("L 100x75x8")
        CobQuyCach.Items.Add("L 100x75x10")
        CobQuyCach.Items.Add("L 100x75x12")
        CobQuyCach.Items.Add("L 100x90x10")
        CobQuyCach.Items.Add("L 100x90x13")
        CobQuyCach.Items.Add("L 120x80x8")
        CobQuyCach.Items.Add("L 120x80x10")
        CobQuyCach.Items.Add("L 120x80x12")
        CobQuyCach.Items.Add("L 125x75x8")
        CobQuyCach.Items.Add("L 125x75x10")
        CobQuyCach.Items.Add("L 125x75x12")
        CobQuyCach.Items.Add("L 125x90x10")
        CobQuyCach.Items.Add("L 125x90x13")
        CobQuyCach.Items.Add("L 135x65x8")
        CobQuyCach.Items.Add("L 135x65x10")
        CobQuyCach.Items.Add("L 150x75x9")
        CobQuyCach.Items.Add("L 150x75x10")
        CobQuyCach.Items.Add("L 150x75x12")
        CobQuyCach.Items.Add("L 150x75x15")
        CobQuyCach.Items.Add("L 150x90x10")
        CobQuyCach.Items.Add("L 150x90x12")
        CobQuyCach.Items.Add("L 150x90x15")
        CobQuyCach.Items.Add("L 150x100x10")
        CobQuyCach.Items.Add("L 150x100x12")
        CobQuyCach.Items.Add("L 150x100x16")
        CobQuyCach.Items.Add("L 180x90x10")
        CobQuyCach.Items.Add("L 200x100x10")
        CobQuyCach.Items.Add("L 200x100x12")
        CobQuyCach.Items.Add("L 200x100x14")
        CobQuyCach.Items.Add("L 200x100x16")
        CobQuyCach.Items.Add("L 200x150x12")
        CobQuyCach.Items.Add("L 200x150x15")
        CobQuyCach.Items.Add("L 200x150x20")
        CobQuyCach.Items.Add("L 200x150x25")
        ' This is the only entry without dimensions, so any code that parses the selected text
        ' into numbers has to handle it separately.
        CobQuyCach.Items.Add("Khác")
    End Sub
    Public Sub ThepI()
        CobQuyCach.Items.Add("I 80x6")
        CobQuyCach.Items.Add("I 100x8")
        CobQuyCach.Items.Add("I 120x12")
        CobQuyCach.Items.Add("I 140x15")
        CobQuyCach.Items.Add("I 160x18")
        CobQuyCach.Items.Add("I 180x23")
        CobQuyCach.Items.Add("I 200x27")
        CobQuyCach.Items.Add("I 220x32")
        CobQuyCach.Items.Add("I 240x36")
        CobQuyCach.Items.Add("I 250x38")
        CobQuyCach.Items.Add("I 270x41")
        CobQuyCach.Items.Add("I 300x46")
        CobQuyCach.Items.Add("I 350x56")
        CobQuyCach.Items.Add("I 400x66")
        CobQuyCach.Items.Add("I 450x76")
        CobQuyCach.Items.Add("I 500x91")
        CobQuyCach.Items.Add("I 550x107")
        CobQuyCach.Items.Add("I 600x131")
        CobQuyCach.Items.Add("Khác")
    End Sub
    ''' <summary>
    ''' U sizes follow the same pattern as I, with both numbers ascending from 80x8 to 400x59.
    ''' </summary>
    Public Sub ThepU()
        CobQuyCach.Items.Add("U 80x8")
        CobQuyCach.Items.Add("U 100x10")
        CobQuyCach.Items.Add("U 120x12")
        CobQuyCach.Items.Add("U 140x15")
        CobQuyCach.Items.Add("U 160x18")
        CobQuyCach.Items.Add("U 180x21")
        CobQuyCach.Items.Add("U 200x25")
        CobQuyCach.Items.Add("U 220x29")
        CobQuyCach.Items.Add("U 250x34")
        CobQuyCach.Items.Add("U 300x45")
        CobQuyCach.Items.Add("U 350x52")
        CobQuyCach.Items.Add("U 400x59")
        CobQuyCach.Items.Add("Khác")
    End Sub

    ''' <summary>
    ''' H entries carry a single number, ascending from 100 to 250.
    ''' </summary>
    Public Sub Thep_H()
        CobQuyCach.Items.Add("H 100")
        CobQuyCach.Items.Add("H 120")
        CobQuyCach.Items.Add("H 140")
        CobQuyCach.Items.Add("H 160")
        CobQuyCach.Items.Add("H 180")
        CobQuyCach.Items.Add("H 200")
        CobQuyCach.Items.Add("H 220")
        CobQuyCach.Items.Add("H 250")
        CobQuyCach.Items.Add("Khác")
    End Sub
    ''' <summary>
    ''' The handler never reads the Checked state, so it also runs when L becomes unchecked. When
    ''' switching between families, the list shown is the one loaded by the handler that runs last.
    ''' </summary>
    Private Sub L_CheckedChanged_1(sender As Object, e As EventArgs) Handles L.CheckedChanged
        ' HienImg runs first, before the list is changed.
        HienImg()
        ' The fill routines only call Items.Add, so without this clear a switch would stack the
        ' new family on top of the old one and repeat entries after repeated switches.
        CobQuyCach.Items.Clear()
        ' The default text matches the first entry that thep_L adds. The assignment raises
        ' TextChanged, so the recalculation runs here, while the item list is still empty.
        CobQuyCach.Text = "L 20x20x3"
        ' VB names are case-insensitive, so thep_L binds to Thep_L.
        thep_L()
    End Sub

    Private Sub I_CheckedChanged(sender As Object, e As EventArgs) Handles I.CheckedChanged
        HienImg()
        CobQuyCach.Items.Clear()
        ' Matches the first entry ThepI adds, and the recalculation fires before the list is
        ' refilled.
        CobQuyCach.Text = "I 80x6"
        thepI()
    End Sub

    ''' <summary>
    ''' Follows the same sequence as the other handlers, loading the U list.
    ''' </summary>
    Private Sub U_CheckedChanged(sender As Object, e As EventArgs) Handles U.CheckedChanged
        HienImg()
        CobQuyCach.Items.Clear()
        ' Matches the first entry that ThepU adds.
        CobQuyCach.Text = "U 80x8"
        thepU()
    End Sub

    ''' <summary>
    ''' Follows the same sequence, loading the H list. Here the call uses the exact casing of
    ''' Thep_H.
    ''' </summary>
    Private Sub H_CheckedChanged(sender As Object, e As EventArgs) Handles H.CheckedChanged
        HienImg()
        CobQuyCach.Items.Clear()
        ' Matches the first entry that Thep_H adds.
        CobQuyCach.Text = "H 100"
        Thep_H()
    End Sub

    ''' <summary>
    ''' This runs on every text change, whether from typing, from picking a list item, or from a
    ''' handler's default assignment. The three calculations always run in this fixed order.
    ''' </summary>
    Private Sub CobQuyCach_TextChanged(sender As Object, e As EventArgs) Handles CobQuyCach.TextChanged
        TrongluongThanh()
        TinhTrongLuongCK()
        TinhTongChieuDaiThanh()
    End Sub
End Class
