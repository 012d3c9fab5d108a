' Lets the user select dimension, line and block-reference entities in the active AutoCAD drawing,
' totals wall quantities from that selection, and hands a non-empty summary to Lay_khoi_luong_MB.
' The declared text columns make up the form's quantity grid.
Imports System.Data
Imports System.Data.SqlClient
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Environment
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Partial Public Class frm_Tuong_Khoi_Luong
    Inherits Form

#Region " Windows Form Designer generated code "
    ''' <summary>
    ''' Text columns of the form's quantity grid.
    ''' </summary>
    Friend WithEvents Mahieu As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents NoiDung As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DonVi As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Cong As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dongia As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents thanhtien As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ten As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents sl As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Dai As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents rong As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents cao As System.Windows.Forms.DataGridViewTextBoxColumn
#End Region
    Public Sub btn_lay_khoi_luong_Click(sender As Object, e As EventArgs) Handles btn_lay_khoi_luong.Click
        Dim ed As Editor = Curs.Editor
        ' The filter pairs DXF group code 0 (entity type) with a wildcard list matching types
        ' containing "dim", types ending in "line", and INSERT.
        Dim ents As List(Of ObjectId) = Mat_Bang_Dam.EDs.Select(ed, New Object() {0, "*dim*,*line,INSERT"})
        ' An empty selection ends here before the document is locked.
        If ents.Count = 0 Then Return
        ' Using releases the document lock even if the totals throw.
        Using Curs.Document.LockDocument()
            Dim sumary As Mat_Bang_Dam.FloorSumary = Mat_Bang_Tuong.TinhKLTuongExts.TongHopKLTuong(ents, False)
            ' An empty summary leaves the grid untouched.
            If sumary.Count > 0 Then
                Lay_khoi_luong_MB(sumary)
            End If
        End Using

    End Sub
End Class
