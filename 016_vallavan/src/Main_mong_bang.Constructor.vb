Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports vallavan.DuToan
Imports vallavan.Mat_Bang_Dam

Partial Public Class Main_mong_bang
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer

    Dim x As Integer = 10
    Dim y As Integer = 12
    Dim r As Integer = 3
    ''' <summary>
    ''' Field initializers run before the constructor, so the form binds to whichever drawing is
    ''' active when it is created. With no drawing open this is Nothing, and the next line throws.
    ''' </summary>
    Dim acDoc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
    Dim acCurDb As Database = acDoc.Database
    Public KYHIEU As String = "MB"
    Public PATH_FILE_USER_STORE As String = ""
    Public NameVersion As String = ""
    Private DMS As New List(Of DuToan.DinhMuc)
    Public DKL As New List(Of DuToan.DinhMuc)
    Private DGT As New List(Of DuToan.DinhMuc)
    Private MBS As New List(Of Mat_Bang_Dam.MongBang)

#Region "Thông tin chung"
    Dim intersections_top As New List(Of Solid3d)()
    Dim intersections_bot As New List(Of Solid3d)()
    Dim ThepSan As New CauKienInfor()
#End Region

    Public Sub New()
        InitializeComponent()
    End Sub

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' This runs in Finally so the base form is still released even if disposing the
            ' components throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
