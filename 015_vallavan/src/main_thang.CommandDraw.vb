' Registers the AutoCAD command VCT_SXCAD, which shows this form as a modal dialog, and handles
' the form's draw button. A click runs Khoi_Tao_sxcad, then asks an Active_main form through
' Kiem_Tra_Ban_Quyen99 whether to go on. On False, that form is shown modally instead; on True,
' Ve_Thang_Bo runs and a message is written to the active editor.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Partial Public Class main_thang
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' These controls are declared WithEvents so that handlers with Handles clauses can bind to
    ''' them.
    ''' </summary>
    Friend WithEvents tsb_zalo As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsb_facebook As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ToolStripSeparator6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsb_youtube As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsb_web As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ToolStripSeparator8 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TS_sl_excel As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsb_cad As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ToolStripSeparator7 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents txt_BBac As System.Windows.Forms.TextBox
    Friend WithEvents LinkLabel1 As System.Windows.Forms.LinkLabel
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents bTKL_cad As System.Windows.Forms.Button

    ''' <summary>
    ''' Each command call builds a new form, and ShowModalDialog blocks until it closes, so Dispose
    ''' runs only after the user is done with it.
    ''' </summary>
    <CommandMethod("VCT_SXCAD")> Public Sub VeThang()
        Dim frm As New main_thang
        Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(frm)
        frm.Dispose()

    End Sub

    Private Sub btnVe_Click(sender As Object, e As EventArgs) Handles btnVe.Click
        Khoi_Tao_sxcad()

        Dim frm As New Active_main
        Dim A_key As Boolean = frm.Kiem_Tra_Ban_Quyen99()
        ' When the check returns False, drawing is skipped entirely and the Active_main form is
        ' shown in its place.
        If A_key = False Then
            Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(frm)
        Else
            Ve_Thang_Bo()

            ' The message goes to the document that is active when drawing finishes.
            Dim ed As Editor = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor
            ed.WriteMessage(vbLf & "sxCAD chúc bạn làm việc hiệu quả *_*")
        End If

    End Sub


End Class
