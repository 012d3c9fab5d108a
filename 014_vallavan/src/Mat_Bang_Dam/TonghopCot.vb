' Collects column outlines tagged with column xdata and merges those with the same name and size
' into one entry with a count. Columns still named with the generic prefix or "V" are numbered,
' and their linked label texts are rewritten. Thongke_Click calls GetColumns and turns the result
' into a tab-separated table, which it puts on the clipboard and echoes to the command line.
Imports System.Windows.Forms
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports vallavan.Csv_Excels
Imports vallavan.Mat_bang_dam.BeamTypeInfo
Imports vallavan.Mat_bang_dam
Namespace Mat_Bang_Dam

Public Class TonghopCot


    Public Shared Function Thongke_Click() As List(Of ColumnInfor)
        Dim cols = GetColumns()
        If cols.Count > 0 Then
            Dim rows As New List(Of List(Of String))
            Dim count = 1
            For Each col In cols.OrderBy(Function(x) x.Name)
                Dim curr As New List(Of String)
                ' Increment returns the new count, so the smaller of it and count-1 is the old
                ' value, giving 1, 2, 3 and so on. With more than 10 entries these print as 01, 02
                ' and onward.
                curr.Add(Math.Min(System.Threading.Interlocked.Increment(count), count - 1).ToString(If(cols.Count > 10, "00", "0")))
                curr.Add(col.Name & " (" & col.B.ToString("0") & "x" & col.H.ToString("0") & ")")
                curr.Add(col.B.ToString("0"))
                curr.Add(col.H.ToString("0"))
                curr.Add(col.Count.ToString())
                rows.Add(curr)
            Next
            ' Cells are joined with tabs and rows with line feeds, so each merged column becomes
            ' one tab-separated line.
            Clipboard.SetText(String.Join(vbLf, rows.Select(Function(x) String.Join(vbTab, x))))
            Curs.Editor.WriteMessage(vbCrLf & String.Join(vbLf, rows.Select(Function(x) String.Join(vbTab, x))))
            Dim aa = Clipboard.GetText()
            Dim dd = ""

        End If

        Return cols
    End Function

    Public Shared Function GetColumns(Optional inputids As List(Of ObjectId) = Nothing) As List(Of ColumnInfor)
        ' Label texts are gathered before the selection so they can be matched to columns later.
        Dim txts = EDs.SelectAll(EDs.ED(), 0, "TEXT", -3, 1001, "MIVELIA.VHH.COL.TXT")
        Dim ids As List(Of ObjectId) = inputids
        If ids Is Nothing Then
            ' The -3/1001 pair keeps only polylines that carry MIVELIA.VHH.COL xdata.
            Dim res = EDs.ED().GetSelection(New SelectionFilter({New TypedValue(0, "*POLYLINE"), New TypedValue(-3), New TypedValue(1001, "MIVELIA.VHH.COL")}))
            ' Cancelling the selection returns an empty list, and Thongke_Click then outputs
            ' nothing.
            If res.Status <> PromptStatus.OK Then Return New List(Of ColumnInfor)

            ids = res.Value.GetObjectIds.ToList
        End If
        Dim db As Database = HostApplicationServices.WorkingDatabase
        Dim ddd As New List(Of List(Of String))
        Dim cols As New List(Of ColumnInfor)
        Using Curs.Document.LockDocument
            Using tr = db.TransactionManager.StartTransaction
                For Each id In ids
                    Dim cv = TryCast(tr.GetObject(id, OpenMode.ForRead), Curve)
                    Dim col As New ColumnInfor(cv)
                    EDs.Princ("Found r=" & col.Name & " BxH=" & col.B & "x" & col.H, "")
                    If col.Name = "" Then Continue For
                    ' Entries merge when their trimmed names match and B and H both pass Maths.Eq
                    ' with 0.1. The first entry keeps the count and collects the other entries'
                    ' ids and objects.
                    Dim firstOrDefault = cols.FirstOrDefault(Function(x) x.Name.Trim = col.Name.Trim AndAlso Maths.Eq(x.B, col.B, 0.1) AndAlso Maths.Eq(x.H, col.H, 0.1))
                    If Not firstOrDefault Is Nothing Then
                        firstOrDefault.Count += 1
                        firstOrDefault.ObjectIdCollection.Add(col.ObjectId)
                        firstOrDefault.Cols.Add(col)

                    Else
                        cols.Add(col)
                    End If
                Next
                Dim txts1 As New Dictionary(Of ObjectId, DBText)
                For Each txtid In txts
                    ' Opened for write because TextString may be rewritten further down.
                    Dim txt = TryCast(tr.GetObject(txtid, OpenMode.ForWrite), DBText)
                    If txt IsNot Nothing AndAlso txt.GetXDataForApplication("MIVELIA.VHH.COL.TXT") IsNot Nothing Then

                        Dim l = Xdatas.IDNth(txt, 1, "")
                        ' Each text is keyed by the object id stored in its xdata, and only the
                        ' first text linked to an id is kept.
                        If l <> ObjectId.Null AndAlso Not txts1.ContainsKey(l) Then txts1.Add(l, txt)
                    End If
                Next
                Dim index = 1
                Dim tiento = GetSetting("VALLAVAN.MBD", "TaoCotWPF", "tbTienTo", "C")
                ' Sorting by name, then by rounded X, then by Y descending fixes the numbering
                ' order. At equal X, the higher column comes first.
                For Each col In cols.OrderBy(Function(x) x.Name).ThenBy(Function(x) Math.Round(x.Location.X, 2)).ThenBy(Function(x) Math.Round(-x.Location.Y, 2))
                    If col.Name.ToUpper = tiento.ToUpper.Trim OrElse col.Name.ToUpper = "V" Then
                        ' One counter serves both names, so two columns named C and one named V
                        ' become C1, C2 and V3.
                        col.Name &= index
                        index += 1
                        For Each kl In col.ObjectIdCollection
                            If kl <> ObjectId.Null AndAlso txts1.ContainsKey(kl) Then
                                txts1(kl).TextString = col.FullName()
                            End If
                        Next
                    End If
                Next
                EDs.ED.WriteMessage(vbLf & "cvs=" & cols.Count)
                ' Committing keeps the rewritten label texts.
                tr.Commit()
            End Using
        End Using
        Return cols
    End Function
End Class
End Namespace
