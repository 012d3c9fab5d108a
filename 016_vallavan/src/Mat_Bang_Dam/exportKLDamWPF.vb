' Exports the beams of every floor summary to text files in a Beams folder beside the executing
' assembly, after deleting that folder. Each beam yields three files: name.txt with one
' tab-separated line per segment (length, B, H, Dx), name.1.txt with the support values, and
' name.Count.txt with the count. ImportBeams.ReadFromFolders reads name.txt and name.1.txt back as
' a pair.
Imports System.IO
Imports System.Windows

Namespace Mat_Bang_Dam
Module ExportKLDamWPF
    Public Sub Export(wpfs As List(Of KLDamWPF))
        Dim pa = Reflection.Assembly.GetExecutingAssembly.Location
        pa = System.IO.Path.GetDirectoryName(pa)

        ' The path gets exactly one separator before "Beams\", whether or not it already ends in a
        ' backslash.
        Dim ss = pa.Substring(pa.Length - 1) = "\"
        pa &= If(ss, "Beams\", "\Beams\")
        ' Failures are ignored, so a missing folder does not stop the export.
        Try
            Directory.Delete(pa, True)
        Catch
        End Try
        Try
            Directory.CreateDirectory(pa)
        Catch
        End Try

        Try
            Dim file_open = ""
            For Each k In wpfs
                If k.FLS Is Nothing OrElse k.FLS.Beams Is Nothing Then Continue For
                For Each ba In k.FLS.Beams
                    Princ("Beam: " & ba.Name, "")
                    Dim l1 As New List(Of String)
                    Dim l2 As New List(Of String)
                    For Each bi In ba.Items
                        Princ(" L" & ba.Items.IndexOf(bi) + 1 & "=" & bi.Length & " " & bi.BxH & " " & bi.Dx & " " &
                            "G1: B/B1=" & bi.BA & "/" & bi.B1A & "   G2: B/B1=" & bi.BB & "/" & bi.B1B & " ", "")
                        l1.Add(bi.Length & vbTab & bi.B & vbTab & bi.H & vbTab & bi.Dx)
                        ' The first segment also writes its A support, so name.1.txt has one more
                        ' line than name.txt; for example, three segments give four lines.
                        If ba.Items.IndexOf(bi) = 0 Then l2.Add(bi.BA & vbTab & bi.B1A)
                        l2.Add(bi.BB & vbTab & bi.B1B)
                    Next

                    File.WriteAllLines(pa & ba.Name & ".txt", l1)
                    File.WriteAllLines(pa & ba.Name & ".1.txt", l2)
                    File.WriteAllText(pa & ba.Name & ".Count.txt", ba.Count)
                    ' The last written file is remembered so Explorer can select it below.
                    file_open = pa & ba.Name & ".txt"
                Next
            Next
            WriteLine("Exported to: " & pa, "")
            If File.Exists(file_open) AndAlso isDeveloper AndAlso MessageBox.Show("Do you want to open path: " & pa, "Chương trình Mặt bằng dầm", MessageBoxButton.YesNoCancel) = MessageBoxResult.Yes Then
                Dim para = "/select, """ & file_open & """"
                OpenShell("explorer.exe", para)
            End If
        Catch ex As Exception
            ' Any write error stops the whole export here; files already written stay in the
            ' folder.
            WriteLine(ex.Message, "")
        End Try
    End Sub
End Module
End Namespace
