' Declares the controls of the BeamSteelDesignForm window as Friend WithEvents fields, so that
' other parts of this partial class can attach handlers to them with Handles clauses. The fields
' fall into groups by prefix: SLAB, SUP, MBB, ABB, MTB, ATB and STI. Each group pairs input boxes
' or combo boxes with action buttons, and some groups also have a list box.
Imports System.Windows
Imports System.Windows.Controls

Namespace KHUNG_BTCT_3D

Partial Public Class BeamSteelDesignForm

    Inherits Window
    ''' <summary>
    ''' Each field is Nothing until a control is assigned to it. Because it is WithEvents, assigning
    ''' a different control moves any Handles-bound handlers from the old control to the new one.
    ''' </summary>
    Friend WithEvents txtSLAB_Hf1 As TextBox
    Friend WithEvents lblSLAB_Cf1 As TextBlock
    Friend WithEvents txtSLAB_Cf1 As TextBox
    Friend WithEvents lblSLAB_Hf2 As TextBlock
    Friend WithEvents txtSLAB_Hf2 As TextBox
    Friend WithEvents lblSLAB_Cf2 As TextBlock
    Friend WithEvents txtSLAB_Cf2 As TextBox
    Friend WithEvents butSLB_ApplyToAfter As Button
    Friend WithEvents butSLB_ApplyToAll As Button
    ''' <summary>
    ''' The SUP group pairs a current-support label and a type combo with text fields, a checkbox
    ''' and the ApplyToAfter and AutoLabel buttons.
    ''' </summary>
    Friend WithEvents lblCurrentSupport As TextBlock
    Friend WithEvents cboSUP_Type As ComboBox
    Friend WithEvents txtSUP_Cx As TextBox
    Friend WithEvents txtSUP_Dx As TextBox
    Friend WithEvents lblSUP_H As TextBlock
    Friend WithEvents txtSUP_H As TextBox
    Friend WithEvents chkSUP_HasTypical As CheckBox
    Friend WithEvents lblSUP_StirrupNum As TextBlock
    Friend WithEvents txtSUP_Stirrup_Num As TextBox
    Friend WithEvents txtSUP_Axis_Label As TextBox
    Friend WithEvents butSUP_ApplyToAfter As Button
    Friend WithEvents butSUP_AutoLabel As Button
    ''' <summary>
    ''' The MBB and MTB groups share one layout: Fi, SNode, ENode and Quantity combos, then Add,
    ''' AddReActive, Mod, Del and Clear buttons, then a list box named Bar.
    ''' </summary>
    Friend WithEvents cboMBB_Fi As ComboBox
    Friend WithEvents cboMBB_SNode As ComboBox
    Friend WithEvents cboMBB_ENode As ComboBox
    Friend WithEvents cboMBB_Quantity As ComboBox
    Friend WithEvents butMBB_Add As Button
    Friend WithEvents butMBB_AddReActive As Button
    Friend WithEvents butMBB_Mod As Button
    Friend WithEvents butMBB_Del As Button
    Friend WithEvents butMBB_Clear As Button
    Friend WithEvents lstMBB_Bar As ListBox
    ''' <summary>
    ''' The ABB and ATB groups add Loc, SType and EType combos to the layout used by MBB and MTB.
    ''' </summary>
    Friend WithEvents cboABB_Loc As ComboBox
    Friend WithEvents cboABB_Fi As ComboBox
    Friend WithEvents cboABB_SNode As ComboBox
    Friend WithEvents cboABB_SType As ComboBox
    Friend WithEvents cboABB_ENode As ComboBox
    Friend WithEvents cboABB_EType As ComboBox
    Friend WithEvents cboABB_Quantity As ComboBox
    Friend WithEvents butABB_Add As Button
    Friend WithEvents butABB_AddReActive As Button
    Friend WithEvents butABB_Mod As Button
    Friend WithEvents butABB_Del As Button
    Friend WithEvents butABB_Clear As Button
    Friend WithEvents lstABB_Bar As ListBox
    Friend WithEvents cboMTB_Fi As ComboBox
    Friend WithEvents cboMTB_SNode As ComboBox
    Friend WithEvents cboMTB_ENode As ComboBox
    Friend WithEvents cboMTB_Quantity As ComboBox
    Friend WithEvents butMTB_Add As Button
    Friend WithEvents butMTB_AddReActive As Button
    Friend WithEvents butMTB_Mod As Button
    Friend WithEvents butMTB_Del As Button
    Friend WithEvents butMTB_Clear As Button
    Friend WithEvents lstMTB_Bar As ListBox
    Friend WithEvents cboATB_Loc As ComboBox
    Friend WithEvents cboATB_Fi As ComboBox
    Friend WithEvents cboATB_SNode As ComboBox
    Friend WithEvents cboATB_SType As ComboBox
    Friend WithEvents cboATB_ENode As ComboBox
    Friend WithEvents cboATB_EType As ComboBox
    Friend WithEvents cboATB_Quantity As ComboBox
    Friend WithEvents butATB_Add As Button
    Friend WithEvents butATB_AddReActive As Button
    Friend WithEvents butATB_Mod As Button
    Friend WithEvents butATB_Del As Button
    Friend WithEvents butATB_Clear As Button
    Friend WithEvents lstATB_Bar As ListBox
    ''' <summary>
    ''' The STI group declares only its two apply buttons and its current-span label.
    ''' </summary>
    Friend WithEvents butSTI_ApplyToAfter As Button
    Friend WithEvents butSTI_ApplyToAll As Button
    Friend WithEvents lblSTI_CurrentSpan As TextBlock
End Class
End Namespace
