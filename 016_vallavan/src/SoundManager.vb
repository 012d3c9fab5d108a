Imports System.IO
Imports System.Media
''' <summary>
''' The game's three sounds (jump, score, crash): short tones written once as WAV files in the temp
''' folder and played with SoundPlayer. A sound whose file is missing is not played.
''' </summary>
Public Class SoundManager
    Private ReadOnly _folder As String = Path.Combine(Path.GetTempPath(), "VallavanBird")

    Public Sub EnsureAssetsExist()
        Directory.CreateDirectory(_folder)
        WriteTone("jump.wav", 660, 80)
        WriteTone("score.wav", 990, 60)
        WriteTone("crash.wav", 110, 300)
    End Sub

    Public Sub PlayJump()
        Play("jump.wav")
    End Sub

    Public Sub PlayScore()
        Play("score.wav")
    End Sub

    Public Sub PlayCrash()
        Play("crash.wav")
    End Sub

    Private Sub Play(name As String)
        Dim file = Path.Combine(_folder, name)
        If Not IO.File.Exists(file) Then Return
        Try
            Dim player As New SoundPlayer(file)
            player.Play()
        Catch ex As Exception
            ' No sound device: the game goes on silently.
        End Try
    End Sub

    ' 8-bit mono PCM at 8 kHz: a sine of the given frequency and length.
    Private Sub WriteTone(name As String, hz As Integer, ms As Integer)
        Dim file = Path.Combine(_folder, name)
        If IO.File.Exists(file) Then Return
        Const rate As Integer = 8000
        Dim n As Integer = rate * ms \ 1000
        Using w As New BinaryWriter(IO.File.Create(file))
            w.Write("RIFF".ToCharArray()) : w.Write(36 + n) : w.Write("WAVE".ToCharArray())
            w.Write("fmt ".ToCharArray()) : w.Write(16) : w.Write(CShort(1)) : w.Write(CShort(1))
            w.Write(rate) : w.Write(rate) : w.Write(CShort(1)) : w.Write(CShort(8))
            w.Write("data".ToCharArray()) : w.Write(n)
            For i As Integer = 0 To n - 1
                w.Write(CByte(128 + 100 * Math.Sin(2 * Math.PI * hz * i / rate)))
            Next
        End Using
    End Sub
End Class
