' Helpers for exporting to Excel. RemoveWildcard turns AutoCAD text control codes into plain
' characters for text boxes, and AllColumns holds spreadsheet column names built once when the
' module loads.
Imports System.Text.RegularExpressions
Imports Microsoft.Office
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports cuis = Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports doc = Autodesk.AutoCAD.ApplicationServices.Document

Namespace Tao_Thep
Module Exportings

    Private _xlClassId As String = "Excel.Application"
    Public AllColumns As List(Of String) = SetExcelColumns()

    ''' <summary>
    ''' Matching ignores case. %%% goes first, so an escaped percent becomes a lone %. %%D, %%P and
    ''' %%C become °, ± and ∅, while the overline and underline codes are dropped.
    ''' </summary>
    Public Function RemoveWildcard(rstr As String) As String
        rstr = Regex.Replace(rstr, "%%%", "%", RegexOptions.IgnoreCase)
        rstr = Regex.Replace(rstr, "%%O", "", RegexOptions.IgnoreCase)
        rstr = Regex.Replace(rstr, "%%D", "°", RegexOptions.IgnoreCase)
        rstr = Regex.Replace(rstr, "%%P", "±", RegexOptions.IgnoreCase)
        rstr = Regex.Replace(rstr, "%%C", "∅", RegexOptions.IgnoreCase)
        rstr = Regex.Replace(rstr, "%%U", "", RegexOptions.IgnoreCase)
        Return rstr
    End Function

    Public Sub TrySetOrientation(rg As Range, a As Double)
        Try
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Produces A to Z, then AA to ZZ, 702 names in all, so index n names column n + 1.
    ''' </summary>
    Public Function SetExcelColumns() As List(Of String)
        Dim hdrs As New List(Of String)()
        For k = Asc("A") To Asc("Z")
            hdrs.Add(ChrW(k).ToString())
        Next

        For x = Asc("A") To Asc("Z")
            For y = Asc("A") To Asc("Z")
                hdrs.Add(ChrW(x).ToString() & ChrW(y).ToString())
            Next
        Next

        Return hdrs
    End Function

End Module
End Namespace
