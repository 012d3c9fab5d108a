Imports System.IO
Imports ExcelDataReader
Imports System.Linq
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime

Namespace Mat_Bang_Dam
''' <summary>
''' Loads every sheet of an .xls or .xlsx file into one DataSet, one table per sheet.
''' </summary>
Module ReadXlsxFiles
    Function ReadFrom(FilePath As String) As DataSet

        Dim stream As FileStream = Nothing
        Try
            Dim excelReader As IExcelDataReader = Nothing
            stream = File.Open(FilePath, FileMode.Open, FileAccess.Read)
            ' The extension check ignores case; any other extension leaves the reader unset
            ' and the function returns Nothing.
            If Path.GetExtension(FilePath).Equals(".xls", StringComparison.OrdinalIgnoreCase) Then
                'Reading from a binary Excel file ('97-2003 format; *.xls)
                excelReader = ExcelReaderFactory.CreateBinaryReader(stream)
            ElseIf Path.GetExtension(FilePath).Equals(".xlsx", StringComparison.OrdinalIgnoreCase) Then

                excelReader = ExcelReaderFactory.CreateOpenXmlReader(stream)
            End If
            If excelReader IsNot Nothing Then

                ' DataSet.Tables(0) might not be the only sheet. Loop trough Datasets.Tables to get all sheets.

                Dim ds As DataSet = excelReader.AsDataSet
                excelReader.Close()


                Dim Stables As New List(Of String)
                For Each item As DataTable In ds.Tables
                    Stables.Add(item.TableName)
                Next
                Princ("Tables: " & Stables.Join(", "), "")

                Return ds
            Else
                stream.Close()
                Return Nothing
            End If

        Catch ex As Exception
            ' Any failure while opening or reading is only reported, and the caller gets Nothing.
            If stream IsNot Nothing Then stream.Close()
            WriteLine("ReadExcel: " & ex.Message, "")
        End Try

        Return Nothing
    End Function

End Module
End Namespace
