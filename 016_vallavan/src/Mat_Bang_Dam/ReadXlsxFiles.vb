' Opens a spreadsheet read-only with ExcelDataReader, using the binary reader for .xls and the
' Open XML reader for .xlsx. It loads every worksheet into one DataSet whose tables carry the
' sheet names, and logs those names.
Imports System.IO
Imports ExcelDataReader

Namespace Mat_Bang_Dam
Module ReadXlsxFiles

    ''' <summary>
    ''' The extension check ignores case; any other extension gets no reader and returns Nothing.
    ''' Exceptions are logged and also return Nothing.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Public Function ReadFrom(FilePath As String) As DataSet
        Dim stream As FileStream = Nothing
        Try
            Dim reader As IExcelDataReader = Nothing
            ' The stream is opened before the extension check, so every path that does not return
            ' the DataSet closes it.
            stream = File.Open(FilePath, FileMode.Open, FileAccess.Read)
            If Path.GetExtension(FilePath).Equals(".xls", StringComparison.OrdinalIgnoreCase) Then
                reader = ExcelReaderFactory.CreateBinaryReader(stream)
            ElseIf Path.GetExtension(FilePath).Equals(".xlsx", StringComparison.OrdinalIgnoreCase) Then
                reader = ExcelReaderFactory.CreateOpenXmlReader(stream)
            End If

            If reader IsNot Nothing Then
                ' AsDataSet turns each worksheet into a DataTable.
                Dim ds = reader.AsDataSet()
                reader.Close()
                Dim tbs = New List(Of String)
                For Each tb As DataTable In ds.Tables
                    tbs.Add(tb.TableName)
                Next
                EDs.Princ("Tables: " & tbs.Join(", "), "")
                Return ds
            Else
                stream.Close()
            End If

        Catch ex As Exception
            If stream IsNot Nothing Then stream.Close()
            EDs.WriteLine("ReadExcel: " & ex.Message, "")
        End Try
        Return Nothing
    End Function

End Module
End Namespace
