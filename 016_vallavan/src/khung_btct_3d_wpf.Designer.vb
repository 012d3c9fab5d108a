Imports System.ComponentModel
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Microsoft.Office.Interop
Imports CadVb = sxLib.Sx_Lisp_VB
Imports CadSx = sxLib.Sx_CadSx
Imports Sx_F = sxLib.Sx_File
Imports sxLib
Imports sxLib.Sx_2D_Drawing.Sx_ArrayDrawingManager
Imports System.Windows.Controls.Primitives


Imports System.Windows.Media.Effects
Imports System.Windows.Media.Media3D
Imports Microsoft.Web.WebView2.Core



Partial Public Class KHUNG_BTCT_3D_WPF
    Inherits System.Windows.Window
    Implements System.Windows.Markup.IComponentConnector
    
    <System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("PresentationBuildTasks", "10.0.8.0")>  _
    Public Sub InitializeComponent() Implements System.Windows.Markup.IComponentConnector.InitializeComponent
        If _contentLoaded Then
            Return
        End If
        _contentLoaded = true
        Dim resourceLocater As System.Uri = New System.Uri("/sxCAD_NET10;component/14.%20mbkc/khung_btct_3d/khung_btct_3d_wpf.xaml", System.UriKind.Relative)
        
        'This call is required by the InitializeComponent method.
        System.Windows.Application.LoadComponent(Me, resourceLocater)
    End Sub
    
    Friend WithEvents btn_GetGridFromCAD As System.Windows.Controls.Button
    
    Friend WithEvents btn_AddBeam As System.Windows.Controls.Button
    
    Friend WithEvents btn_AddCol As System.Windows.Controls.Button
    
    Friend WithEvents btn_View3D As System.Windows.Controls.Button
    
    Friend WithEvents btn_ViewPlan As System.Windows.Controls.Button
    
    Friend WithEvents btn_PrevStory As System.Windows.Controls.Button
    
    Friend WithEvents btn_NextStory As System.Windows.Controls.Button
    
    Friend WithEvents btn_ApplyChanges As System.Windows.Controls.Button
    
    Friend WithEvents btn_ViewElev As System.Windows.Controls.Button
    
    Friend WithEvents chk_ShowCol As System.Windows.Controls.CheckBox
    
    Friend WithEvents chk_ShowBeam As System.Windows.Controls.CheckBox
    
    Friend WithEvents chk_ShowSlab As System.Windows.Controls.CheckBox
    
    Friend WithEvents chk_ShowGrid As System.Windows.Controls.CheckBox
    
    Friend WithEvents chk_ShowFoundation As System.Windows.Controls.CheckBox
    
    Friend WithEvents tabMain As System.Windows.Controls.TabControl
    
    Friend WithEvents tabAxes As System.Windows.Controls.TabControl
    
    Friend WithEvents txt_Xspacing As System.Windows.Controls.TextBox
    
    Friend WithEvents txt_Xname As System.Windows.Controls.TextBox
    
    Friend WithEvents dgX As System.Windows.Controls.DataGrid
    
    Friend WithEvents btn_XEdit As System.Windows.Controls.Button
    
    Friend WithEvents btn_XDel As System.Windows.Controls.Button
    
    Friend WithEvents btn_XDelAll As System.Windows.Controls.Button
    
    Friend WithEvents btn_XFromCAD As System.Windows.Controls.Button
    
    Friend WithEvents btn_XAdd As System.Windows.Controls.Button
    
    Friend WithEvents txt_XBeamB As System.Windows.Controls.TextBox
    
    Friend WithEvents txt_XBeamH As System.Windows.Controls.TextBox
    
    Friend WithEvents txt_Yspacing As System.Windows.Controls.TextBox
    
    Friend WithEvents txt_Yname As System.Windows.Controls.TextBox
    
    Friend WithEvents dgY As System.Windows.Controls.DataGrid
    
    Friend WithEvents btn_YEdit As System.Windows.Controls.Button
    
    Friend WithEvents btn_YDel As System.Windows.Controls.Button
    
    Friend WithEvents btn_YDelAll As System.Windows.Controls.Button
    
    Friend WithEvents btn_YFromCAD As System.Windows.Controls.Button
    
    Friend WithEvents btn_YAdd As System.Windows.Controls.Button
    
    Friend WithEvents txt_YBeamB As System.Windows.Controls.TextBox
    
    Friend WithEvents txt_YBeamH As System.Windows.Controls.TextBox
    
    Friend WithEvents txt_Zspacing As System.Windows.Controls.TextBox
    
    Friend WithEvents txt_Zname As System.Windows.Controls.TextBox
    
    Friend WithEvents dgZ As System.Windows.Controls.DataGrid
    
    Friend WithEvents btn_ZEdit As System.Windows.Controls.Button
    
    Friend WithEvents btn_ZDel As System.Windows.Controls.Button
    
    Friend WithEvents btn_ZDelAll As System.Windows.Controls.Button
    
    Friend WithEvents btn_ZFromCAD As System.Windows.Controls.Button
    
    Friend WithEvents btn_ZAdd As System.Windows.Controls.Button
    
    Friend WithEvents txt_ZColB As System.Windows.Controls.TextBox
    
    Friend WithEvents txt_ZColH As System.Windows.Controls.TextBox
    
    Friend WithEvents txt_SlabThick As System.Windows.Controls.TextBox
    
    Friend WithEvents txt_Scale As System.Windows.Controls.TextBox
    
    Friend WithEvents lbl_TextHeight As System.Windows.Controls.TextBlock
    
    Friend WithEvents cbo_ExportStory As System.Windows.Controls.ComboBox
    
    Friend WithEvents btn_CaptureImage As System.Windows.Controls.Button
    
    Friend WithEvents btnBoTriDam As System.Windows.Controls.Button
    
    Friend WithEvents btnThietKeCot As System.Windows.Controls.Button
    
    Friend WithEvents btnThietKeMong As System.Windows.Controls.Button
    
    Friend WithEvents chk_SlabFullConcrete As System.Windows.Controls.CheckBox
    
    Friend WithEvents chk_ColToDamBot As System.Windows.Controls.CheckBox
    
    Friend WithEvents chk_DimCol As System.Windows.Controls.CheckBox
    
    Friend WithEvents webView3D As Microsoft.Web.WebView2.Wpf.WebView2
    
    Friend WithEvents lbl_Status As System.Windows.Controls.TextBlock
    
    Friend WithEvents lbl_ModelInfo As System.Windows.Controls.TextBlock
End Class
