' Builds a one-column DataTable of quantity-estimate text for a column from data stored on a line
' the user picks in the active AutoCAD drawing. The user is asked for a selection, and the
' selected objects are read inside a read-only transaction until the first Line that carries
' extended data under the application name in molDraw.XData_COT. That data's last string record is
' split on "^" into a steel value, a block count and three dimensions per block. The block count
' picks one of ten branches, each building the same sum-of-products formulas as text. The method
' returns the table, or Nothing if the prompt is cancelled, nothing is picked or no picked object
' qualifies.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Partial Public Class Xuat_Tien_luong_main
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reads the user's selection and turns the first qualifying line into an 11-row estimate
    ''' table. Returns Nothing for cancel, an empty selection or no qualifying line, so callers must
    ''' handle Nothing.
    ''' </summary>
    Private Function Create_Data_COT(originData As String) As System.Data.DataTable
        '====== Khai norlazo doi tuong mat du lieu
        '====== Khai norlazo cac doi tuong luu tru gia tri can xuat du toan ra file
        Dim ten_cot As String = ""
        ' Holds the volume formula text, such as "3*0.4*0.3 = 0.36". It starts empty, so a block
        ' count with no matching branch leaves its table row blank.
        Dim MTC As String = ""
        ' Numeric rounded volume. Every branch computes it with the same expression as the total
        ' at the end of MTC, so the two must be changed together.
        Dim KL_Beton As Decimal
        ' Holds the formwork formula text. The table writes this same string twice, under the
        ' formwork heading and again under the plastering heading.
        Dim MVK As String = ""
        Dim DT_VK As Decimal
        ' Holds the steel text, written as the rounded steel value on both sides of an equals
        ' sign.
        Dim SXCT As String = ""
        ' From here on, a failing statement is skipped and execution carries on with the next one,
        ' and no error reaches the caller. For example, a missing or non-numeric field makes its
        ' CDbl line fail, so that variable keeps its default of zero and the sums run on with it.
        On Error Resume Next
        Dim KL_Thep As Decimal
        ' Despite its name, this holds the Editor of the active document. GetSelection is called
        ' with no filter, so any kind of object can be picked, and the type checks happen only
        ' later in the loop.
        Dim AcadApp = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Editor
        ' Blocks until the user finishes picking or presses Escape in the drawing window.
        Dim Mypselectionset As PromptSelectionResult = AcadApp.GetSelection()
        ' The OK case has an empty body and simply falls through. Only Cancel returns early here.
        ' Any other status also continues to the lines below, using whatever Value holds.
        If (Mypselectionset.Status = PromptStatus.OK) Then
        ElseIf Mypselectionset.Status = PromptStatus.Cancel Then
            Return Nothing ' Neu nhan ESC
        End If
        ' The picked objects are walked in the order the selection set gives them. Only the first
        ' qualifying one is used.
        Dim SSet As SelectionSet = Mypselectionset.Value
        ' An empty selection produces no table at all rather than a table of blanks.
        If (SSet.Count = 0) Then
            Return Nothing
        End If
        ' The database comes from the same active document as the Editor above. The transaction
        ' below opens objects through it.
        Dim AcadDb = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database

        '====== Khoi dong giao dich
        Using Tr As Transaction = AcadDb.TransactionManager.StartTransaction
            '====== Doc lieu trong cac doi tuong dong hien tai
            For Each SSObj As Autodesk.AutoCAD.EditorInput.SelectedObject In SSet
                '====== lay doi tuong duoc chon
                Dim Entity As Entity = Tr.GetObject(SSObj.ObjectId, OpenMode.ForRead)
                '====== Kiem tra xem dung doi tuong duong thang khong

                If (Entity.GetType.Name = "Line") Then
                    ' The exact runtime type-name test above admits only entities whose class is
                    ' named Line, so this assignment to a Line variable always has a matching
                    ' type.
                    Dim duongThang As Line = Entity
                    '====== Kiem tra ma ung dung
                    Dim line1 As DBObject = Tr.GetObject(duongThang.ObjectId, OpenMode.ForRead)
                    ' Only the records registered under this application name come back. A line
                    ' without them gets Nothing and is passed over, and the loop moves on to the
                    ' next picked object.
                    Dim rbXData As ResultBuffer = _
                        line1.GetXDataForApplication(molDraw.XData_COT)
                    '====== Neu doi tuong khong duoc tao boi cac ham duoc viet
                    '====== Ma ung dung se la "molDraw"
                    If (rbXData IsNot Nothing) Then
                        '====== Declare variables for XData list
                        Dim dsToi As String = ""
                        ' Each record with type code 1000 (an extended-data string) overwrites
                        ' dsToi, so the last one wins. The application-name record uses code 1001
                        ' and is never taken. With no 1000 record, dsToi stays empty.
                        For Each rb As TypedValue In rbXData


                            '====== Kiem tra xau
                            If rb.TypeCode = 1000 Then
                                ' The record's Object value is converted implicitly to String.
                                dsToi = rb.Value
                            End If
                        Next rb

                        ' Field layout: index 0 is the steel value, index 1 the block count, then
                        ' three fields per block. Block k uses indices 3k-1, 3k and 3k+1, so n
                        ' blocks need 3n+2 fields. Extra fields are ignored. An empty dsToi splits
                        ' into one element, so index 1 fails and soKhoi stays zero.
                        Dim kichThuoc() As String = dsToi.Split("^"c)
                        ' CDbl parses using the current culture's decimal separator. The resulting
                        ' Double is then converted to Decimal on assignment.
                        Dim thepCot As Decimal = CDbl(kichThuoc(0))
                        ' Only the whole values 1 through 10 match a branch below. Any other
                        ' count, including zero from a failed parse, leaves MTC and MVK empty
                        ' while the table is still built.
                        Dim soKhoi As Decimal = CDbl(kichThuoc(1))


                        ten_cot = "CỘT C "
                        ' Math.Round on a Decimal uses round-half-to-even, so a steel value of
                        ' 12.3445 shows as "12.344 = 12.344".
                        SXCT = System.Math.Round(thepCot, 3) & " = " & System.Math.Round(thepCot, 3)
                        KL_Thep = System.Math.Round(thepCot, 3)
                        ' One block: volume is a*b*c, and formwork is 2*a*(b+c), i.e. the first
                        ' dimension times the perimeter of a b-by-c rectangle. Fields
                        ' "3000^400^300" scale by 1000 to 3, 0.4 and 0.3. That gives a volume of
                        ' 0.36 and a formwork of 2*3*0.7 = 4.2.
                        If soKhoi = 1 Then
                            ' Each stored dimension is divided by 1000, so 400 becomes 0.4. The
                            ' division happens in Decimal, because the CDbl result is converted
                            ' before dividing.
                            Dim b2 As Decimal = CDbl(kichThuoc(2)) / 1000
                            Dim b3 As Decimal = CDbl(kichThuoc(3)) / 1000
                            Dim b4 As Decimal = CDbl(kichThuoc(4)) / 1000
                            ' The terms in the text are the unscaled-by-rounding Decimal values,
                            ' and only the total is rounded to three places. Decimal-to-string
                            ' conversion follows the current culture, so the separator may print
                            ' as a comma.
                            MTC = b2 & "*" & b3 & "*" & b4 & " = " & System.Math.Round(b2 * b3 * b4, 3)
                            ' Same product as the MTC total, kept as a number.
                            KL_Beton = System.Math.Round(b2 * b3 * b4, 3)
                            ' The text starts with the literal 2 so that the written formula
                            ' mirrors the computed one.
                            MVK = 2 & "*" & b2 & "*(" & b3 & "+" & b4 & ") = " & System.Math.Round(2 * b2 * (b3 + b4), 3)
                            DT_VK = System.Math.Round(2 * b2 * (b3 + b4), 3)
                        ElseIf soKhoi = 2 Then
                            Dim b2 As Decimal = CDbl(kichThuoc(2)) / 1000
                            Dim b3 As Decimal = CDbl(kichThuoc(3)) / 1000
                            Dim b4 As Decimal = CDbl(kichThuoc(4)) / 1000
                            Dim b5 As Decimal = CDbl(kichThuoc(5)) / 1000
                            Dim b6 As Decimal = CDbl(kichThuoc(6)) / 1000
                            Dim b7 As Decimal = CDbl(kichThuoc(7)) / 1000
                            MTC = b2 & "*" & b3 & "*" & b4 & "+" & b5 & "*" & b6 & "*" & b7 & " = " & System.Math.Round(b2 * b3 * b4 + b5 * b6 * b7, 3)
                            ' The numeric volume repeats the MTC total's expression for the two
                            ' blocks.
                            KL_Beton = System.Math.Round(b2 * b3 * b4 + b5 * b6 * b7, 3)
                            MVK = 2 & "*(" & b2 & "*(" & b3 & "+" & b4 & ")+" & b5 & "*(" & b6 & "+" & b7 & ")) = " & System.Math.Round(2 * (b2 * (b3 + b4) + b5 * (b6 + b7)), 3)
                            ' The numeric formwork repeats the MVK total's expression, summing
                            ' a*(b+c) per block before doubling.
                            DT_VK = System.Math.Round(2 * (b2 * (b3 + b4) + b5 * (b6 + b7)), 3)
                        ElseIf soKhoi = 3 Then
                            Dim b2 As Decimal = CDbl(kichThuoc(2)) / 1000
                            Dim b3 As Decimal = CDbl(kichThuoc(3)) / 1000
                            Dim b4 As Decimal = CDbl(kichThuoc(4)) / 1000
                            Dim b5 As Decimal = CDbl(kichThuoc(5)) / 1000
                            Dim b6 As Decimal = CDbl(kichThuoc(6)) / 1000
                            Dim b7 As Decimal = CDbl(kichThuoc(7)) / 1000
                            Dim b8 As Decimal = CDbl(kichThuoc(8)) / 1000
                            Dim b9 As Decimal = CDbl(kichThuoc(9)) / 1000
                            Dim b10 As Decimal = CDbl(kichThuoc(10)) / 1000
                            MTC = b2 & "*" & b3 & "*" & b4 & "+" & b5 & "*" & b6 & "*" & b7 & "+" & b8 & "*" & b9 & "*" & b10 & " = " & System.Math.Round(b2 * b3 * b4 + b5 * b6 * b7 + b8 * b9 * b10, 3)
                            KL_Beton = System.Math.Round(b2 * b3 * b4 + b5 * b6 * b7 + b8 * b9 * b10, 3)
                            MVK = 2 & "*(" & b2 & "*(" & b3 & "+" & b4 & ")+" & b5 & "*(" & b6 & "+" & b7 & ")+" & b8 & "*(" & b9 & "+" & b10 & ")) = " & System.Math.Round(2 * (b2 * (b3 + b4) + b5 * (b6 + b7) + b8 * (b9 + b10)), 3)
                            DT_VK = System.Math.Round(2 * (b2 * (b3 + b4) + b5 * (b6 + b7) + b8 * (b9 + b10)), 3)

                            ' Shows the first dimension of each of the three blocks joined by "^",
                            ' for example "3^1.5^0.8". It waits until the user closes it, and it
                            ' happens in this branch only.
                            MsgBox(b2 & "^" & b5 & "^" & b8)
                        ElseIf soKhoi = 4 Then
                            Dim b2 As Decimal = CDbl(kichThuoc(2)) / 1000
                            Dim b3 As Decimal = CDbl(kichThuoc(3)) / 1000
                            Dim b4 As Decimal = CDbl(kichThuoc(4)) / 1000
                            Dim b5 As Decimal = CDbl(kichThuoc(5)) / 1000
                            Dim b6 As Decimal = CDbl(kichThuoc(6)) / 1000
                            Dim b7 As Decimal = CDbl(kichThuoc(7)) / 1000
                            Dim b8 As Decimal = CDbl(kichThuoc(8)) / 1000
                            Dim b9 As Decimal = CDbl(kichThuoc(9)) / 1000
                            Dim b10 As Decimal = CDbl(kichThuoc(10)) / 1000
                            Dim b11 As Decimal = CDbl(kichThuoc(11)) / 1000
                            Dim b12 As Decimal = CDbl(kichThuoc(12)) / 1000
                            Dim b13 As Decimal = CDbl(kichThuoc(13)) / 1000
                            MTC = b2 & "*" & b3 & "*" & b4 & "+" & b5 & "*" & b6 & "*" & b7 & "+" _
                                    & b8 & "*" & b9 & "*" & b10 & "+" & b11 & "*" & b12 & "*" & b13 _
                                    & " = " & System.Math.Round(b2 * b3 * b4 + b5 * b6 * b7 + b8 * b9 * b10 + b11 * b12 * b13, 3)
                            ' Each added block contributes one more a*b*c term here and one more
                            ' a*(b+c) term to the formwork. Every branch follows the same pattern.
                            KL_Beton = System.Math.Round(b2 * b3 * b4 + b5 * b6 * b7 + b8 * b9 * b10 + b11 * b12 * b13, 3)
                            MVK = 2 _
                                & "*(" & b2 & "*(" & b3 & "+" & b4 & ")+" & b5 & "*(" & b6 & "+" & b7 & ")+" _
                                & b8 & "*(" & b9 & "+" & b10 & ")+" & b11 & "*(" & b12 & "+" & b13 & ")) = " _
                                & System.Math.Round(2 * (b2 * (b3 + b4) + b5 * (b6 + b7) + b8 * (b9 + b10) + b11 * (b12 + b13)), 3)
                            DT_VK = System.Math.Round(2 * (b2 * (b3 + b4) + b5 * (b6 + b7) + b8 * (b9 + b10) + b11 * (b12 + b13)), 3)


                        ElseIf soKhoi = 5 Then
                            Dim b2 As Decimal = CDbl(kichThuoc(2)) / 1000
                            Dim b3 As Decimal = CDbl(kichThuoc(3)) / 1000
                            Dim b4 As Decimal = CDbl(kichThuoc(4)) / 1000
                            Dim b5 As Decimal = CDbl(kichThuoc(5)) / 1000
                            Dim b6 As Decimal = CDbl(kichThuoc(6)) / 1000
                            Dim b7 As Decimal = CDbl(kichThuoc(7)) / 1000
                            Dim b8 As Decimal = CDbl(kichThuoc(8)) / 1000
                            Dim b9 As Decimal = CDbl(kichThuoc(9)) / 1000
                            Dim b10 As Decimal = CDbl(kichThuoc(10)) / 1000
                            Dim b11 As Decimal = CDbl(kichThuoc(11)) / 1000
                            Dim b12 As Decimal = CDbl(kichThuoc(12)) / 1000
                            Dim b13 As Decimal = CDbl(kichThuoc(13)) / 1000
                            Dim b14 As Decimal = CDbl(kichThuoc(14)) / 1000
                            Dim b15 As Decimal = CDbl(kichThuoc(15)) / 1000
                            Dim b16 As Decimal = CDbl(kichThuoc(16)) / 1000
                            MTC = b2 & "*" & b3 & "*" & b4 & "+" & b5 & "*" & b6 & "*" & b7 & "+" _
                                    & b8 & "*" & b9 & "*" & b10 & "+" & b11 & "*" & b12 & "*" & b13 & "+" _
                                    & b14 & "*" & b15 & "*" & b16 & " = " _
                                    & System.Math.Round(b2 * b3 * b4 + b5 * b6 * b7 + b8 * b9 * b10 + b11 * b12 * b13 + b14 * b15 * b16, 3)
                            KL_Beton = System.Math.Round(b2 * b3 * b4 + b5 * b6 * b7 + b8 * b9 * b10 + b11 * b12 * b13 + b14 * b15 * b16, 3)
                            MVK = 2 _
                                & "*(" & b2 & "*(" & b3 & "+" & b4 & ")+" & b5 & "*(" & b6 & "+" & b7 & ")+" _
                                & b8 & "*(" & b9 & "+" & b10 & ")+" & b11 & "*(" & b12 & "+" & b13 & ")+" _
                                & b14 & "*(" & b15 & "+" & b16 & ")) = " _
                                & System.Math.Round(2 * (b2 * (b3 + b4) + b5 * (b6 + b7) + b8 * (b9 + b10) + b11 * (b12 + b13) + b14 * (b15 + b16)), 3)
                            DT_VK = System.Math.Round(2 * (b2 * (b3 + b4) + b5 * (b6 + b7) + b8 * (b9 + b10) + b11 * (b12 + b13) + b14 * (b15 + b16)), 3)


                        ElseIf soKhoi = 6 Then
                            Dim b2 As Decimal = CDbl(kichThuoc(2)) / 1000
                            Dim b3 As Decimal = CDbl(kichThuoc(3)) / 1000
                            Dim b4 As Decimal = CDbl(kichThuoc(4)) / 1000
                            Dim b5 As Decimal = CDbl(kichThuoc(5)) / 1000
                            Dim b6 As Decimal = CDbl(kichThuoc(6)) / 1000
                            Dim b7 As Decimal = CDbl(kichThuoc(7)) / 1000
                            Dim b8 As Decimal = CDbl(kichThuoc(8)) / 1000
                            Dim b9 As Decimal = CDbl(kichThuoc(9)) / 1000
                            Dim b10 As Decimal = CDbl(kichThuoc(10)) / 1000
                            Dim b11 As Decimal = CDbl(kichThuoc(11)) / 1000
                            Dim b12 As Decimal = CDbl(kichThuoc(12)) / 1000
                            Dim b13 As Decimal = CDbl(kichThuoc(13)) / 1000
                            Dim b14 As Decimal = CDbl(kichThuoc(14)) / 1000
                            Dim b15 As Decimal = CDbl(kichThuoc(15)) / 1000
                            Dim b16 As Decimal = CDbl(kichThuoc(16)) / 1000
                            Dim b17 As Decimal = CDbl(kichThuoc(17)) / 1000
                            Dim b18 As Decimal = CDbl(kichThuoc(18)) / 1000
                            Dim b19 As Decimal = CDbl(kichThuoc(19)) / 1000
                            MTC = b2 & "*" & b3 & "*" & b4 & "+" & b5 & "*" & b6 & "*" & b7 & "+" _
                                    & b8 & "*" & b9 & "*" & b10 & "+" & b11 & "*" & b12 & "*" & b13 & "+" _
                                    & b14 & "*" & b15 & "*" & b16 & "+" & b17 & "*" & b18 & "*" & b19 _
                                    & " = " & System.Math.Round(b2 * b3 * b4 + b5 * b6 * b7 + b8 * b9 * b10 + b11 * b12 * b13 _
                                    + b14 * b15 * b16 + b17 * b18 * b19, 3)
                            KL_Beton = System.Math.Round(b2 * b3 * b4 + b5 * b6 * b7 + b8 * b9 * b10 + b11 * b12 * b13 _
                                    + b14 * b15 * b16 + b17 * b18 * b19, 3)
                            MVK = 2 _
                                    & "*(" & b2 & "*(" & b3 & "+" & b4 & ")+" & b5 & "*(" & b6 & "+" & b7 & ")+" _
                                    & b8 & "*(" & b9 & "+" & b10 & ")+" & b11 & "*(" & b12 & "+" & b13 & ")+" _
                                    & b14 & "*(" & b15 & "+" & b16 & ")+" & b17 & "*(" & b18 & "+" & b19 & "))" _
                                    & " = " & System.Math.Round(2 * (b2 * (b3 + b4) + b5 * (b6 + b7) + b8 * (b9 + b10) + b11 * (b12 + b13) _
                                    + b14 * (b15 + b16) + b17 * (b18 + b19)), 3)
                            DT_VK = System.Math.Round(2 * (b2 * (b3 + b4) + b5 * (b6 + b7) + b8 * (b9 + b10) + b11 * (b12 + b13) _
                                    + b14 * (b15 + b16) + b17 * (b18 + b19)), 3)


                        ElseIf soKhoi = 7 Then
                            Dim b2 As Decimal = CDbl(kichThuoc(2)) / 1000
                            Dim b3 As Decimal = CDbl(kichThuoc(3)) / 1000
                            Dim b4 As Decimal = CDbl(kichThuoc(4)) / 1000
                            Dim b5 As Decimal = CDbl(kichThuoc(5)) / 1000
                            Dim b6 As Decimal = CDbl(kichThuoc(6)) / 1000
                            Dim b7 As Decimal = CDbl(kichThuoc(7)) / 1000
                            Dim b8 As Decimal = CDbl(kichThuoc(8)) / 1000
                            Dim b9 As Decimal = CDbl(kichThuoc(9)) / 1000
                            Dim b10 As Decimal = CDbl(kichThuoc(10)) / 1000
                            Dim b11 As Decimal = CDbl(kichThuoc(11)) / 1000
                            Dim b12 As Decimal = CDbl(kichThuoc(12)) / 1000
                            Dim b13 As Decimal = CDbl(kichThuoc(13)) / 1000
                            Dim b14 As Decimal = CDbl(kichThuoc(14)) / 1000
                            Dim b15 As Decimal = CDbl(kichThuoc(15)) / 1000
                            Dim b16 As Decimal = CDbl(kichThuoc(16)) / 1000
                            Dim b17 As Decimal = CDbl(kichThuoc(17)) / 1000
                            Dim b18 As Decimal = CDbl(kichThuoc(18)) / 1000
                            Dim b19 As Decimal = CDbl(kichThuoc(19)) / 1000
                            Dim b20 As Decimal = CDbl(kichThuoc(20)) / 1000
                            Dim b21 As Decimal = CDbl(kichThuoc(21)) / 1000
                            Dim b22 As Decimal = CDbl(kichThuoc(22)) / 1000
                            MTC = b2 & "*" & b3 & "*" & b4 & "+" & b5 & "*" & b6 & "*" & b7 & "+" _
                                    & b8 & "*" & b9 & "*" & b10 & "+" & b11 & "*" & b12 & "*" & b13 & "+" _
                                    & b14 & "*" & b15 & "*" & b16 & "+" & b17 & "*" & b18 & "*" & b19 & "+" _
                                    & b20 & "*" & b21 & "*" & b22 & " = " & System.Math.Round(b2 * b3 * b4 + b5 * b6 * b7 + b8 * b9 * b10 + b11 * b12 * b13 _
                                    + b14 * b15 * b16 + b17 * b18 * b19 + b20 * b21 * b22, 3)
                            KL_Beton = System.Math.Round(b2 * b3 * b4 + b5 * b6 * b7 + b8 * b9 * b10 + b11 * b12 * b13 _
                                    + b14 * b15 * b16 + b17 * b18 * b19 + b20 * b21 * b22, 3)

                            MVK = 2 _
                                    & "*(" & b2 & "*(" & b3 & "+" & b4 & ")+" & b5 & "*(" & b6 & "+" & b7 & ")+" _
                                    & b8 & "*(" & b9 & "+" & b10 & ")+" & b11 & "*(" & b12 & "+" & b13 & ")+" _
                                    & b14 & "*(" & b15 & "+" & b16 & ")+" & b17 & "*(" & b18 & "+" & b19 & ")+" _
                                    & b20 & "*(" & b21 & "+" & b22 & ")) = " _
                                    & System.Math.Round(2 * (b2 * (b3 + b4) + b5 * (b6 + b7) + b8 * (b9 + b10) _
                                    + b11 * (b12 + b13) + b14 * (b15 + b16) + b17 * (b18 + b19) + b20 * (b21 + b22)), 3)
                            DT_VK = System.Math.Round(2 * (b2 * (b3 + b4) + b5 * (b6 + b7) + b8 * (b9 + b10) _
                                    + b11 * (b12 + b13) + b14 * (b15 + b16) + b17 * (b18 + b19) + b20 * (b21 + b22)), 3)


                        ElseIf soKhoi = 8 Then
                            Dim b2 As Decimal = CDbl(kichThuoc(2)) / 1000
                            Dim b3 As Decimal = CDbl(kichThuoc(3)) / 1000
                            Dim b4 As Decimal = CDbl(kichThuoc(4)) / 1000
                            Dim b5 As Decimal = CDbl(kichThuoc(5)) / 1000
                            Dim b6 As Decimal = CDbl(kichThuoc(6)) / 1000
                            Dim b7 As Decimal = CDbl(kichThuoc(7)) / 1000
                            Dim b8 As Decimal = CDbl(kichThuoc(8)) / 1000
                            Dim b9 As Decimal = CDbl(kichThuoc(9)) / 1000
                            Dim b10 As Decimal = CDbl(kichThuoc(10)) / 1000
                            Dim b11 As Decimal = CDbl(kichThuoc(11)) / 1000
                            Dim b12 As Decimal = CDbl(kichThuoc(12)) / 1000
                            Dim b13 As Decimal = CDbl(kichThuoc(13)) / 1000
                            Dim b14 As Decimal = CDbl(kichThuoc(14)) / 1000
                            Dim b15 As Decimal = CDbl(kichThuoc(15)) / 1000
                            Dim b16 As Decimal = CDbl(kichThuoc(16)) / 1000
                            Dim b17 As Decimal = CDbl(kichThuoc(17)) / 1000
                            Dim b18 As Decimal = CDbl(kichThuoc(18)) / 1000
                            Dim b19 As Decimal = CDbl(kichThuoc(19)) / 1000
                            Dim b20 As Decimal = CDbl(kichThuoc(20)) / 1000
                            Dim b21 As Decimal = CDbl(kichThuoc(21)) / 1000
                            Dim b22 As Decimal = CDbl(kichThuoc(22)) / 1000
                            Dim b23 As Decimal = CDbl(kichThuoc(23)) / 1000
                            Dim b24 As Decimal = CDbl(kichThuoc(24)) / 1000
                            Dim b25 As Decimal = CDbl(kichThuoc(25)) / 1000
                            MTC = b2 & "*" & b3 & "*" & b4 & "+" & b5 & "*" & b6 & "*" & b7 & "+" _
                                    & b8 & "*" & b9 & "*" & b10 & "+" & b11 & "*" & b12 & "*" & b13 & "+" _
                                    & b14 & "*" & b15 & "*" & b16 & "+" & b17 & "*" & b18 & "*" & b19 & "+" _
                                    & b20 & "*" & b21 & "*" & b22 & "+" & b23 & "*" & b24 & "*" & b25 & " = " _
                                    & System.Math.Round(b2 * b3 * b4 + b5 * b6 * b7 + b8 * b9 * b10 + b11 * b12 * b13 _
                                    + b14 * b15 * b16 + b17 * b18 * b19 + b20 * b21 * b22 + b23 * b24 * b25, 3)
                            KL_Beton = System.Math.Round(b2 * b3 * b4 + b5 * b6 * b7 + b8 * b9 * b10 + b11 * b12 * b13 _
                                    + b14 * b15 * b16 + b17 * b18 * b19 + b20 * b21 * b22 + b23 * b24 * b25, 3)
                            MVK = 2 _
                                    & "*(" & b2 & "*(" & b3 & "+" & b4 & ")+" & b5 & "*(" & b6 & "+" & b7 & ")+" _
                                    & b8 & "*(" & b9 & "+" & b10 & ")+" & b11 & "*(" & b12 & "+" & b13 & ")+" _
                                    & b14 & "*(" & b15 & "+" & b16 & ")+" & b17 & "*(" & b18 & "+" & b19 & ")+" _
                                    & b20 & "*(" & b21 & "+" & b22 & ")+" & b23 & "*(" & b24 & "+" & b25 & ")) = " _
                                    & System.Math.Round(2 * _
                                    (b2 * (b3 + b4) + b5 * (b6 + b7) + b8 * (b9 + b10) + b11 * (b12 + b13) _
                                    + b14 * (b15 + b16) + b17 * (b18 + b19) + b20 * (b21 + b22) + b23 * (b24 + b25)), 3)
                            DT_VK = System.Math.Round(2 * (b2 * (b3 + b4) + b5 * (b6 + b7) + b8 * (b9 + b10) + b11 * (b12 + b13) _
                                    + b14 * (b15 + b16) + b17 * (b18 + b19) + b20 * (b21 + b22) + b23 * (b24 + b25)), 3)


                        ElseIf soKhoi = 9 Then
                            Dim b2 As Decimal = CDbl(kichThuoc(2)) / 1000
                            Dim b3 As Decimal = CDbl(kichThuoc(3)) / 1000
                            Dim b4 As Decimal = CDbl(kichThuoc(4)) / 1000
                            Dim b5 As Decimal = CDbl(kichThuoc(5)) / 1000
                            Dim b6 As Decimal = CDbl(kichThuoc(6)) / 1000
                            Dim b7 As Decimal = CDbl(kichThuoc(7)) / 1000
                            Dim b8 As Decimal = CDbl(kichThuoc(8)) / 1000
                            Dim b9 As Decimal = CDbl(kichThuoc(9)) / 1000
                            Dim b10 As Decimal = CDbl(kichThuoc(10)) / 1000
                            Dim b11 As Decimal = CDbl(kichThuoc(11)) / 1000
                            Dim b12 As Decimal = CDbl(kichThuoc(12)) / 1000
                            Dim b13 As Decimal = CDbl(kichThuoc(13)) / 1000
                            Dim b14 As Decimal = CDbl(kichThuoc(14)) / 1000
                            Dim b15 As Decimal = CDbl(kichThuoc(15)) / 1000
                            Dim b16 As Decimal = CDbl(kichThuoc(16)) / 1000
                            Dim b17 As Decimal = CDbl(kichThuoc(17)) / 1000
                            Dim b18 As Decimal = CDbl(kichThuoc(18)) / 1000
                            Dim b19 As Decimal = CDbl(kichThuoc(19)) / 1000
                            Dim b20 As Decimal = CDbl(kichThuoc(20)) / 1000
                            Dim b21 As Decimal = CDbl(kichThuoc(21)) / 1000
                            Dim b22 As Decimal = CDbl(kichThuoc(22)) / 1000
                            Dim b23 As Decimal = CDbl(kichThuoc(23)) / 1000
                            Dim b24 As Decimal = CDbl(kichThuoc(24)) / 1000
                            Dim b25 As Decimal = CDbl(kichThuoc(25)) / 1000
                            Dim b26 As Decimal = CDbl(kichThuoc(26)) / 1000
                            Dim b27 As Decimal = CDbl(kichThuoc(27)) / 1000
                            Dim b28 As Decimal = CDbl(kichThuoc(28)) / 1000
                            MTC = b2 & "*" & b3 & "*" & b4 & "+" & b5 & "*" & b6 & "*" & b7 & "+" _
                                    & b8 & "*" & b9 & "*" & b10 & "+" & b11 & "*" & b12 & "*" & b13 & "+" _
                                    & b14 & "*" & b15 & "*" & b16 & "+" & b17 & "*" & b18 & "*" & b19 & "+" _
                                    & b20 & "*" & b21 & "*" & b22 & "+" & b23 & "*" & b24 & "*" & b25 & "+" _
                                    & b26 & "*" & b27 & "*" & b28 & " = " _
                                    & System.Math.Round(b2 * b3 * b4 + b5 * b6 * b7 + b8 * b9 * b10 + b11 * b12 * b13 _
                                    + b14 * b15 * b16 + b17 * b18 * b19 + b20 * b21 * b22 + b23 * b24 * b25 + b26 * b27 * b28, 3)
                            KL_Beton = System.Math.Round(b2 * b3 * b4 + b5 * b6 * b7 + b8 * b9 * b10 + b11 * b12 * b13 _
                                    + b14 * b15 * b16 + b17 * b18 * b19 + b20 * b21 * b22 + b23 * b24 * b25 + b26 * b27 * b28, 3)
                            MVK = 2 _
                                    & "*(" & b2 & "*(" & b3 & "+" & b4 & ")+" & b5 & "*(" & b6 & "+" & b7 & ")+" _
                                    & b8 & "*(" & b9 & "+" & b10 & ")+" & b11 & "*(" & b12 & "+" & b13 & ")+" _
                                    & b14 & "*(" & b15 & "+" & b16 & ")+" & b17 & "*(" & b18 & "+" & b19 & ")+" _
                                    & b20 & "*(" & b21 & "+" & b22 & ")+" & b23 & "*(" & b24 & "+" & b25 & ")+" _
                                    & b26 & "*(" & b27 & "+" & b28 & "))" _
                                    & " = " _
                                    & System.Math.Round(2 * _
                                    (b2 * (b3 + b4) + b5 * (b6 + b7) + b8 * (b9 + b10) + b11 * (b12 + b13) _
                                    + b14 * (b15 + b16) + b17 * (b18 + b19) + b20 * (b21 + b22) _
                                    + b23 * (b24 + b25) + b26 * (b27 + b28)), 3)
                            DT_VK = System.Math.Round(2 * _
                                    (b2 * (b3 + b4) + b5 * (b6 + b7) + b8 * (b9 + b10) + b11 * (b12 + b13) _
                                    + b14 * (b15 + b16) + b17 * (b18 + b19) + b20 * (b21 + b22) _
                                    + b23 * (b24 + b25) + b26 * (b27 + b28)), 3)


                        ElseIf soKhoi = 10 Then
                            Dim b2 As Decimal = CDbl(kichThuoc(2)) / 1000
                            Dim b3 As Decimal = CDbl(kichThuoc(3)) / 1000
                            Dim b4 As Decimal = CDbl(kichThuoc(4)) / 1000
                            Dim b5 As Decimal = CDbl(kichThuoc(5)) / 1000
                            Dim b6 As Decimal = CDbl(kichThuoc(6)) / 1000
                            Dim b7 As Decimal = CDbl(kichThuoc(7)) / 1000
                            Dim b8 As Decimal = CDbl(kichThuoc(8)) / 1000
                            Dim b9 As Decimal = CDbl(kichThuoc(9)) / 1000
                            Dim b10 As Decimal = CDbl(kichThuoc(10)) / 1000
                            Dim b11 As Decimal = CDbl(kichThuoc(11)) / 1000
                            Dim b12 As Decimal = CDbl(kichThuoc(12)) / 1000
                            Dim b13 As Decimal = CDbl(kichThuoc(13)) / 1000
                            Dim b14 As Decimal = CDbl(kichThuoc(14)) / 1000
                            Dim b15 As Decimal = CDbl(kichThuoc(15)) / 1000
                            Dim b16 As Decimal = CDbl(kichThuoc(16)) / 1000
                            Dim b17 As Decimal = CDbl(kichThuoc(17)) / 1000
                            Dim b18 As Decimal = CDbl(kichThuoc(18)) / 1000
                            Dim b19 As Decimal = CDbl(kichThuoc(19)) / 1000
                            Dim b20 As Decimal = CDbl(kichThuoc(20)) / 1000
                            Dim b21 As Decimal = CDbl(kichThuoc(21)) / 1000
                            Dim b22 As Decimal = CDbl(kichThuoc(22)) / 1000
                            Dim b23 As Decimal = CDbl(kichThuoc(23)) / 1000
                            Dim b24 As Decimal = CDbl(kichThuoc(24)) / 1000
                            Dim b25 As Decimal = CDbl(kichThuoc(25)) / 1000
                            Dim b26 As Decimal = CDbl(kichThuoc(26)) / 1000
                            Dim b27 As Decimal = CDbl(kichThuoc(27)) / 1000
                            Dim b28 As Decimal = CDbl(kichThuoc(28)) / 1000
                            Dim b29 As Decimal = CDbl(kichThuoc(29)) / 1000
                            Dim b30 As Decimal = CDbl(kichThuoc(30)) / 1000
                            Dim b31 As Decimal = CDbl(kichThuoc(31)) / 1000
                            MTC = b2 & "*" & b3 & "*" & b4 & "+" & b5 & "*" & b6 & "*" & b7 & "+" _
                                    & b8 & "*" & b9 & "*" & b10 & "+" & b11 & "*" & b12 & "*" & b13 & "+" _
                                    & b14 & "*" & b15 & "*" & b16 & "+" & b17 & "*" & b18 & "*" & b19 & "+" _
                                    & b20 & "*" & b21 & "*" & b22 & "+" & b23 & "*" & b24 & "*" & b25 & "+" _
                                    & b26 & "*" & b27 & "*" & b28 & "+" & b29 & "*" & b30 & "*" & b31 & " = " _
                                    & System.Math.Round(b2 * b3 * b4 + b5 * b6 * b7 + b8 * b9 * b10 + b11 * b12 * b13 _
                                    + b14 * b15 * b16 + b17 * b18 * b19 + b20 * b21 * b22 + b23 * b24 * b25 _
                                    + b26 * b27 * b28 + b29 * b30 * b31, 3)
                            KL_Beton = System.Math.Round(b2 * b3 * b4 + b5 * b6 * b7 + b8 * b9 * b10 + b11 * b12 * b13 _
                                    + b14 * b15 * b16 + b17 * b18 * b19 + b20 * b21 * b22 + b23 * b24 * b25 _
                                    + b26 * b27 * b28 + b29 * b30 * b31, 3)
                            MVK = 2 _
                                    & "*(" & b2 & "*(" & b3 & "+" & b4 & ")+" & b5 & "*(" & b6 & "+" & b7 & ")+" _
                                    & b8 & "*(" & b9 & "+" & b10 & ")+" & b11 & "*(" & b12 & "+" & b13 & ")+" _
                                    & b14 & "*(" & b15 & "+" & b16 & ")+" & b17 & "*(" & b18 & "+" & b19 & ")+" _
                                    & b20 & "*(" & b21 & "+" & b22 & ")+" & b23 & "*(" & b24 & "+" & b25 & ")+" _
                                    & b26 & "*(" & b27 & "+" & b28 & ")+" & b29 & "*(" & b30 & "+" & b31 & "))" _
                                    & " = " _
                                    & System.Math.Round(2 * _
                                    (b2 * (b3 + b4) + b5 * (b6 + b7) + b8 * (b9 + b10) + b11 * (b12 + b13) _
                                    + b14 * (b15 + b16) + b17 * (b18 + b19) + b20 * (b21 + b22) + b23 * (b24 + b25) _
                                    + b26 * (b27 + b28) + b29 * (b30 + b31)), 3)
                            DT_VK = System.Math.Round(2 * _
                                    (b2 * (b3 + b4) + b5 * (b6 + b7) + b8 * (b9 + b10) + b11 * (b12 + b13) _
                                    + b14 * (b15 + b16) + b17 * (b18 + b19) + b20 * (b21 + b22) + b23 * (b24 + b25) _
                                    + b26 * (b27 + b28) + b29 * (b30 + b31)), 3)

                        End If

                        ' A fresh table is built for the one qualifying line. Its single column is
                        ' named "column1", and each Rows.Add with one value fills that column.
                        Dim dataDT As System.Data.DataTable = New System.Data.DataTable()
                        dataDT.Columns.Add("column1")
                        ' The rows come in a fixed order, 11 in all: the title, two spacer rows,
                        ' then heading and value pairs for volume, formwork, steel and plastering.
                        dataDT.Rows.Add("BẢNG TIÊN LƯỢNG DỰ TOÁN CỘT")

                        ' The spacer rows hold a single space, not an empty string.
                        dataDT.Rows.Add(" ")
                        dataDT.Rows.Add(" ")
                        dataDT.Rows.Add("1. Khối lượng bê tông cột (m3)")
                        ' The volume formula text. It is an empty string when no branch matched.
                        dataDT.Rows.Add(MTC)
                        dataDT.Rows.Add("2. Khối lượng ván khuôn cột (m2)")
                        ' The formwork formula text follows its heading.
                        dataDT.Rows.Add(MVK)
                        dataDT.Rows.Add("3. Sản xuất và lắp dựng cốt thép cột (kg)")
                        ' The steel text follows its heading. It is filled even when the block
                        ' count matched no branch.
                        dataDT.Rows.Add(SXCT)
                        dataDT.Rows.Add("4. Khối lượng trát cột (m2)")
                        ' The plastering row reuses the formwork text, so its formula and total
                        ' are identical to the formwork row's.
                        dataDT.Rows.Add(MVK)


                        ' Returning here ends both the loop and the Using block. Later picked
                        ' objects are never read, and the transaction is disposed without Commit,
                        ' which aborts it. Nothing was opened for write.
                        Return dataDT
                    End If
                End If
            Next
        End Using
        ' Reached when no picked object is a Line with extended data under the application name.
        ' The caller gets Nothing, the same as for a cancelled or empty selection.
        Return Nothing
    End Function


End Class
