' Reads chosen tables from an Access database into a DataSet through the ACE OLE DB provider,
' skipping system tables and any table not named in the needs list. Each table is loaded with
' SELECT *, and four long table names are then shortened so callers look tables up by the short
' names. A failure on one table is logged and only that table is skipped, while a failure opening
' the file logs and returns Nothing.
Imports System.Data.OleDb
Namespace Mat_Bang_Dam
Module ReadFromAccess
    <System.Runtime.CompilerServices.Extension>
    Public Function ReadFrom(FilePath As String, ByVal needs As List(Of String)) As DataSet
        Try
            Dim fileConnect = "Provider=Microsoft.ACE.OLEDB.12.0;data source=" & FilePath, ds As New DataSet
            Using con = New OleDbConnection(fileConnect)
                con.Open()
                Dim unwanteds = New List(Of String) From {"MSysACEs", "MSysComplexColumns", "MSysObjects", "MSysQueries", "MSysRelationships"}
                Dim tblNames = con.GetSchema("Tables"),
                    n = tblNames.Rows.Count - 1
                For i = 0 To n
                    ' Column 2 of the OLE DB "Tables" schema holds the table name.
                    Dim name = tblNames.Rows(i).Item(2).ToString
                    If unwanteds.Contains(name) Then Continue For
                    If Not needs.Contains(name) Then Continue For
                    Try
                        ' The name is bracket-quoted with any "]" doubled, so names with spaces,
                        ' hyphens or brackets still form valid SQL.
                        Dim ct = New OleDbCommand("SELECT * FROM [" & name.Replace("]", "]]") & "]", con),
                            da = New OleDbDataAdapter(ct),
                            rs = New DataTable
                        da.Fill(rs)
                        ' The table is added only after Fill succeeds, so a failing table never
                        ' appears in the result.
                        ds.Tables.Add(rs)
                        Debug.Print("rs: " & rs.TableName & " " & rs.Namespace & "/" & name & " rows=" & rs.Rows.Count)
                        Select Case name
                            Case "Area Assignments - Section Properties"
                                name = "Area Assigns - Sect Prop"
                            Case "Frame Assignments - Section Properties"
                                name = "Frame Assigns - Sect Prop"
                            Case "Frame Section Property Definitions - Concrete Rectangular"
                                name = "Frame Sec Def - Conc Rect"
                            Case "Wall Property Definitions - Specified"
                                name = "Wall Property Def - Specified"
                        End Select
                        ' Renaming after Add is enough, because the DataSet then finds the table
                        ' under the short name.
                        rs.TableName = name
                    Catch ex As Exception
                        EDs.WriteLine("ReadAccess: " & name & ": " & ex.Message, "")
                    End Try
                Next
                Return ds
            End Using
        Catch ex As Exception
            EDs.WriteLine("ReadAccess: " & ex.Message, "")
        End Try
        Return Nothing
    End Function
End Module
End Namespace
