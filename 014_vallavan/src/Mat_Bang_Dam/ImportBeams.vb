' Rebuilds beams from the text files in the Beams folder beside the executing assembly, in the
' layout that ExportKLDamWPF.Export writes. Each "<name>.txt" that has a matching "<name>.1.txt"
' becomes a parent BeamInfor named after the file. Its Items hold one child per valid segment
' line, and each child is laid along the X axis from the origin. The parents are returned ordered
' by the increment in their names.
Option Explicit On
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports System.IO
Imports vallavan.Mat_bang_dam

Namespace Mat_Bang_Dam
    Module ImportBeams
        Public Function ReadFromFolders() As List(Of BeamInfor)
            Dim p As String = System.Reflection.Assembly.GetExecutingAssembly().Location
            p = Path.GetDirectoryName(p)
            If p.Substring(p.Length - 1) <> "\" Then p &= "\Beams\" Else p &= "Beams\"
            Dim di As New IO.DirectoryInfo(p)
            Dim ff() As FileInfo = di.GetFiles("*.txt")
            Dim res As New List(Of BeamInfor)
            For Each f2 As FileInfo In ff
                Dim f1 As FileInfo = ff.FirstOrDefault(Function(x) Path.GetFileNameWithoutExtension(x.Name) = Path.GetFileNameWithoutExtension(f2.Name) & ".1")
                ' "*.txt" also matches the ".1.txt" and ".Count.txt" files, but they are skipped
                ' here because no "<name>.1.1" or "<name>.Count.1" partner exists.
                If f1 Is Nothing Then Continue For
                Dim txt2() As String = File.ReadAllLines(f2.FullName)
                Dim txt1() As String = File.ReadAllLines(f1.FullName)
                Dim b0 As New BeamInfor With {.Name = Path.GetFileNameWithoutExtension(f2.Name),
                .Items = New List(Of BeamInfor)}
                For i As Integer = 0 To txt2.Length - 1
                    Dim s() As String = txt2(i).Split(vbTab)
                    If s.Length >= 4 AndAlso i < txt1.Length - 1 Then
                        Dim b As New BeamInfor With {.Name = Path.GetFileNameWithoutExtension(f2.Name)}
                        With b
                            .L = Maths.ToDouble(s(0), 0)
                            .B = Maths.ToDouble(s(1), 0)
                            .H = Maths.ToDouble(s(2), 0)
                            .Dx = s(3)
                            Dim g1() As String = txt1(i).Split(vbTab)
                            Dim g2() As String = txt1(i + 1).Split(vbTab)
                            If g1.Length > 1 AndAlso g2.Length > 1 Then
                                .BA = Maths.ToDouble(g1(0), 0)
                                .B1A = Maths.ToDouble(g1(1), 0)

                                .BB = Maths.ToDouble(g2(0), 0)
                                .B1B = Maths.ToDouble(g2(1), 0)
                                ' A segment is kept only when L, B, H, BA and BB are all positive;
                                ' B1A and B1B may be zero.
                                If .L > 0 AndAlso .B > 0 AndAlso .H > 0 AndAlso .BA > 0 AndAlso .BB > 0 Then
                                    .P01 = Autodesk.AutoCAD.Geometry.Point3d.Origin
                                    ' Only the length is restored, as a line along X from the
                                    ' origin; the segment's position on the plan is not.
                                    .P02 = New Autodesk.AutoCAD.Geometry.Point3d(.L, 0, 0)
                                    b0.Items.Add(b)
                                End If
                            End If

                        End With
                    End If
                Next
                ' The parent is added even when no segment passed the checks, so it may have an
                ' empty Items list.
                res.Add(b0)
            Next
            ' The key is text padded to three digits, so increments 7 and 12 become "007" and
            ' "012" and sort numerically up to 999.
            res = res.OrderBy(Function(x) Maths.ToInt(x.Name.GetIncrement(), 0).ToString("000")).ToList
            Return res
        End Function
    End Module
End Namespace
