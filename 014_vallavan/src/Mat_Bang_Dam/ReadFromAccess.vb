' Loads selected tables from an Access database into a DataSet through the ACE OLE DB provider. It
' gets the table names from the connection's schema and reads each wanted table in full with
' SELECT *. Four long Access names are then replaced by shorter ones. Errors are written out with
' WriteLine, and a failure at connection level returns Nothing.
Imports System.Data.OleDb
Imports System.Linq
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime

Namespace Mat_Bang_Dam
Module ReadFromAccess

    Function ReadFrom(FilePath As String, needs As List(Of String)) As DataSet
        Try
            Dim constring = "Provider=Microsoft.ACE.OLEDB.12.0;data source=" & FilePath
            Dim dsAccess As New DataSet

            Using OleCon As New OleDbConnection(constring)
                OleCon.Open()
                Dim exceptTables As New List(Of String) From {"MSysACEs",
                "MSysComplexColumns", "MSysObjects", "MSysQueries", "MSysRelationships"}

                Dim tablesAccess As DataTable = OleCon.GetSchema("Tables")

                For i = 0 To tablesAccess.Rows.Count - 1
                    ' Column 2 of the OLE DB "Tables" schema row holds TABLE_NAME.
                    Dim TableName As String = tablesAccess.Rows(i)(2).ToString
                    ' Access system tables are skipped, and so is any table that is not in needs.
                    If exceptTables.Contains(TableName) OrElse Not needs.Contains(TableName) Then Continue For
                    Try

                        Dim dataComm As New OleDbCommand("SELECT * FROM [" & TableName & "]", OleCon)
                        Dim OleAdapt As New OleDbDataAdapter(dataComm)
                        Dim dtAccess As New DataTable

                        OleAdapt.Fill(dtAccess)
                        dsAccess.Tables.Add(dtAccess)

                        Debug.Print("rs: " & dtAccess.TableName & " " & dtAccess.Namespace & "/" & TableName & " rows=" & dtAccess.Rows.Count)
                        ' The rename happens after Fill and Add. A table whose name is not one of
                        ' these four keeps its Access name.
                        If TableName = "Area Assignments - Section Properties" Then TableName = "Area Assigns - Sect Prop"
                        If TableName = "Frame Assignments - Section Properties" Then TableName = "Frame Assigns - Sect Prop"

                        If TableName = "Frame Section Property Definitions - Concrete Rectangular" Then TableName = "Frame Sec Def - Conc Rect"
                        If TableName = "Wall Property Definitions - Specified" Then TableName = "Wall Property Def - Specified"

                        dtAccess.TableName = TableName

                    Catch ex As Exception
                        ' If one table fails, the error is logged and the loop goes on with the
                        ' next table.
                        WriteLine("ReadAccess: " & TableName & ": " & ex.Message, "")

                    End Try

                Next

            End Using
            Return dsAccess
        Catch ex As Exception
            WriteLine("ReadAccess: " & ex.Message, "")

        End Try


        ' This is reached only when opening or reading the schema throws.
        Return Nothing
    End Function
End Module
End Namespace
