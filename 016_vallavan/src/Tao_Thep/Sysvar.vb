' Wraps reads and writes of AutoCAD system variables, and offers a pair of calls that suspend and
' then restore running object snaps through the 16384 flag of OSMODE.
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Namespace Tao_Thep

    Public Class Sysvar

        ''' <summary>
        ''' Any OSMODE below 16384 counts as the flag being clear, so 16384 is added; the return
        ''' tells the caller whether this call set it.
        ''' </summary>
        Public Shared Function OsnapOff() As Boolean
            Dim osmode = GetInt("OSMODE")
            Dim osnap = (osmode < 16384)
            If osnap Then
                osmode += 16384
                [Set]("OSMODE", osmode)
            End If
            Return osnap
        End Function
        ''' <summary>
        ''' Pass OsnapOff's result so the flag is cleared only when that call set it; a false
        ''' argument leaves OSMODE untouched.
        ''' </summary>
        Public Shared Function OsnapOn(on_ As Boolean) As Boolean
            Dim osmode = GetInt("OSMODE")
            If on_ Then
                If osmode >= 16384 Then
                    osmode -= 16384
                    [Set]("OSMODE", osmode)
                End If
            End If
            Return on_
        End Function

        Public Shared Function GetDouble(sysvar As String) As Double
            Return Convert.ToDouble(Application.GetSystemVariable(sysvar))
        End Function
        Public Shared Function GetInt(sysvar As String) As Integer
            Return Convert.ToInt32(Application.GetSystemVariable(sysvar))
        End Function
        Public Shared Function GetString(sysvar As String) As String
            Return Convert.ToString(Application.GetSystemVariable(sysvar))
        End Function
        Public Shared Function Point3d(sysvar As String) As Point3d
            Return Application.GetSystemVariable(sysvar)
        End Function
        Public Shared Sub [Set](sysvar As String, value As Object)
            Application.SetSystemVariable(sysvar, value)
        End Sub
        Public Shared Function Luprec(value As Double, Optional min As Integer = -1) As String
            ' A positive min wins outright, otherwise LUPREC is used, e.g. min -1 with LUPREC 4
            ' formats 3.14159 as "3.1416".
            Dim lup = If(min > 0, min, Convert.ToInt32(Math.Max(min, GetInt("LUPREC"))))
            Return value.ToString("F" & lup)
        End Function
    End Class
End Namespace
