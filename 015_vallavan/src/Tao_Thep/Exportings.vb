' Helpers for exporting drawing text to Excel: they turn AutoCAD text control codes into plain
' characters and map zero-based indexes to spreadsheet column letters.
Imports System.Text.RegularExpressions
Imports Autodesk.AutoCAD.Geometry
Imports ExcelDataReader
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.VisualBasic.FileIO
Imports Microsoft.VisualBasic.FileIO.FileSystem

Namespace Tao_Thep
Friend Module Exportings
    Private _xlClassId As String = "Excel.Application"
    Public Function RemoveWildcard(rstr As String) As String
        ' Matching ignores case, so %%d and %%D both become the degree sign, while the %%O and %%U
        ' overline and underline toggles are dropped.
        rstr = Regex.Replace(rstr, "%%%", "%", RegexOptions.IgnoreCase)
        rstr = Regex.Replace(rstr, "%%O", "", RegexOptions.IgnoreCase)

        rstr = Regex.Replace(rstr, "%%D", "°", RegexOptions.IgnoreCase)
        rstr = Regex.Replace(rstr, "%%P", "±", RegexOptions.IgnoreCase)
        rstr = Regex.Replace(rstr, "%%C", "∅", RegexOptions.IgnoreCase)
        rstr = Regex.Replace(rstr, "%%U", "", RegexOptions.IgnoreCase)
        Return rstr
    End Function
    Public Sub TrySetOrientation(rg As Excel.Range, a As Double)
        Try
            Debug.Print("")
        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Builds 702 names in column order, A to Z and then AA to ZZ, so index 0 is A, 25 is Z and 26
    ''' is AA.
    ''' </summary>
    Public Function SetExcelColumns() As List(Of String)
        Dim rls As New List(Of String)
        For x = Asc("A") To Asc("Z")
            rls.Add(ChrW(x).ToString)
        Next
        For x1 = Asc("A") To Asc("Z")
            For x2 = Asc("A") To Asc("Z")
                rls.Add(ChrW(x1).ToString & ChrW(x2).ToString)
            Next
        Next
        Return rls
    End Function
    ''' <summary>
    ''' Built once when the module initialises, and indexes past ZZ fall outside the list.
    ''' </summary>
    Public AllColumns As List(Of String) = SetExcelColumns()
End Module
End Namespace
