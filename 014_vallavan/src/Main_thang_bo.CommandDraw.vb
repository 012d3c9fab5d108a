Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Colors
Imports acadApp = Autodesk.AutoCAD.ApplicationServices.Application
Imports System.Runtime.InteropServices
Imports Autodesk.AutoCAD.GraphicsInterface
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports System.Math
Imports System.ComponentModel


Partial Public Class Main_thang_bo
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Registers the AutoCAD command VCT_VALLAVAN1, which opens a new stair dialog on each run.
    ''' </summary>
    <CommandMethod("VCT_VALLAVAN1")> _
    Public Sub VeThang()
        Using main As New Main_thang_bo()
            ' ShowModalDialog blocks the command until the dialog closes, with the AutoCAD window as
            ' owner.
            acadApp.ShowModalDialog(main)
        End Using
    End Sub
    Private Sub btnVe_Click(sender As System.Object, e As System.EventArgs) Handles btnVe.Click

        Dim ktbq As New Active_main
        ' Nothing is drawn unless this check returns True.
        Dim kt As Boolean = ktbq.Kiem_Tra_Ban_Quyen99
        If kt = True Then
            'thực hiện từ đây
            Me.Hide() 'ẩn form Main hiện tại
            ' The environment and dimension styles are set up before Ve_ThangBo so the stair is
            ' drawn with them.
            Call Khoi_Tao_Moi_Truong_Do_Hoa_LT()
            Call Create_Dim_Style_Sub()

            Call Ve_ThangBo()

            'Kết thúc chương trình (Ko đc bỏ đoạn code này vào)
            Dim doc2 As Document = Core.Application.DocumentManager.MdiActiveDocument
            Dim ed2 As Editor = doc2.Editor
            ed2.WriteMessage(vbLf & "Cảm ơn bạn đã sử dụng vallaVan!")
            ' Layer colours are set only after the stair is drawn.
            Call SetLayerColor_SETUP()

        Else
            ' On a failed check, the activation dialog opens modally and the stair dialog stays
            ' visible.
            Dim active1 As New Active_main
            acadApp.ShowModalDialog(active1)
        End If


    End Sub

End Class
