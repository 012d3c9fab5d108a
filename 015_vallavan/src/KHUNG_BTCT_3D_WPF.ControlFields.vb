Imports System.Windows.Controls

Partial Public Class KHUNG_BTCT_3D_WPF
    Inherits System.Windows.Window

    '''<summary>
    '''btn_GetGridFromCAD control.
    '''</summary>
    Friend WithEvents btn_GetGridFromCAD As System.Windows.Controls.Button

    '''<summary>
    '''btn_AddBeam control.
    '''</summary>
    Friend WithEvents btn_AddBeam As System.Windows.Controls.Button

    '''<summary>
    '''btn_AddCol control.
    '''</summary>
    Friend WithEvents btn_AddCol As System.Windows.Controls.Button

    '''<summary>
    '''btn_View3D control.
    '''</summary>
    Friend WithEvents btn_View3D As System.Windows.Controls.Button

    '''<summary>
    '''btn_PrevStory control.
    '''</summary>
    Friend WithEvents btn_PrevStory As System.Windows.Controls.Button

    '''<summary>
    '''btn_NextStory control.
    '''</summary>
    Friend WithEvents btn_NextStory As System.Windows.Controls.Button

    '''<summary>
    '''tabMain control.
    '''</summary>
    Friend WithEvents tabMain As System.Windows.Controls.TabControl

    '''<summary>
    '''tabAxes control.
    '''</summary>
    Friend WithEvents tabAxes As System.Windows.Controls.TabControl

    '''<summary>
    '''btn_XEdit control.
    '''</summary>
    Friend WithEvents btn_XEdit As System.Windows.Controls.Button

    '''<summary>
    '''btn_XDel control.
    '''</summary>
    Friend WithEvents btn_XDel As System.Windows.Controls.Button

    '''<summary>
    '''btn_XDelAll control.
    '''</summary>
    Friend WithEvents btn_XDelAll As System.Windows.Controls.Button

    '''<summary>
    '''btn_XFromCAD control.
    '''</summary>
    Friend WithEvents btn_XFromCAD As System.Windows.Controls.Button

    '''<summary>
    '''btn_XAdd control.
    '''</summary>
    Friend WithEvents btn_XAdd As System.Windows.Controls.Button

    '''<summary>
    '''btn_YEdit control.
    '''</summary>
    Friend WithEvents btn_YEdit As System.Windows.Controls.Button

    '''<summary>
    '''btn_YDel control.
    '''</summary>
    Friend WithEvents btn_YDel As System.Windows.Controls.Button

    '''<summary>
    '''btn_YDelAll control.
    '''</summary>
    Friend WithEvents btn_YDelAll As System.Windows.Controls.Button

    '''<summary>
    '''btn_YFromCAD control.
    '''</summary>
    Friend WithEvents btn_YFromCAD As System.Windows.Controls.Button

    '''<summary>
    '''btn_YAdd control.
    '''</summary>
    Friend WithEvents btn_YAdd As System.Windows.Controls.Button

    '''<summary>
    '''btn_ZEdit control.
    '''</summary>
    Friend WithEvents btn_ZEdit As System.Windows.Controls.Button

    '''<summary>
    '''btn_ZDel control.
    '''</summary>
    Friend WithEvents btn_ZDel As System.Windows.Controls.Button

    '''<summary>
    '''btn_ZDelAll control.
    '''</summary>
    Friend WithEvents btn_ZDelAll As System.Windows.Controls.Button

    '''<summary>
    '''btn_ZFromCAD control.
    '''</summary>
    Friend WithEvents btn_ZFromCAD As System.Windows.Controls.Button

    '''<summary>
    '''btn_ZAdd control.
    '''</summary>
    Friend WithEvents btn_ZAdd As System.Windows.Controls.Button

    '''<summary>
    '''btn_CaptureImage control.
    '''</summary>
    Friend WithEvents btn_CaptureImage As System.Windows.Controls.Button

    '''<summary>
    '''btnBoTriDam control.
    '''</summary>
    Friend WithEvents btnBoTriDam As System.Windows.Controls.Button

    '''<summary>
    '''btnThietKeCot control.
    '''</summary>
    Friend WithEvents btnThietKeCot As System.Windows.Controls.Button

    '''<summary>
    '''btnThietKeMong control.
    '''</summary>
    Friend WithEvents btnThietKeMong As System.Windows.Controls.Button

    '''<summary>
    '''chk_SlabFullConcrete control.
    '''</summary>
    Friend WithEvents chk_SlabFullConcrete As System.Windows.Controls.CheckBox

End Class
