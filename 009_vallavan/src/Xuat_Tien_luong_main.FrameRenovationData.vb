' Turns structural-plan data stored on a drawing line into a text table of quantities for column,
' beam and slab renovation work, and writes single values into spreadsheet cells.
' Create_Data_MBKC_OK asks the user to select objects in the active AutoCAD drawing. It reads the
' extended data string of the first selected Line that carries it, splits that string into sixteen
' numeric fields and computes formwork and concrete quantities. Each quantity becomes a text line
' showing the full arithmetic and its rounded result. These lines are collected under section
' headings in a one-column DataTable. Set_Range_Value is a separate helper that addresses a sheet
' cell by column letter and row number.
Imports System.Runtime.InteropServices.Marshal

Imports Autodesk.AutoCAD
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports acadApp = Autodesk.AutoCAD.ApplicationServices.Application

Imports System.Data.OleDb

Partial Public Class Xuat_Tien_luong_main
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The cell address is built by plain concatenation, so column "C" and row 12 give "C12". The
    ''' sheet is late-bound, so Range and Value are resolved only at run time.
    ''' </summary>
    Public Sub Set_Range_Value(ByVal tSheet As Object, ByVal Column_Label As String, ByVal Row_Num As Integer, ByVal tValue As Object)
        Dim tRange = Column_Label & Row_Num
        tSheet.Range(tRange).Value = tValue
    End Sub

