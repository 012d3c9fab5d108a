' Declares the control references for a WPF window used for beam steel design and loads its XAML
' layout. The fields cover several groups of inputs, lists and buttons. InitializeComponent hands
' the window instance and a relative component URI to Application.LoadComponent, which builds the
' markup onto this object. A Boolean flag makes that load happen at most once per instance. Event
' handlers and data logic live in other parts of this partial class.
Imports System.Windows.Forms


Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports System.Windows
Imports System.Windows.Controls

Imports Autodesk.AutoCAD.Colors
Imports System.Math
Imports vallavan.KHUNG_BTCT_3D
Imports System.Windows.Markup

Namespace KHUNG_BTCT_3D
Partial Public Class BeamSteelDesignForm
    Inherits System.Windows.Window

    ''' <summary>
    ''' Each control is declared WithEvents, so Handles clauses elsewhere in the partial class can
    ''' attach to its events. Assigning a new instance to a field moves those handlers to the new
    ''' control.
    ''' </summary>
    Friend WithEvents butMTB_Mod As System.Windows.Controls.Button
    Friend WithEvents butMTB_Del As System.Windows.Controls.Button
    Friend WithEvents butMTB_Clear As System.Windows.Controls.Button
    Friend WithEvents lstMTB_Bar As System.Windows.Controls.ListBox
    Friend WithEvents cboATB_Fi As System.Windows.Controls.ComboBox
    Friend WithEvents butATB_Add As System.Windows.Controls.Button
    Friend WithEvents butATB_AddReActive As System.Windows.Controls.Button
    Friend WithEvents butATB_Mod As System.Windows.Controls.Button
    Friend WithEvents butATB_Del As System.Windows.Controls.Button
    Friend WithEvents butATB_Clear As System.Windows.Controls.Button
    Friend WithEvents lstATB_Bar As System.Windows.Controls.ListBox
    ''' <summary>
    ''' The STI group pairs combo boxes and text inputs with Border and TextBlock pairs that display
    ''' information about the selected distribution type and type.
    ''' </summary>
    Friend WithEvents cboSTI_Fi As System.Windows.Controls.ComboBox
    Friend WithEvents cboSTI_Distr_Type As System.Windows.Controls.ComboBox
    Friend WithEvents txtSTI_A1 As System.Windows.Controls.TextBox
    Friend WithEvents lblSTI_A2 As System.Windows.Controls.TextBlock
    Friend WithEvents txtSTI_A2 As System.Windows.Controls.TextBox
    Friend WithEvents cboSTI_Type As System.Windows.Controls.ComboBox
    Friend WithEvents butSTI_ApplyToAfter As System.Windows.Controls.Button
    Friend WithEvents butSTI_ApplyToAll As System.Windows.Controls.Button
    Friend WithEvents lblSTI_CurrentSpan As System.Windows.Controls.TextBlock
    Friend WithEvents picSTI_Distr_Type As System.Windows.Controls.Border
    Friend WithEvents txtSTI_DistrTypeInfo As System.Windows.Controls.TextBlock
    Friend WithEvents picSTI_Type As System.Windows.Controls.Border
    Friend WithEvents txtSTI_TypeInfo As System.Windows.Controls.TextBlock
    ''' <summary>
    ''' The SUB group combines type check boxes, position and size text boxes, and bar count and
    ''' diameter inputs with add, modify, delete and clear buttons over lstSUB.
    ''' </summary>
    Friend WithEvents chkSUB_Type_Beam As System.Windows.Controls.CheckBox
    Friend WithEvents chkSUB_Type_Pilar As System.Windows.Controls.CheckBox
    Friend WithEvents txtSUB_X As System.Windows.Controls.TextBox
    Friend WithEvents txtSUB_Cx As System.Windows.Controls.TextBox
    Friend WithEvents txtSUB_Dx As System.Windows.Controls.TextBox
    Friend WithEvents lblSUB_H As System.Windows.Controls.TextBlock
    Friend WithEvents txtSUB_H As System.Windows.Controls.TextBox
    Friend WithEvents chkSUB_HasTypical As System.Windows.Controls.CheckBox
    Friend WithEvents grpSUB_Gia_cuong As System.Windows.Controls.StackPanel
    Friend WithEvents chkSUB_Type_Stirrup As System.Windows.Controls.CheckBox
    Friend WithEvents chkSUB_Type_Hungbar As System.Windows.Controls.CheckBox
    Friend WithEvents lblSUB_BarNum As System.Windows.Controls.TextBlock
    Friend WithEvents txtSUB_Bar_Num As System.Windows.Controls.TextBox
    Friend WithEvents lblSUB_BarFi As System.Windows.Controls.TextBlock
    Friend WithEvents cboSUB_Bar_Fi As System.Windows.Controls.ComboBox
    Friend WithEvents butSUB_Add As System.Windows.Controls.Button
    Friend WithEvents butSUB_Mod As System.Windows.Controls.Button
    Friend WithEvents butSUB_Del As System.Windows.Controls.Button
    Friend WithEvents butSUB_Clear As System.Windows.Controls.Button
    Friend WithEvents lblSUB_CurrentSpan As System.Windows.Controls.TextBlock
    Friend WithEvents lstSUB As System.Windows.Controls.ListBox
    ''' <summary>
    ''' The GEI text boxes hold general entries: name, quantity, EL and axis label.
    ''' </summary>
    Friend WithEvents txtGEI_Name As System.Windows.Controls.TextBox
    Friend WithEvents txtGEI_Quantity As System.Windows.Controls.TextBox
    Friend WithEvents txtGEI_EL As System.Windows.Controls.TextBox
    Friend WithEvents txtGEI_AxisLabel As System.Windows.Controls.TextBox
    Friend WithEvents chkFullBeam As System.Windows.Controls.CheckBox

    ''' <summary>
    ''' The flag is set before the XAML is loaded, so a repeated call returns at once instead of
    ''' loading the markup a second time. If LoadComponent throws, the flag stays set and a later
    ''' call does not retry.
    ''' </summary>
    Private _contentLoaded As Boolean

    Public Sub InitializeComponent()
        If _contentLoaded Then Return
        _contentLoaded = True
        Dim resourceLocator As System.Uri = New System.Uri("/sxCAD_NET10;component/14.%20mbkc/khung_btct_3d/dam_new/beamsteeldesignform.xaml", System.UriKind.Relative)
        System.Windows.Application.LoadComponent(Me, resourceLocator)
    End Sub

End Class
End Namespace
