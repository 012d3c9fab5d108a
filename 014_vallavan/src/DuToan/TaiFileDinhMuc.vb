' Reads and writes the tab-separated data files behind the estimate. In the norm file, a row with
' a filled first column opens a work item, and the rows after it with an empty first column list
' its labour, material and machine resources. The module also reads the sample quantity file and
' reads and writes the monthly price file. The loaders return new DinhMuc lists, and the save
' routines write the column layout each loader expects, so a saved file can be loaded again. The
' CDouble overloads turn text into numbers for the loaders.
Imports System.Windows.Forms

Namespace DuToan
Module TaiFileDinhMuc
    Function TaiFile(Optional ByVal path As String = Nothing) As List(Of DinhMuc)
        Dim out As New List(Of DinhMuc)
        Dim DMS = Files.ReadSampleFile(LoaiFile.DinhMuc)
        For i = 0 To DMS.Length - 1
            Dim cols = DMS(i).Split(vbTab).Select(Function(x) x.Trim).ToList
            ' Lines that split into fewer than two columns, such as blank lines, are skipped
            ' before any column is indexed.
            If cols.Count < 2 Then
                Continue For
            End If
            If cols(0) <> "" Then
                ' A header row needs at least five columns: code in column 1, name in column 3,
                ' unit in column 4; column 2 is not read for headers.
                If cols.Count > 4 Then
                    Dim dm1 As New DinhMuc
                    dm1.MaHieu = cols(1)
                    dm1.TenCongViec = cols(3)
                    dm1.DonVi = cols(4)
                    dm1.VLNCM = New List(Of DinhMuc)
                    ' Scans forward for this item's resource rows and stops at the next row whose
                    ' first column is filled; the outer loop later treats that row as the next
                    ' header.
                    For ii = i + 1 To DMS.Length - 1
                        Dim cols2 = DMS(ii).Split(vbTab).Select(Function(x) x.Trim).ToList
                        If cols2.Count > 5 Then
                            If cols2(0) = "" Then
                                ' Rows coded GT, LN or VAT, in any letter case, are not kept as
                                ' resources.
                                If cols2(2).ToUpper <> "GT" AndAlso cols2(2).ToUpper <> "LN" AndAlso cols2(2).ToUpper <> "VAT" Then
                                    Dim dm As New DinhMuc
                                    dm.MaHieu = cols2(2)
                                    dm.TenCongViec = cols2(3)
                                    dm.DonVi = cols2(4)
                                    dm.DM = CDouble(cols2(5))
                                    dm.HeSo = 1
                                    If cols2.Count > 7 Then
                                        ' Column 7 holds the coefficient, and a comma is turned
                                        ' into a dot first, so "1,5" becomes "1.5" and parses as
                                        ' 1.5 under a culture with a dot decimal mark; without
                                        ' column 7 the coefficient stays 1.
                                        dm.HeSo = CDouble(cols2(7).Replace(",", ".").Trim)
                                    End If

                                    dm1.VLNCM.Add(dm)
                                    ' The type comes from the code: exactly NC is labour, any code
                                    ' containing V or TT (for example VL or TT01) is material, and
                                    ' anything else is machine.
                                    If cols2(2).ToUpper = "NC" Then
                                        dm.LoaiDinhMuc = LoaiDinhMuc.NC
                                    ElseIf cols2(2).ToUpper.Contains("V") OrElse cols2(2).ToUpper.Contains("TT") Then
                                        dm.LoaiDinhMuc = LoaiDinhMuc.VL
                                    Else
                                        dm.LoaiDinhMuc = LoaiDinhMuc.M
                                    End If
                                End If
                            End If
                        End If
                        If cols2(0) <> "" Then
                            Exit For
                        End If
                    Next
                    ' Items are renumbered in load order, so the first kept item gets "1" and the
                    ' third gets "3", whatever the file's first column held.
                    dm1.STT = (1 + out.Count).ToString
                    out.Add(dm1)
                End If
            End If
        Next
        Return out
    End Function


    Sub SaveFileDM(ByVal dms As List(Of DinhMuc))
        Dim out As New List(Of String)
        For Each dm In dms
            ' The header row has six fields with an empty column 2, so TaiFile sees a filled first
            ' column and more than four columns when it reads the row back.
            out.Add(String.Join(vbTab, dm.STT, dm.MaHieu, "", dm.TenCongViec, dm.DonVi, ""))
            For Each dm2 In dm.VLNCM
                ' Resource rows put the code in column 2, the norm in column 5 and the coefficient
                ' in column 7, which are the positions TaiFile reads.
                out.Add(String.Join(vbTab, "", "", dm2.MaHieu, dm2.TenCongViec, dm2.DonVi, dm2.DM, "", dm2.HeSo, ""))
            Next
        Next

        ' The file name is the enum member name, so the file is DinhMuc.txt in the Data folder
        ' beside the assembly, and WriteAllLines replaces any existing file.
        IO.File.WriteAllLines(IO.Path.Combine(Files.AssemblyDirectory, "Data", LoaiFile.DinhMuc.ToString & ".txt"), out)
    End Sub

    Function TaiFileKhoiLuong() As List(Of DinhMuc)
        Dim out As New List(Of DinhMuc)
        Dim DKS = Files.ReadSampleFile(LoaiFile.KhoiLuongMau)
        For i = 0 To DKS.Length - 1
            Dim cols = DKS(i).Split(vbTab).Select(Function(x) x.Trim).ToList
            If cols(0) <> "" Then
                If cols.Count >= 5 Then
                    Dim dm As New DinhMuc
                    dm.STT = cols(0)
                    dm.MaHieu = cols(1)
                    dm.TenCongViec = cols(2)
                    dm.DonVi = cols(3)
                    ' Here the comma is a decimal mark, so "2,5" becomes 2.5.
                    dm.KhoiLuong = CDouble(cols(4).Replace(",", "."))
                    out.Add(dm)
                End If
            End If
        Next
        Return out
    End Function

    ''' <summary>
    ''' Copies every norm with quantity 1, so each item is priced for one unit; the objects in the
    ''' input list keep their own quantities.
    ''' </summary>
    Function TaiFileKhoiLuongDemo(ByVal DMS As List(Of DinhMuc))
        Dim out As New List(Of DinhMuc)
        For i = 0 To DMS.Count - 1
            Dim s = Clone(DMS(i))
            s.KhoiLuong = 1
            out.Add(s)
        Next
        Return out
    End Function

    ''' <summary>
    ''' Changes the given item in place; no copy is made.
    ''' </summary>
    Sub UpdateDM(ByVal DMS As DinhMuc, ByVal kl As Double, ByVal hm As String, ByVal diengiai As List(Of String))
        DMS.KhoiLuong = kl
        DMS.HangMuc = hm
        DMS.DienGiai = diengiai
    End Sub

    Function TaiFileKhoiLuong(ByVal DMS As List(Of DinhMuc), ByVal kls As List(Of Double)) As List(Of DinhMuc)
        Dim out As New List(Of DinhMuc)
        ' Pairs norms and quantities by position and stops at the shorter list, so three norms and
        ' two quantities give two items.
        For i = 0 To Math.Min(kls.Count, DMS.Count) - 1
            Dim sl = Clone(DMS(i))
            sl.KhoiLuong = kls(i)
            out.Add(sl)
        Next
        Return out
    End Function

    Function TaiFileGiaThang() As List(Of DinhMuc)
        Dim out As New List(Of DinhMuc)
        Dim DKS = Files.ReadSampleFile(LoaiFile.GiaThangMau)
        For i = 0 To DKS.Length - 1
            Dim cols = DKS(i).Split(vbTab).Select(Function(x) x.Trim).ToList
            If cols(0) <> "" Then
                If cols.Count >= 5 Then
                    Dim dm As New DinhMuc
                    dm.STT = cols(0)
                    dm.MaHieu = cols(1)
                    dm.TenCongViec = cols(2)
                    dm.DonVi = cols(3)
                    ' In this file the comma is a thousands separator and is removed, so "12,500"
                    ' becomes 12500; the same value is stored in both DonGia and GiaThang.
                    dm.DonGia = CDouble(cols(4).Replace(",", ""))
                    dm.GiaThang = CDouble(cols(4).Replace(",", ""))
                    ' Uses the same type rule as TaiFile, applied to the code in column 1.
                    If cols(1).ToUpper = "NC" Then
                        dm.LoaiDinhMuc = LoaiDinhMuc.NC
                    ElseIf cols(1).ToUpper.Contains("V") OrElse cols(1).ToUpper.Contains("TT") Then
                        dm.LoaiDinhMuc = LoaiDinhMuc.VL
                    Else
                        dm.LoaiDinhMuc = LoaiDinhMuc.M
                    End If
                    out.Add(dm)
                End If
            End If
        Next
        Return out
    End Function

    Sub SaveFileGiaThang(ByVal dms As List(Of DinhMuc))
        Dim out As New List(Of String)
        For i = 0 To dms.Count - 1
            ' Row numbers start at 0 but are still non-empty, so TaiFileGiaThang reads every row
            ' back, with the code in column 1 and the price in column 4.
            Dim line = String.Join(vbTab, i.ToString, dms(i).MaHieu, dms(i).TenCongViec, dms(i).DonVi, dms(i).GiaThang)
            out.Add(line)
        Next

        IO.File.WriteAllLines(IO.Path.Combine(Files.AssemblyDirectory, "Data", LoaiFile.GiaThangMau.ToString & ".txt"), out)
    End Sub

    ''' <summary>
    ''' Parses with the current culture. If obj.ToString throws, for example when obj is Nothing,
    ''' the exception is caught and def is returned; the TextBox and Label overloads below parse the
    ''' control's Text the same way.
    ''' </summary>
    Function CDouble(ByVal obj As Object, Optional ByVal def As Double = 0) As Double
        Dim ret As Double = def
        Try
            Double.TryParse(obj.ToString(), ret)
        Catch
        End Try
        Return ret
    End Function

    Function CDouble(ByVal obj As TextBox, Optional ByVal def As Double = 0) As Double
        Dim ret As Double = def
        Try
            Double.TryParse(obj.Text(), ret)
        Catch
        End Try
        Return ret
    End Function

    Function CDouble(ByVal obj As Label, Optional ByVal def As Double = 0) As Double
        Dim ret As Double = def
        Try
            Double.TryParse(obj.Text(), ret)
        Catch
        End Try
        Return ret
    End Function
End Module
End Namespace
