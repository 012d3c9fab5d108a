' Builds a column schedule from column outlines tagged with column XData. GetColumns groups
' outlines with the same trimmed name, equal B and H within 0.1 and the same circle flag. It then
' appends a running number to groups whose name is the configured prefix or "V", and rewrites the
' label texts linked to their members. Thongke_Click calls GetColumns and turns the groups, sorted
' by name, into tab-separated rows. These rows are placed on the clipboard and echoed to the
' command line.
Imports System
Imports System.Collections.Generic
Imports System.Linq
Imports sxcad.math.Maths
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Application = Autodesk.AutoCAD.ApplicationServices.Core.Application

Namespace Mat_Bang_Dam
Public Class TonghopCot

    Public Shared Function Thongke_Click() As List(Of ColumnInfor)
        Dim cvs = GetColumns(Nothing)

        If cvs.Count > 0 Then

            Dim dt As New List(Of List(Of String))
            Dim st = 1
            For Each c In cvs.OrderBy(Function(x) x.Name)
                Dim ls As New List(Of String)
                dt.Add(ls)
                ' Increment returns the new st, and st - 1 is then the old value, so rows are
                ' numbered 1, 2, 3… The number is zero-padded to two digits only when there are
                ' more than 10 groups.
                ls.Add(Math.Min(Threading.Interlocked.Increment(st), st - 1).ToString(If(cvs.Count > 10, "00", "0")))
                ls.Add(c.FullName())
                ls.Add(c.B.ToString("0"))
                ls.Add(c.H.ToString("0"))
                ls.Add(c.Count.ToString())
            Next
            System.Windows.Forms.Clipboard.SetText(String.Join(vbLf, dt.Select(Function(x) String.Join(vbTab, x))))

            Curs.Editor.WriteMessage(vbCrLf & String.Join(vbLf, dt.Select(Function(x) String.Join(vbTab, x))))
            Dim s As String = System.Windows.Forms.Clipboard.GetText()
            Dim aa = ""
        End If
        Return cvs
    End Function

    Public Shared Function GetColumns(Optional inputids As List(Of ObjectId) = Nothing) As List(Of ColumnInfor)
        ' Label texts are gathered from the whole drawing before any outline prompt, so labels can
        ' be matched to columns regardless of what the user picks.
        Dim txids = EDs.SelectAll(EDs.ED, 0, "TEXT", -3, 1001, "MIVELIA.IXSATOR.COL.TXT")
        Dim ids = inputids
        If ids Is Nothing Then
            Dim selRes = EDs.ED.GetSelection(New SelectionFilter( _
                                        New TypedValue() {
                                        New TypedValue(DxfCode.Start, "*POLYLINE,CIRCLE"),
                                        New TypedValue(DxfCode.XDataStart),
                                        New TypedValue(1001, "MIVELIA.IXSATOR.COL")
                                        }
                                        ))

            ' A cancelled or empty prompt returns an empty list, which makes Thongke_Click skip
            ' output.
            If selRes.Status <> PromptStatus.OK Then Return New List(Of ColumnInfor)
            ids = selRes.Value.GetObjectIds.ToList
        End If
        Dim db As Database = HostApplicationServices.WorkingDatabase
        Dim pls As New List(Of ColumnInfor)
        Using Curs.Document.LockDocument()
            Using tr = db.TransactionManager.StartTransaction
                For Each id In ids
                    Dim pline = TryCast(tr.GetObject(id, OpenMode.ForRead), Curve)
                    Dim col As New ColumnInfor(pline)
                    EDs.Princ("Found r=" & col.Name & " BxH=" & col.B & "x" & col.H, "")
                    If col.Name = "" Then Continue For
                    ' The first outline of a group is its representative; later matches only add
                    ' their id and object to it. For example, B values 300 and 300.05 merge, while
                    ' 300 and 300.2 give separate groups.
                    Dim c2 = pls.FirstOrDefault(Function(x) x.Name.Trim = col.Name.Trim _
                                                    AndAlso Maths.Eq(x.B, col.B, 0.1) _
                                                    AndAlso Maths.Eq(x.H, col.H, 0.1) _
                                                    AndAlso x.Circle = col.Circle)
                    If c2 IsNot Nothing Then
                        c2.Count += 1
                        c2.ObjectIdCollection.Add(col.ObjectId)
                        c2.Cols.Add(col)
                    Else
                        pls.Add(col)
                    End If
                Next
                '
                Dim htxid As New Dictionary(Of ObjectId, DBText)
                For Each id In txids
                    ' Opened for write because matching labels are renamed below. When two labels
                    ' point to the same column id, only the first one found is kept.
                    Dim txt = TryCast(tr.GetObject(id, OpenMode.ForWrite), DBText)
                    If txt IsNot Nothing AndAlso txt.GetXDataForApplication("MIVELIA.IXSATOR.COL.TXT") IsNot Nothing Then
                        Dim colid = Xdatas.IDNth(txt, 1, "")
                        If colid <> ObjectId.Null AndAlso
                      Not htxid.ContainsKey(colid) Then
                            htxid.Add(colid, txt)
                        End If
                    End If
                Next
                '
                Dim bd = 1
                ' The numbering prefix comes from the stored setting, with "C" when none is saved.
                Dim MBodauBD As String = GetSetting("SXCAD.MBD", "TaoCotWPF", "tbTienTo", "C")
                ' Groups are ordered by name, then by X ascending and then by Y descending, both
                ' rounded to 2 decimals. The counter bd is shared by prefix-named and "V" groups,
                ' so with prefix C the groups C, C, V become C1, C2, V3.
                For Each pattern As ColumnInfor In pls.OrderBy(Function(x) x.Name).ThenBy(Function(x) Math.Round(x.Location.X, 2)).ThenBy(Function(x) Math.Round(-x.Location.Y, 2))
                    If pattern.Name.ToUpper = MBodauBD.ToUpper.Trim OrElse pattern.Name.ToUpper = "V" Then
                        pattern.Name &= bd : bd += 1

                        For Each colid In pattern.ObjectIdCollection
                            If colid <> ObjectId.Null AndAlso htxid.ContainsKey(colid) Then
                                htxid(colid).TextString = pattern.FullName
                            End If
                        Next
                    End If
                Next
                '
                EDs.ED().WriteMessage(vbLf & "cvs=" & pls.Count)
                ' The commit stores the rewritten label strings.
                tr.Commit()
            End Using
        End Using
        Return pls
    End Function

End Class
End Namespace
