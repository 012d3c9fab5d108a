Imports System.Runtime.InteropServices
''' <summary>
''' Reads the keyboard and mouse state for the game loop, which polls between frames instead of
''' waiting for events. Where the system call is not there, no key counts as pressed.
''' </summary>
Public Class InputHelper
    <DllImport("user32.dll")>
    Private Shared Function GetAsyncKeyState(vKey As Integer) As Short
    End Function

    Public Shared Function IsKeyDown(key As Keys) As Boolean
        Try
            Return (GetAsyncKeyState(CInt(key)) And &H8000) <> 0
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Shared Function IsMouseButtonDown() As Boolean
        Return Control.MouseButtons <> MouseButtons.None
    End Function
End Class
