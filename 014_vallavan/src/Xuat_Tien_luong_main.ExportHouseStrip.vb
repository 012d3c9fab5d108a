' Writes data sets to comma-separated text files, and builds a strip-foundation quantity table
' from data attached to drawing lines. The AutoCAD command XUATTLMONGBANG1 asks for a selection
' and reads a '^'-separated string stored as extended data on the selected Line entities. It
' scales those fields to metres and computes each work quantity twice: as a printable "formula =
' result" string and as a number rounded to three decimals. The numbers feed two totals, and the
' strings and totals go with a picked point to EX_DT_TL_MB1. The two export methods and the Load
' handler are separate from this command path.
Imports sxcad.mdl_mongdon
Imports Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports System.Windows.Forms.Application
Imports MySql.Data.MySqlClient
Imports System.IO
Partial Public Class Xuat_Tien_luong_main
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Joins every row of every table into one text, with values separated by commas and one row
    ''' per line. Tables follow each other with no separator or header line. Each value is written
    ''' through ToString, so a DBNull becomes an empty field.
    ''' </summary>
    Private Sub ExportDatasetTotxt(MyDataSet As DataSet)
        Dim MyDataTable As DataTable
        Dim sb As New Text.StringBuilder()
        Dim IsFirstRow As Boolean = True
        Dim sfd As New SaveFileDialog()
        With sfd
            .Title = "Chọn nơi lưu..."
            .Filter = "Tập tin Excel (*.txt)|*.txt"
            ' Cancelling returns before any StreamWriter exists, so no file is created or
            ' overwritten.
            If .ShowDialog() = Windows.Forms.DialogResult.Cancel Then
                Exit Sub
            End If
        End With

        ' The file is created or truncated only after the dialog returns a path. The whole text is
        ' written once, after the loop.
        Dim sw As New IO.StreamWriter(sfd.FileName)
        Try
            For Each MyDataTable In MyDataSet.Tables
                For Each dr As DataRow In MyDataTable.Rows
                    ' Resetting the flag for each row puts commas between values but none before
                    ' the first value of a row.
                    IsFirstRow = True
                    For Each item In dr.ItemArray
                        If Not IsFirstRow Then
                            sb.Append(",")
                        End If
                        sb.Append(item.ToString())
                        IsFirstRow = False
                    Next
                    sb.Append(Environment.NewLine)
                Next
            Next
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            MsgBox(ex.Message())
        End Try
        ' WriteLine adds one more newline after the last row's own newline.
        sw.WriteLine(sb.ToString)
        sw.Close()
    End Sub

    ''' <summary>
    ''' Produces the same output as ExportDatasetTotxt; only the file filter offered in the dialog
    ''' differs.
    ''' </summary>
    Private Sub ExportDatasetTocsv(MyDataSet As DataSet)
        Dim MyDataTable As DataTable
        Dim sb As New Text.StringBuilder()
        Dim IsFirstRow As Boolean = True
        Dim sfd As New SaveFileDialog()
        With sfd
            .Title = "Chọn nơi lưu..."
            .Filter = "Tập tin Excel (*.csv)|*.csv"
            If .ShowDialog() = Windows.Forms.DialogResult.Cancel Then
                Exit Sub
            End If
        End With

        Dim sw As New IO.StreamWriter(sfd.FileName)
        Try
            For Each MyDataTable In MyDataSet.Tables
                For Each dr As DataRow In MyDataTable.Rows
                    IsFirstRow = True
                    For Each item In dr.ItemArray
                        If Not IsFirstRow Then
                            sb.Append(",")
                        End If
                        sb.Append(item.ToString())
                        IsFirstRow = False
                    Next
                    sb.Append(Environment.NewLine)
                Next
            Next
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            MsgBox(ex.Message())
        End Try
        sw.WriteLine(sb.ToString)
        sw.Close()
    End Sub

    Private Sub Xuat_Tien_luong_main_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Passes this form and the fixed key path "sxCAD\xuat_tien_luong" to LoadAllSettings each
        ' time the form loads.
        RegistryHelper_lanhto.LoadAllSettings("sxCAD\xuat_tien_luong", Me)
    End Sub

#Region "XUẤT TIỀN LƯƠNG"

    ''' <summary>
    ''' The instance method carries the command attribute, and all the work is in the shared method
    ''' it calls.
    ''' </summary>
    <CommandMethod("XUATTLMONGBANG1")>
    Public Sub Xuat_Tien_luong_Mong_bang11()
        xuat_tien_luong_mong_bang1()
    End Sub
    Public Shared Sub xuat_tien_luong_mong_bang1()
        ' From here on, a failing statement is skipped and execution continues with the next one.
        ' A short or unparsable data string therefore leaves the affected variables at their
        ' earlier values, which is zero if nothing has been set yet.
        On Error Resume Next

        Dim ed As Editor = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor
        Dim psr As PromptSelectionResult = ed.GetSelection()
        Dim ss As SelectionSet = psr.Value
        If ss.Count = 0 Then
            Exit Sub
        End If
        Dim Db As Database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
        Dim Tr As Transaction = Db.TransactionManager.StartTransaction()
        Dim L_mongdon_C1 As Decimal, B1_mongdon_C1 As Decimal, B2_Mongdon_C1 As Decimal, H_mongdon_C1 As Decimal, T1_mongdon_C1 As Decimal, H_CONGXON As Decimal, M_CONGXON As Decimal,
            L_THEPMONGBANG As Decimal, H3_mongdon_C1 As Decimal, L1_mongdon_C1 As Decimal, L2_mongdon_C1 As Decimal, N_mongdon_C1 As Decimal, B_CO_MONGDON As Decimal, H_CO_MONGDON As Decimal, H_DAYMONG As Decimal, B_THEP_MONG As Decimal, B_THEPMONGBANG As Decimal
        ' Each Line with this data overwrites the same variables. With several such lines
        ' selected, only the last one in selection order shapes the table. With none, every
        ' dimension stays zero.
        For Each selobj As SelectedObject In ss
            Dim ent As Entity = Tr.GetObject(selobj.ObjectId, OpenMode.ForRead)
            ' Compares the exact runtime type name, so only plain Line entities are read.
            If ent.GetType().Name = "Line" Then

                Dim bia_Line = CType(ent, Line)
                Dim dbObj As DBObject = Tr.GetObject(bia_Line.ObjectId, OpenMode.ForRead)
                Dim rb As ResultBuffer = dbObj.GetXDataForApplication(mdl_mongdon.XData_TL_MONGBANG)
                If rb <> Nothing Then
                    Dim Xdata As String = ""
                    ' If the data holds several ASCII strings, the last one is kept.
                    For Each rbItem As TypedValue In rb
                        If rbItem.TypeCode() = CType(DxfCode.ExtendedDataAsciiString, Integer) Then
                            Xdata = rbItem.Value
                        End If
                    Next
                    ' The string must have at least 17 fields separated by '^', given in
                    ' millimetres. Dividing by 1000 gives metres, for example 1200 becomes 1.2.
                    ' Field 9 (a count) and field 16 (the steel in kg) are not divided.
                    Dim xdataParts() As String = Xdata.Split(CType("^", Char))
                    ' CDbl parses with the current culture, so the decimal separator in the stored
                    ' text must match it. The Decimal values are later concatenated into the
                    ' formula strings with the same culture.
                    L_mongdon_C1 = CType((CDbl(xdataParts(0)) / 1000), Decimal)
                    B1_mongdon_C1 = CType((CDbl(xdataParts(1)) / 1000), Decimal)
                    B2_Mongdon_C1 = CType((CDbl(xdataParts(2)) / 1000), Decimal)
                    H_mongdon_C1 = CType((CDbl(xdataParts(3)) / 1000), Decimal)
                    T1_mongdon_C1 = CType((CDbl(xdataParts(4)) / 1000), Decimal)
                    H_CONGXON = CType((CDbl(xdataParts(5)) / 1000), Decimal)
                    M_CONGXON = CType((CDbl(xdataParts(6)) / 1000), Decimal)
                    L_THEPMONGBANG = CType((CDbl(xdataParts(7)) / 1000), Decimal)
                    H3_mongdon_C1 = CType((CDbl(xdataParts(8)) / 1000), Decimal)
                    L1_mongdon_C1 = CType((CDbl(xdataParts(9))), Decimal)
                    L2_mongdon_C1 = CType((CDbl(xdataParts(10)) / 1000), Decimal)
                    N_mongdon_C1 = CType((CDbl(xdataParts(11)) / 1000), Decimal)
                    B_CO_MONGDON = CType((CDbl(xdataParts(12)) / 1000), Decimal)
                    H_CO_MONGDON = CType((CDbl(xdataParts(13)) / 1000), Decimal)
                    H_DAYMONG = CType((CDbl(xdataParts(14)) / 1000), Decimal)
                    B_THEP_MONG = CType((CDbl(xdataParts(15)) / 1000), Decimal)
                    B_THEPMONGBANG = CType((CDbl(xdataParts(16))), Decimal)
                End If
            End If
        Next
        ' The transaction is only read from and is disposed without Commit.
        If Tr IsNot Nothing Then
            Tr.Dispose()
        End If

        Dim DGBM1_TL_COTHEP_SANBETONG_MD As String, BÊTÔNGM200_SAN_MD As String, DAMLOT_SAN_MD As String, DAMLOT_SAN_MD_KL_ As Decimal, CATXBM1000X20000_ As String, CATXBM1000X20000__KL_ As Decimal, COFFA_BETONG_SAN_MD As String,
            COFFA_BETONG_SAN_MD_KL_ As Decimal,
            DGBM1_TL_COTHEP_CONG_SUON_MD As String, BÊTÔNGM200_CO As Decimal, CATXBM1000X20000_CO As String, CATXBM1000X20000_CO__KL_ As Decimal, COFFA_BETONG_CO As String,
            COFFA_BETONG_CO_KL_ As Decimal, DGBM1_TL_ĐAO_ĐAT_SAN_MONG_MD As String, DGBM1_TL_ĐAO_ĐAT_SAN_MONG_MD_KL_ As Decimal, THU_CONG_BANG_TAY As String, Don_gia_tong_cong_KL As String, DGBM1_TL_ĐẮP_ĐẤT_MD As String, DGBM1_TL_ĐẮP_ĐẤT_MD_KL_ As Decimal,
            DGBM1_TL_ĐỔ_BÊTÔNG_MD As String, DGBM1_TL_ĐỔ_BÊTÔNG_MD_KL_ As Decimal, DGBM1_TL_ĐÓNG_VAN_KHUON_CƯA_XẺ_MD As String, DGBM1_TL_ĐÓNG_VAN_KHUON_CƯA_XẺ_MD_KL_ As Decimal

        ' Each item has a text form and, for most, a numeric _KL_ twin built from the same
        ' expression. A change to one formula must be made in both. For example, B1=0.5, L=1.2,
        ' B2=0.5 and H=0.3 give "(0.5+1.2+0.5)*0.3*0.1 = 0.066".
        DGBM1_TL_COTHEP_SANBETONG_MD = "(" & B1_mongdon_C1 & "+" & L_mongdon_C1 & "+" & B2_Mongdon_C1 & ")*" & H_mongdon_C1 & "*" & 0.1 & " = " & (Math.Round(((B1_mongdon_C1 + L_mongdon_C1 + B2_Mongdon_C1) * H_mongdon_C1) * 0.1, 3))
        BÊTÔNGM200_SAN_MD = CType((Math.Round(((B1_mongdon_C1 + L_mongdon_C1 + B2_Mongdon_C1) * H_mongdon_C1) * 0.1, 3)), String)
        DAMLOT_SAN_MD = 2 & "*(" & B1_mongdon_C1 & "+" & L_mongdon_C1 & "+" & B2_Mongdon_C1 & "+" & H_mongdon_C1 & ")*" & 0.1 & " = " & (Math.Round(((2 * (B1_mongdon_C1 + L_mongdon_C1 + B2_Mongdon_C1 + H_mongdon_C1)) * 0.1), 3))
        DAMLOT_SAN_MD_KL_ = (Math.Round(((2 * (B1_mongdon_C1 + L_mongdon_C1 + B2_Mongdon_C1 + H_mongdon_C1)) * 0.1), 3))
        CATXBM1000X20000_ = 2 & "*(" & B1_mongdon_C1 & "+" & L_mongdon_C1 & "+" & B2_Mongdon_C1 & "+" & H_mongdon_C1 & ")*" & H_CONGXON & " = " & (Math.Round(((2 * (B1_mongdon_C1 + L_mongdon_C1 + B2_Mongdon_C1 + H_mongdon_C1)) * H_CONGXON), 3))
        CATXBM1000X20000__KL_ = (Math.Round(((2 * (B1_mongdon_C1 + L_mongdon_C1 + B2_Mongdon_C1 + H_mongdon_C1)) * H_CONGXON), 3))
        ' The factor L_THEPMONGBANG - H_CONGXON - M_CONGXON is a derived height. For example, 1.5
        ' - 0.1 - 0.8 gives 0.6. The terms L2/2 + L + L2/2 add up to L + L2.
        COFFA_BETONG_SAN_MD = 2 & "*(" & (L2_mongdon_C1 / 2) & "+" & L_mongdon_C1 & "+" & (L2_mongdon_C1 / 2) & "+" & H3_mongdon_C1 & ")*" & (L_THEPMONGBANG - H_CONGXON - M_CONGXON) & " = " & (Math.Round((2 * ((L2_mongdon_C1 / 2) + L_mongdon_C1 + (L2_mongdon_C1 / 2) + H3_mongdon_C1)) * (L_THEPMONGBANG - H_CONGXON - M_CONGXON), 3))
        COFFA_BETONG_SAN_MD_KL_ = (Math.Round((2 * ((L2_mongdon_C1 / 2) + L_mongdon_C1 + (L2_mongdon_C1 / 2) + H3_mongdon_C1)) * (L_THEPMONGBANG - H_CONGXON - M_CONGXON), 3))

        ' L1 is the one field not divided by 1000, so it multiplies as a count. For example, L1=2,
        ' L2=0.4, N=0.3 and B_CO_MONGDON=0.2 give 2*2*(0.4+0.3)*0.2 = 0.56.
        DGBM1_TL_COTHEP_CONG_SUON_MD = L1_mongdon_C1 & "*" & 2 & "*(" & L2_mongdon_C1 & "+" & N_mongdon_C1 & ")*" & B_CO_MONGDON & " = " & (Math.Round(((L1_mongdon_C1 * 2) * (L2_mongdon_C1 + N_mongdon_C1)) * B_CO_MONGDON, 3))
        BÊTÔNGM200_CO = (Math.Round(((L1_mongdon_C1 * 2) * (L2_mongdon_C1 + N_mongdon_C1)) * B_CO_MONGDON, 3))
        CATXBM1000X20000_CO = 2 & "*(" & H_CO_MONGDON & "+" & H_DAYMONG & ")*" & B_THEP_MONG & " = " & (Math.Round(((2 * (H_CO_MONGDON + H_DAYMONG)) * B_THEP_MONG), 3))
        CATXBM1000X20000_CO__KL_ = (Math.Round(((2 * (H_CO_MONGDON + H_DAYMONG)) * B_THEP_MONG), 3))
        COFFA_BETONG_CO = "(" & B1_mongdon_C1 & "+" & L_mongdon_C1 & "+" & B2_Mongdon_C1 & ")*" & H_mongdon_C1 & "*" & H_CONGXON & " = " & (Math.Round(((B1_mongdon_C1 + L_mongdon_C1 + B2_Mongdon_C1) * H_mongdon_C1) * H_CONGXON, 3))
        COFFA_BETONG_CO_KL_ = (Math.Round(((B1_mongdon_C1 + L_mongdon_C1 + B2_Mongdon_C1) * H_mongdon_C1) * H_CONGXON, 3))
        ' Has the shape of the frustum-pit volume h/6*(a*b + (a+c)*(b+d) + c*d). Here h is
        ' M_CONGXON, a is H, b is B1+L+B2, c is H3 and d is L2+L. The text repeats every term so
        ' the printed formula matches the number.
        DGBM1_TL_ĐAO_ĐAT_SAN_MONG_MD = M_CONGXON & "/" & 6 & "*(" & H_mongdon_C1 & "*(" & B1_mongdon_C1 & "+" & L_mongdon_C1 & "+" & B2_Mongdon_C1 & ")+(" & H_mongdon_C1 & "+" & H3_mongdon_C1 & ")*(" & B1_mongdon_C1 & "+" & L_mongdon_C1 & "+" & B2_Mongdon_C1 & "+" & L2_mongdon_C1 & "+" & L_mongdon_C1 & ")+" & H3_mongdon_C1 & "*" & (L2_mongdon_C1 + L_mongdon_C1) & ") = " & (Math.Round(((M_CONGXON / 6) * (H_mongdon_C1 * (B1_mongdon_C1 + L_mongdon_C1 + B2_Mongdon_C1) + (H_mongdon_C1 + H3_mongdon_C1) * (B1_mongdon_C1 + L_mongdon_C1 + B2_Mongdon_C1 + L2_mongdon_C1 + L_mongdon_C1) + H3_mongdon_C1 * (L2_mongdon_C1 + L_mongdon_C1))), 3))
        DGBM1_TL_ĐAO_ĐAT_SAN_MONG_MD_KL_ = (Math.Round(((M_CONGXON / 6) * (H_mongdon_C1 * (B1_mongdon_C1 + L_mongdon_C1 + B2_Mongdon_C1) + (H_mongdon_C1 + H3_mongdon_C1) * (B1_mongdon_C1 + L_mongdon_C1 + B2_Mongdon_C1 + L2_mongdon_C1 + L_mongdon_C1) + H3_mongdon_C1 * (L2_mongdon_C1 + L_mongdon_C1))), 3))
        DGBM1_TL_ĐẮP_ĐẤT_MD = "(" & (L2_mongdon_C1 / 2) & "+" & L_mongdon_C1 & "+" & (L2_mongdon_C1 / 2) & ")*" & H3_mongdon_C1 & "*" & (L_THEPMONGBANG - H_CONGXON - M_CONGXON) & " = " & (Math.Round((((L2_mongdon_C1 / 2) + L_mongdon_C1 + (L2_mongdon_C1 / 2)) * H3_mongdon_C1) * (L_THEPMONGBANG - H_CONGXON - M_CONGXON), 3))
        DGBM1_TL_ĐẮP_ĐẤT_MD_KL_ = (Math.Round((((L2_mongdon_C1 / 2) + L_mongdon_C1 + (L2_mongdon_C1 / 2)) * H3_mongdon_C1) * (L_THEPMONGBANG - H_CONGXON - M_CONGXON), 3))
        DGBM1_TL_ĐỔ_BÊTÔNG_MD = L1_mongdon_C1 & "*" & L2_mongdon_C1 & "*" & N_mongdon_C1 & "*" & B_CO_MONGDON & " = " & (Math.Round(((L1_mongdon_C1 * L2_mongdon_C1) * N_mongdon_C1) * B_CO_MONGDON, 3))
        DGBM1_TL_ĐỔ_BÊTÔNG_MD_KL_ = (Math.Round(((L1_mongdon_C1 * L2_mongdon_C1) * N_mongdon_C1) * B_CO_MONGDON, 3))
        ' Math.Round with a digit count rounds midpoints to even, so a result exactly halfway at
        ' the fourth decimal rounds toward the even third digit.
        DGBM1_TL_ĐÓNG_VAN_KHUON_CƯA_XẺ_MD = H_CO_MONGDON & "*" & H_DAYMONG & "*" & B_THEP_MONG & " = " & (Math.Round((H_CO_MONGDON * H_DAYMONG) * B_THEP_MONG, 3))
        DGBM1_TL_ĐÓNG_VAN_KHUON_CƯA_XẺ_MD_KL_ = (Math.Round((H_CO_MONGDON * H_DAYMONG) * B_THEP_MONG, 3))
        ' This total is the sum of the five rounded formwork quantities, converted to text with the
        ' current culture.
        Don_gia_tong_cong_KL = CType(DAMLOT_SAN_MD_KL_ + CATXBM1000X20000__KL_ + COFFA_BETONG_SAN_MD_KL_ + BÊTÔNGM200_CO + CATXBM1000X20000_CO__KL_, String)
        ' This second total uses the five rounded concrete quantities, so no item is counted in
        ' both sums.
        THU_CONG_BANG_TAY = CType(COFFA_BETONG_CO_KL_ + DGBM1_TL_ĐAO_ĐAT_SAN_MONG_MD_KL_ + DGBM1_TL_ĐẮP_ĐẤT_MD_KL_ + DGBM1_TL_ĐỔ_BÊTÔNG_MD_KL_ + DGBM1_TL_ĐÓNG_VAN_KHUON_CƯA_XẺ_MD_KL_, String)
        ' The chosen point's X and Y become the table's insertion position.
        ChonDiemChen(Point3d.Origin, pt, "Chọn vị trí đặt bảng dự toán móng băng")
        ' The table receives the text forms and the two totals. The separate _KL_ numbers are used
        ' only inside those totals. B_THEPMONGBANG is passed in two argument positions.
        Call xuat_tien_luong_ra_cad.EX_DT_TL_MB1(pt.X, pt.Y, 11, "MÓNG BĂNG", DGBM1_TL_COTHEP_SANBETONG_MD, BÊTÔNGM200_SAN_MD, DAMLOT_SAN_MD, CATXBM1000X20000_, COFFA_BETONG_SAN_MD, DGBM1_TL_COTHEP_CONG_SUON_MD, CATXBM1000X20000_CO, Don_gia_tong_cong_KL, B_THEPMONGBANG, B_THEPMONGBANG, COFFA_BETONG_CO, DGBM1_TL_ĐAO_ĐAT_SAN_MONG_MD, DGBM1_TL_ĐẮP_ĐẤT_MD, DGBM1_TL_ĐỔ_BÊTÔNG_MD, DGBM1_TL_ĐÓNG_VAN_KHUON_CƯA_XẺ_MD, THU_CONG_BANG_TAY)
    End Sub

#End Region

End Class