#Region "CÔNG TÁC CẢI TẠO DẦM, CỘT, SÀN "
    ''' <summary>
    ''' Stops at the first selected Line that has the structural-plan extended data, so later
    ''' selected objects are not examined. The caller gets Nothing when the selection is empty or no
    ''' Line qualifies.
    ''' </summary>
    Private Function Create_Data_MBKC_OK(ByVal originData As String) As DataTable
        ' Any failing statement is skipped and execution carries on. A missing or non-numeric
        ' field, or a zero line width used as a divisor, makes the function return Nothing. If
        ' Return is never reached, the caller gets Nothing.
        On Error Resume Next

        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument
        Dim editor As Editor = doc.Editor

        ' Prompts the user in the drawing editor; the result's Value holds the picked objects.
        Dim oPSR = editor.GetSelection
        Dim oSS As SelectionSet = oPSR.Value

        ' An empty selection ends the function before any transaction is opened.
        If oSS.Count = 0 Then
            Exit Function
        End If

        Dim db As Database = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database
        ' Objects are only read, and the transaction is disposed at End Using without a commit,
        ' which is enough because nothing is modified.
        Using Tran As Transaction = db.TransactionManager.StartTransaction
            For Each obj As SelectedObject In oSS
                Dim ent As Entity = Tran.GetObject(obj.ObjectId, OpenMode.ForRead)

                'Lọc chỉ lấy đối tượng là 1 đường thẳng
                If ent.GetType.Name = "Line" Then
                    ' The check above compares the exact runtime type name, so polylines, arcs and
                    ' other curves are skipped even when they carry the same extended data.
                    Dim oLine = CType(ent, Line)
                    'Lọc chỉ lấy đối tượng có dữ liệu mặt bằng kết cấu
                    Dim Line_Object = Tran.GetObject(oLine.ObjectId, OpenMode.ForRead)
                    ' Only extended data registered under the application name held in
                    ' mdl_mongdon.XData_MAT_BANG_KET_CAU is read. A line without it yields Nothing
                    ' and is passed over.
                    Dim rbXData = Line_Object.GetXDataForApplication(mdl_mongdon.XData_MAT_BANG_KET_CAU)
                    If Not rbXData Is Nothing Then
                        Dim strContent As String = ""
                        For Each typedVal As TypedValue In rbXData
                            ' Code 1000 marks a string entry; if several are present, the last one
                            ' wins.
                            If typedVal.TypeCode = 1000 Then
                                strContent = typedVal.Value
                            End If
                        Next

                        'Tach data do vao mang data
                        Dim Data_Array() As String = strContent.Split("^")
                        ' A line whose first 16 fields AllNumeric rejects ends the whole search
                        ' with Nothing instead of moving on to the next selected object.
                        If Not AllNumeric(Data_Array, 16) Then Return Nothing
                        ' Field 0 is a divisor in several formulas below, so a zero here returns
                        ' Nothing before any division happens.
                        If Double.Parse(Data_Array(0)) = 0 Then Return Nothing

                        'Lan luot phan tich data
                        Dim LineWidth_By_Num = CDec(CDbl(Data_Array(0)))
                        ' Fields 0, 4, 8 and 12 are used as stored, while every other field is
                        ' divided by 1000, so a stored 300 becomes 0.3. Converting to Decimal
                        ' keeps the later arithmetic and rounding in decimal rather than binary
                        ' floating point.
                        Dim W_of_OB_By_Num = CDec(CDbl(Data_Array(1)) / 1000)
                        Dim D_of_OB_By_Num = CDec(CDbl(Data_Array(2)) / 1000)
                        Dim pass_D_of_OB_By_Num = CDec(CDbl(Data_Array(3)) / 1000)
                        Dim Column_Num = CDec(CDbl(Data_Array(4)))
                        Dim W_of_Column_by_Num = CDec(CDbl(Data_Array(5)) / 1000)
                        Dim L_of_Column_by_Num = CDec(CDbl(Data_Array(6)) / 1000)
                        Dim pass_D_of_Column_by_Num = CDec(CDbl(Data_Array(7)) / 1000)
                        Dim Beam_Num = CDec(CDbl(Data_Array(8)))
                        Dim W_of_Beam_by_Num = CDec(CDbl(Data_Array(9)) / 1000)
                        Dim H_of_BTIEP_Tuong_by_Num = CDec(CDbl(Data_Array(10)) / 1000)
                        Dim pass_H_of_Beam_by_Num = CDec(CDbl(Data_Array(11)) / 1000)
                        Dim Deck_Num = CDec(CDbl(Data_Array(12)))
                        Dim W_of_Deck_by_Num = CDec(CDbl(Data_Array(13)) / 1000)
                        Dim D_of_Deck_by_Num = CDec(CDbl(Data_Array(14)) / 1000)
                        Dim pass_D_of_Deck_by_Num = CDec(CDbl(Data_Array(15)) / 1000)

                        'BẢNG TIÊN LƯỢNG DỰ TOÁN CỘT, DẦM, SÀN
                        '1. Ván khuôn cột, dầm, sàn (m2)
                        Dim ASLN = Math.Round((Deck_Num / LineWidth_By_Num) * W_of_Deck_by_Num * 2 * (D_of_Deck_by_Num + pass_D_of_Deck_by_Num) - LineWidth_By_Num * pass_D_of_OB_By_Num * 2 * (D_of_Deck_by_Num + pass_D_of_Deck_by_Num), 3)
                        ' Worked through ASLN above: field 0 = 4, field 12 = 2, fields 13, 14, 15
                        ' = 1000, 200, 100 and field 3 = 50 give 2/4*1*2*(0.2+0.1) - 4*0.05*2*0.3
                        ' = 0.3 - 0.12 = 0.18. The text repeats the formula with its operand
                        ' values, but prints the quotient of field 12 and field 0 already
                        ' evaluated, here 0.5.
                        Dim CV_Phan_Te As String = (Deck_Num / LineWidth_By_Num).ToString & "*" & W_of_Deck_by_Num.ToString & "*" & 2 & "*(" & D_of_Deck_by_Num.ToString & "+" & pass_D_of_Deck_by_Num.ToString & ")-" & LineWidth_By_Num.ToString & "*" & pass_D_of_OB_By_Num.ToString & "*" & 2 & "*(" & D_of_Deck_by_Num.ToString & "+" & pass_D_of_Deck_by_Num.ToString & ") = " & ASLN.ToString

                        ' Adds the beam and column terms and subtracts a deck term scaled by the
                        ' column field 7; unlike ASLN, nothing here is divided by field 0.
                        Dim TLN = Math.Round(Beam_Num * W_of_Beam_by_Num * (H_of_BTIEP_Tuong_by_Num + 2 * pass_H_of_Beam_by_Num) + Column_Num * W_of_Column_by_Num * (L_of_Column_by_Num + 2 * pass_D_of_Column_by_Num) - Deck_Num * (pass_D_of_Column_by_Num * 2 * (D_of_Deck_by_Num + pass_D_of_Deck_by_Num)), 3)
                        ' Decimal ToString follows the current culture, so the decimal separator
                        ' in these formula strings depends on the machine's settings.
                        Dim Dam_Qua_Ct As String = Beam_Num.ToString & "*" & W_of_Beam_by_Num.ToString & "*(" & H_of_BTIEP_Tuong_by_Num.ToString & "+" & 2 & "*" & pass_H_of_Beam_by_Num.ToString & ")+" & Column_Num.ToString & "*" & W_of_Column_by_Num.ToString & "*(" & L_of_Column_by_Num.ToString & "+" & 2 & "*" & pass_D_of_Column_by_Num.ToString & ")-" & Deck_Num.ToString & "*(" & pass_D_of_Column_by_Num.ToString & "*" & 2 & "*(" & D_of_Deck_by_Num.ToString & "+" & pass_D_of_Deck_by_Num.ToString & ")) = " & TLN.ToString

                        ' Field 0 multiplies the whole bracket, and the deck, beam and column
                        ' cross-sections are subtracted inside it, so large beam or column values
                        ' can make the result negative.
                        Dim CM_Coc = Math.Round(LineWidth_By_Num * (W_of_OB_By_Num * D_of_OB_By_Num + 2 * pass_D_of_OB_By_Num * (W_of_OB_By_Num + D_of_OB_By_Num) - Deck_Num / LineWidth_By_Num * D_of_Deck_by_Num * pass_D_of_Deck_by_Num - Beam_Num * W_of_Beam_by_Num * H_of_BTIEP_Tuong_by_Num - Column_Num * W_of_Column_by_Num * L_of_Column_by_Num), 3)
                        Dim CV_Coc As String = LineWidth_By_Num.ToString & "*(" & W_of_OB_By_Num.ToString & "*" & D_of_OB_By_Num.ToString & "+" & 2 & "*" & pass_D_of_OB_By_Num.ToString & "*(" & W_of_OB_By_Num.ToString & "+" & D_of_OB_By_Num.ToString & ")-" & (Deck_Num / LineWidth_By_Num).ToString & "*" & D_of_Deck_by_Num.ToString & "*" & pass_D_of_Deck_by_Num.ToString & "-" & Beam_Num.ToString & "*" & W_of_Beam_by_Num.ToString & "*" & H_of_BTIEP_Tuong_by_Num.ToString & "-" & Column_Num.ToString & "*" & W_of_Column_by_Num.ToString & "*" & L_of_Column_by_Num.ToString & ") = " & CM_Coc.ToString

                        '2. Bê tông cột, dầm, sàn (m3)
                        Dim ASLC = Math.Round(Deck_Num / LineWidth_By_Num * (W_of_Deck_by_Num * D_of_Deck_by_Num * pass_D_of_Deck_by_Num - LineWidth_By_Num * pass_D_of_OB_By_Num * D_of_Deck_by_Num * pass_D_of_Deck_by_Num), 3)
                        Dim CV_Sat As String = (Deck_Num / LineWidth_By_Num).ToString & "*(" & W_of_Deck_by_Num.ToString & "*" & D_of_Deck_by_Num.ToString & "*" & pass_D_of_Deck_by_Num.ToString & "-" & LineWidth_By_Num.ToString & "*" & pass_D_of_OB_By_Num.ToString & "*" & D_of_Deck_by_Num.ToString & "*" & pass_D_of_Deck_by_Num.ToString & ") = " & ASLC.ToString

                        ' Unlike ASLC, the deck term sits outside the field 0 multiplication and
                        ' uses the column field 7 instead of the deck count divided by field 0.
                        Dim Ong = Math.Round(LineWidth_By_Num * (Beam_Num * W_of_Beam_by_Num * H_of_BTIEP_Tuong_by_Num * pass_H_of_Beam_by_Num + Column_Num * W_of_Column_by_Num * L_of_Column_by_Num * pass_D_of_Column_by_Num) - Deck_Num * pass_D_of_Column_by_Num * D_of_Deck_by_Num * pass_D_of_Deck_by_Num, 3)
                        Dim CV_cnt As String = LineWidth_By_Num.ToString & "*((" & Beam_Num.ToString & "*" & W_of_Beam_by_Num.ToString & "*" & H_of_BTIEP_Tuong_by_Num.ToString & "*" & pass_H_of_Beam_by_Num.ToString & ")+(" & Column_Num.ToString & "*" & W_of_Column_by_Num.ToString & "*" & L_of_Column_by_Num.ToString & "*" & pass_D_of_Column_by_Num.ToString & "))-(" & Deck_Num.ToString & "*" & pass_D_of_Column_by_Num.ToString & "*" & D_of_Deck_by_Num.ToString & "*" & pass_D_of_Deck_by_Num.ToString & ") = " & Ong.ToString

                        ' A plain product of four fields: 4 * 0.3 * 0.2 * 0.1 gives 0.024.
                        ' Math.Round on a Decimal with only a digit count rounds midpoints to
                        ' even, so 0.0125 would become 0.012.
                        Dim KL_BT_San = Math.Round(LineWidth_By_Num * W_of_OB_By_Num * D_of_OB_By_Num * pass_D_of_OB_By_Num, 3)
                        Dim CV_BT_San As String = LineWidth_By_Num.ToString & "*" & W_of_OB_By_Num.ToString & "*" & D_of_OB_By_Num.ToString & "*" & pass_D_of_OB_By_Num.ToString & " = " & KL_BT_San.ToString

                        ' Row order is the report layout: a title, two spacer rows holding a
                        ' single space, then three sections, each a heading followed by label and
                        ' formula pairs.
                        Dim dt As New DataTable
                        dt.Columns.Add("column1")
                        dt.Rows.Add("BẢNG TIÊN LƯỢNG DỰ TOÁN CỘT, DẦM, SÀN")
                        dt.Rows.Add(" ")
                        dt.Rows.Add(" ")

                        dt.Rows.Add("1. Ván khuôn cột, dầm, sàn (m2)")
                        dt.Rows.Add("Ván khuôn cột:")
                        dt.Rows.Add(CV_Phan_Te)
                        dt.Rows.Add("Ván khuôn dầm:")
                        dt.Rows.Add(Dam_Qua_Ct)
                        dt.Rows.Add("Ván khuôn sàn:")
                        dt.Rows.Add(CV_Coc)

                        dt.Rows.Add("2. Bê tông cột, dầm, sàn đá 1x2 mác … # (m3)")
                        dt.Rows.Add("Bê tông cột:")
                        dt.Rows.Add(CV_Sat)
                        dt.Rows.Add("Bê tông dầm:")
                        dt.Rows.Add(CV_cnt)
                        dt.Rows.Add("Bê tông sàn:")
                        dt.Rows.Add(CV_BT_San)

                        ' Plastering reuses the three formwork strings from section 1 unchanged,
                        ' so both sections show identical figures.
                        dt.Rows.Add("3. Trát cột, dầm, sàn (m2)")
                        dt.Rows.Add("Trát cột:")
                        dt.Rows.Add(CV_Phan_Te)
                        dt.Rows.Add("Trát dầm:")
                        dt.Rows.Add(Dam_Qua_Ct)
                        dt.Rows.Add("Trát sàn:")
                        dt.Rows.Add(CV_Coc)

                        ' Returning inside the Using block still disposes the transaction.
                        Return dt
                    End If
                End If
            Next
        End Using

    End Function

#End Region

End Class
