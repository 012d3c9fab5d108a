' Writes every beam of every supplied panel's floor summary into a Beams folder beside the
' executing assembly, and echoes each segment to the command line. Each beam produces three files:
' segment dimensions in "<name>.txt", support widths in "<name>.1.txt" and its count in
' "<name>.Count.txt". ImportBeams.ReadFromFolders reads this same folder and line layout back. The
' folder is deleted and recreated first, so files from an earlier export do not remain.
Option Explicit On
Option Infer Off


Imports vallavan.Mat_bang_dam
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports System.IO
Imports System.Windows

Namespace Mat_Bang_Dam
    Module ExportKLDamWPF
        Public Sub Export(wpfs As List(Of KLDamWPF))
            Dim p As String = System.Reflection.Assembly.GetExecutingAssembly().Location
            p = Path.GetDirectoryName(p)
            p &= If(p.Substring(p.Length - 1) = "\", "Beams\", "\Beams\")
            Try
                ' Errors from the delete are swallowed, for example when the folder does not exist
                ' yet on a first export; errors from the create below are swallowed too.
                Directory.Delete(p, True)
            Catch
            End Try
            Try
                Directory.CreateDirectory(p)
            Catch
            End Try
            Try
                Dim path As String = ""
                For Each wpf As KLDamWPF In wpfs
                    For Each b As BeamInfor In wpf.FLS.Beams
                        EDs.Princ("Beam: " & b.Name, "")
                        Dim t2 As New List(Of String)
                        Dim t1 As New List(Of String)
                        For Each item As BeamInfor In b.Items
                            EDs.Princ(" L" & b.Items.IndexOf(item) + 1 & "=" & item.Length & " " & item.BxH & " " & item.Dx _
                                      & " G1: B/B1=" & item.BA & "/" & item.B1A _
                                      & "   G2: B/B1=" & item.BB & "/" & item.B1B _
                                      & " ", "")
                            ' Each segment writes one tab-separated line: length, B, H, then Dx.
                            t2.Add(item.Length & vbTab & item.B & vbTab & item.H & vbTab & item.Dx)
                            ' The supports file has one more line than there are segments: the
                            ' first segment adds its start support (BA/B1A), and every segment
                            ' adds its end support (BB/B1B). Three segments therefore give four
                            ' lines.
                            If b.Items.IndexOf(item) = 0 Then t1.Add(item.BA & vbTab & item.B1A)
                            t1.Add(item.BB & vbTab & item.B1B)
                        Next
                        File.WriteAllLines(p & b.Name & ".txt", t2)
                        File.WriteAllLines(p & b.Name & ".1.txt", t1)
                        File.WriteAllText(p & b.Name & ".Count.txt", b.Count)
                        ' Only the last beam's main file is remembered; it is the file Explorer
                        ' selects below.
                        path = p & b.Name & ".txt"
                    Next
                Next
                EDs.WriteLine("Exported to: " & p, "")
                ' The offer to open the folder appears only when that file exists and
                ' EDs.isDeveloper is set.
                If File.Exists(path) AndAlso EDs.isDeveloper Then
                    If MessageBox.Show("Do you want to open path: " & p, "Chương trình Mặt bằng dầm", MessageBoxButton.YesNoCancel) = MessageBoxResult.Yes Then
                        Dim argument As String = "/select, """ & path & """"
                        System.Diagnostics.Process.Start("explorer.exe", argument)
                    End If
                End If

            Catch ex As Exception
                EDs.WriteLine(ex.Message, "")
            End Try
        End Sub
    End Module
End Namespace
