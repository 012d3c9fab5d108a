' Defines the floating "STT Cọc" palette and the DSC_SXCAD command that shows it. The palette uses
' a fixed GUID so AutoCAD can restore its size and docking between sessions. Document events
' remember the palette's visibility when a drawing closes. They hide the palette when the last
' drawing goes and restore it when the next drawing opens. The command keeps one WPF control and
' one palette in shared fields, creates them on first use and shows the same palette on every
' later run.
Imports System.Drawing
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Windows

Public Class cmd_palettes_cut
    Inherits PaletteSet
    Sub New()
        MyBase.New("STT Cọc", New Guid("{f4676eb2-f2e6-4a27-9ace-429e1d8caaa4}"))
        With Me
            .Size = New Size(400, 400)
        End With
        AddHandler Application.DocumentManager.DocumentBecameCurrent,
                Function(s As Object, e As DocumentCollectionEventArgs)
                    Return Me.Visible = (e.Document IsNot Nothing AndAlso wasVisible)
                End Function
        AddHandler Application.DocumentManager.DocumentCreated,
                Sub(s As Object, e As DocumentCollectionEventArgs)
                    ' Only the first drawing after the last one closed takes back the remembered
                    ' state: wasVisible is written only when a drawing closes.
                    If Application.DocumentManager.Count = 1 Then Me.Visible = wasVisible
                End Sub

        AddHandler Application.DocumentManager.DocumentToBeDestroyed,
            Function(s As Object, e As DocumentCollectionEventArgs)
                ' The visibility is saved before hiding, so the next new drawing can restore what
                ' the user had rather than the forced hidden state.
                wasVisible = Me.Visible
                ' A count of 1 means the drawing being closed is the last one, so the palette is
                ' hidden while no document is open.
                If Application.DocumentManager.Count = 1 Then Me.Visible = False
                Return True
            End Function
        AddHandler Application.DocumentManager.DocumentDestroyed,
                Function(s As Object, e As DocumentDestroyedEventArgs)
                    Return wasVisible = Me.Visible
                End Function
    End Sub
    ''' <summary>
    ''' This field is shared, so one remembered state serves all handlers.
    ''' </summary>
    Private Shared wasVisible As Boolean = False
End Class
Public Class MyCommands_stt_coc
    Public Shared _sttCocPaletteSet As cmd_palettes_cut
    Public Shared _STTCocWPF As STTCocWPF
    ' creates commands
    <CommandMethod("DSC_SXCAD")>
    Public Shared Sub STT_COC_cmd()
        ' The control is built before the palette because AddVisual below needs it. Running the
        ' command again reuses both objects and only shows the palette.
        If _STTCocWPF Is Nothing Then
            _STTCocWPF = New STTCocWPF()
        End If
        If _sttCocPaletteSet Is Nothing Then
            _sttCocPaletteSet = New cmd_palettes_cut()
            _sttCocPaletteSet.AddVisual("STT Cọc", _STTCocWPF)
        End If
        _sttCocPaletteSet.Visible = True
    End Sub
End Class
