' Keeps the txt_B1 field in step with three option controls, opens a web playlist from a link
' label, and shifts line endpoints by an origin before drawing them. Each of the three option
' handlers only calls mong_lech_can, which reads all the checked states again and rewrites txt_B1,
' so the outcome depends on the current states, not on which control raised the event.
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.ApplicationServices
Imports System.Math
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Colors
Imports cls = Autodesk.AutoCAD.Colors
Imports System.EventArgs
Imports System.Object
Imports acdb = Autodesk.AutoCAD.Internal
Imports Autodesk.AutoCAD.GraphicsInterface
Imports Autodesk.AutoCAD.Internal.Utils
Imports System.ArgumentException
Imports System.NotSupportedException
Imports acgi = Autodesk.AutoCAD.GraphicsInterface
Imports System.IO.Directory
Imports System.IO.Path
Imports System.IO.File
Imports MySql.Data.MySqlClient
Imports ExcelDataReader
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AutoCAD.DatabaseServices.TransactionManager

Imports System.Reflection.Missing
Imports vallavan.mdlMongBang
Partial Public Class Main_mong_bang
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Adds Xo to both X values and Yo to both Y values, then hands the shifted endpoints and the
    ''' string la to Addline; for example X1=100 with Xo=5000 draws from X=5100.
    ''' </summary>
    Sub VeDoanThang(ByVal X1 As Integer, ByVal Y1 As Integer, ByVal X2 As Integer, ByVal Y2 As Integer, ByVal la As String, ByVal Xo As Integer, ByVal Yo As Integer)
        Addline((Xo + (X1)), (Yo + Y1), (Xo + (X2)), (Yo + Y2), la) 'line
    End Sub

    Private Sub cob_thep_bo_sung_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cob_thep_bo_sung.CheckedChanged

    End Sub
   
    Private Sub LinkLabel111_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel111.LinkClicked
        ' Marks the link as visited before the address is handed to Process.Start.
        LinkLabel111.LinkVisited = True
        ' Navigate to a URL.
        System.Diagnostics.Process.Start("https://www.youtube.com/playlist?list=PLAYLIST_ID")
    End Sub

    Private Sub GroupBox11_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GroupBox11.Enter

    End Sub

    Private Sub mc_thuong_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mc_thuong.CheckedChanged
        mong_lech_can()
    End Sub

    Private Sub mc_lech_trai_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mc_lech_trai.CheckedChanged
        mong_lech_can()
    End Sub

    Private Sub mc_lech_phai_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mc_lech_phai.CheckedChanged
        mong_lech_can()
    End Sub
    ''' <summary>
    ''' mc_lech_phai is tested first, so it wins if both are checked. It copies txtB and locks the
    ''' field, mc_lech_trai sets 0 and locks it, and any other state sets 700 and leaves it
    ''' editable.
    ''' </summary>
    Sub mong_lech_can()
        If mc_lech_phai.Checked = True Then
            txt_B1.Text = txtB.Text
            txt_B1.Enabled = False
        ElseIf mc_lech_trai.Checked = True Then
            txt_B1.Text = 0
            txt_B1.Enabled = False
        Else
            txt_B1.Text = 700
            txt_B1.Enabled = True
        End If

    End Sub

End Class
