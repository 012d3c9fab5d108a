Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput


Module mdl_dam_mat_cat

    ''' <summary>
    ''' The fields match the dimension parameters of Add_Line_With_XData_MCD by name.
    ''' </summary>
    Public Structure THONG_KE_MCD
        Public sl_dam, L, H, H1, Hs, H2, B, B1, bv, S1, S2, S3, S4, S5, S11, S22, S33, S44, S55, S555, S6, S66, S7, S77, SoLuong As Decimal
        Public name_dam As String
        Public P1X, P1Y As Decimal
    End Structure

    Public Thong_Ke_Num_MCD As Decimal

    ''' <summary>
    ''' The upper bound is 1000, so the array has 1001 entries, indices 0 to 1000.
    ''' </summary>
    Public Thong_Ke_List_MCD(1000) As THONG_KE_MCD

    ''' <summary>
    ''' Each name is a separate registered application, and each carries one dimension. Code that
    ''' reads the values back must use the same name as the writer, e.g. mat_cat_dam1 for L.
    ''' </summary>
    Public XData_MCD1 As String = "mat_cat_dam1"
    Public XData_MCD2 As String = "mat_cat_dam2"
    Public XData_MCD3 As String = "mat_cat_dam3"
    Public XData_MCD4 As String = "mat_cat_dam4"
    Public XData_MCD5 As String = "mat_cat_dam5"
    Public XData_MCD6 As String = "mat_cat_dam6"
    Public XData_MCD7 As String = "mat_cat_dam7"
    Public XData_MCD8 As String = "mat_cat_dam8"
    Public XData_MCD9 As String = "mat_cat_dam9"
    Public XData_MCD10 As String = "mat_cat_dam10"
    Public XData_MCD11 As String = "mat_cat_dam11"
    Public XData_MCD12 As String = "mat_cat_dam12"
    Public XData_MCD13 As String = "mat_cat_dam13"
    Public XData_MCD14 As String = "mat_cat_dam14"
    Public XData_MCD15 As String = "mat_cat_dam15"
    Public XData_MCD16 As String = "mat_cat_dam16"
    Public XData_MCD17 As String = "mat_cat_dam17"
    Public XData_MCD18 As String = "mat_cat_dam18"
    Public XData_MCD19 As String = "mat_cat_dam19"
    Public XData_MCD20 As String = "mat_cat_dam20"
    Public XData_MCD21 As String = "mat_cat_dam21"
    Public XData_MCD22 As String = "mat_cat_dam22"
    Public XData_MCD23 As String = "mat_cat_dam23"
    Public XData_MCD24 As String = "mat_cat_dam24"
    Public XData_MCD25 As String = "mat_cat_dam25"


    ''' <summary>
    ''' Registers regAppName in its own transaction, because xdata under a name that is not
    ''' registered is rejected. It commits only when it adds the record. An existing name leaves the
    ''' table untouched, and the transaction ends without commit.
    ''' </summary>
    Public Sub AddRegAppTableRecord_MCD(regAppName As String)
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = doc.Editor
        Dim db As Database = doc.Database
        Dim tr As Transaction = doc.TransactionManager.StartTransaction
        Using tr
            ' The table is opened for read and upgraded only when a record is needed, so repeat
            ' calls for an existing name write nothing.
            Dim rat As RegAppTable = tr.GetObject(db.RegAppTableId, OpenMode.ForRead, False)
            If Not rat.Has(regAppName) Then
                rat.UpgradeOpen()
                Dim ratr As New RegAppTableRecord()
                ratr.Name = regAppName
                rat.Add(ratr)
                tr.AddNewlyCreatedDBObject(ratr, True)
                tr.Commit()
            End If
        End Using
    End Sub


    ''' <summary>
    ''' Draws one line in model space carrying 24 xdata entries, one per dimension and the beam count
    ''' Soluong_dam. name_dam is not written to it.
    ''' </summary>
    Public Sub Add_Line_With_XData_MCD(X1 As Decimal, Y1 As Decimal, X2 As Decimal, Y2 As Decimal, L As Decimal, H As Decimal, H1 As Decimal, Hs As Decimal, H2 As Decimal, B As Decimal, B1 As Decimal, bv As Decimal, S1 As Decimal, S2 As Decimal, S3 As Decimal, S4 As Decimal, S5 As Decimal, S11 As Decimal, S22 As Decimal, S33 As Decimal, S44 As Decimal, S55 As Decimal, S555 As Decimal, S6 As Decimal, S66 As Decimal, S7 As Decimal, S77 As Decimal, name_dam As String, Soluong_dam As Decimal, X0 As Decimal, Y0 As Decimal)

        ' Equal end points would give a zero-length line, so nothing is drawn and no name is
        ' registered.
        If X1 = X2 And Y1 = Y2 Then Exit Sub ' them dieu kien neu 2 diem giong nhau thi ngung thuc hien ham nay.

        Dim acDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database
        Using acTrans1 As Transaction = acCurDb.TransactionManager.StartTransaction()
            Dim acBlkTbl1 As BlockTable
            acBlkTbl1 = acTrans1.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)
            Dim acBlkTblRec1 As BlockTableRecord
            acBlkTblRec1 = acTrans1.GetObject(acBlkTbl1(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            Dim acLine As Line
            Dim acLineID As ObjectId
            ' X0 and Y0 shift both ends by the same amount, e.g. X1 = 0 with X0 = 1000 starts the
            ' line at X = 1000. Z is always 0.
            acLine = New Line(New Point3d(X1 + X0, Y1 + Y0, 0), New Point3d(X2 + X0, Y2 + Y0, 0))
            ' The line takes the drawing's current layer, colour and other defaults.
            acLine.SetDatabaseDefaults()
            'đính sẵn cái XDATA 25 CHIỀU LUN VỚI 1 CHUỐI KÝ KIỆN BẤT KỲ
            'CÂU LỆNH DƯỚI ĐÂY LÀ ĐỂ ĐỊNH DANH CÁI THẰNG APP MÌNH SẮP SỬ DỤNG
            AddRegAppTableRecord_MCD(XData_MCD1)
            'CÂU LỆNH DƯỚI ĐÂY LÀ ĐỂ GÁN APP ĐANG SỬ DỤNG ĐỂ CÂU LỆNH BÊN TRÊN LÀM VIỆC BÌNH THƯỜNG.
            Dim MyDataMCD1 As New ResultBuffer( _
                                                    New TypedValue(1001, XData_MCD1), _
                                                        New TypedValue(1070, CShort(L)) _
                                                    )
            ' Assigning XData replaces only the entries of the application named in the buffer.
            ' Each later assignment therefore adds its own application, and mat_cat_dam1 to
            ' mat_cat_dam23 all stay on the line.
            acLine.XData() = MyDataMCD1

            AddRegAppTableRecord_MCD(XData_MCD2)
            'CÂU LỆNH DƯỚI ĐÂY LÀ ĐỂ GÁN APP ĐANG SỬ DỤNG ĐỂ CÂU LỆNH BÊN TRÊN LÀM VIỆC BÌNH THƯỜNG.
            Dim MyDataMCD2 As New ResultBuffer( _
                                                    New TypedValue(1001, XData_MCD2), _
                                                        New TypedValue(1070, CShort(H)) _
                                                    )
            acLine.XData() = MyDataMCD2

            AddRegAppTableRecord_MCD(XData_MCD3)
            'CÂU LỆNH DƯỚI ĐÂY LÀ ĐỂ GÁN APP ĐANG SỬ DỤNG ĐỂ CÂU LỆNH BÊN TRÊN LÀM VIỆC BÌNH THƯỜNG.
            Dim MyDataMCD3 As New ResultBuffer( _
                                                    New TypedValue(1001, XData_MCD3), _
                                                        New TypedValue(1070, CShort(H1)) _
                                                    )
            acLine.XData() = MyDataMCD3


            AddRegAppTableRecord_MCD(XData_MCD4)
            'CÂU LỆNH DƯỚI ĐÂY LÀ ĐỂ GÁN APP ĐANG SỬ DỤNG ĐỂ CÂU LỆNH BÊN TRÊN LÀM VIỆC BÌNH THƯỜNG.
            Dim MyDataMCD4 As New ResultBuffer( _
                                                    New TypedValue(1001, XData_MCD4), _
                                                        New TypedValue(1070, CShort(Hs)) _
                                                    )
            acLine.XData() = MyDataMCD4

            AddRegAppTableRecord_MCD(XData_MCD5)
            'CÂU LỆNH DƯỚI ĐÂY LÀ ĐỂ GÁN APP ĐANG SỬ DỤNG ĐỂ CÂU LỆNH BÊN TRÊN LÀM VIỆC BÌNH THƯỜNG.
            Dim MyDataMCD5 As New ResultBuffer( _
                                                    New TypedValue(1001, XData_MCD5), _
                                                        New TypedValue(1070, CShort(H2)) _
                                                    )
            acLine.XData() = MyDataMCD5

            AddRegAppTableRecord_MCD(XData_MCD6)
            'CÂU LỆNH DƯỚI ĐÂY LÀ ĐỂ GÁN APP ĐANG SỬ DỤNG ĐỂ CÂU LỆNH BÊN TRÊN LÀM VIỆC BÌNH THƯỜNG.
            Dim MyDataMCD6 As New ResultBuffer( _
                                                    New TypedValue(1001, XData_MCD6), _
                                                        New TypedValue(1070, CShort(B)) _
                                                    )
            acLine.XData() = MyDataMCD6

            AddRegAppTableRecord_MCD(XData_MCD7)
            'CÂU LỆNH DƯỚI ĐÂY LÀ ĐỂ GÁN APP ĐANG SỬ DỤNG ĐỂ CÂU LỆNH BÊN TRÊN LÀM VIỆC BÌNH THƯỜNG.
            Dim MyDataMCD7 As New ResultBuffer( _
                                                    New TypedValue(1001, XData_MCD7), _
                                                        New TypedValue(1070, CShort(B1)) _
                                                    )
            acLine.XData() = MyDataMCD7

            AddRegAppTableRecord_MCD(XData_MCD8)
            'CÂU LỆNH DƯỚI ĐÂY LÀ ĐỂ GÁN APP ĐANG SỬ DỤNG ĐỂ CÂU LỆNH BÊN TRÊN LÀM VIỆC BÌNH THƯỜNG.
            Dim MyDataMCD8 As New ResultBuffer( _
                                                    New TypedValue(1001, XData_MCD8), _
                                                        New TypedValue(1070, CShort(bv)) _
                                                    )
            acLine.XData() = MyDataMCD8


            AddRegAppTableRecord_MCD(XData_MCD9)
            'CÂU LỆNH DƯỚI ĐÂY LÀ ĐỂ GÁN APP ĐANG SỬ DỤNG ĐỂ CÂU LỆNH BÊN TRÊN LÀM VIỆC BÌNH THƯỜNG.
            Dim MyDataMCD9 As New ResultBuffer( _
                                                    New TypedValue(1001, XData_MCD9), _
                                                        New TypedValue(1070, CShort(S1)) _
                                                    )
            acLine.XData() = MyDataMCD9

            AddRegAppTableRecord_MCD(XData_MCD10)
            'CÂU LỆNH DƯỚI ĐÂY LÀ ĐỂ GÁN APP ĐANG SỬ DỤNG ĐỂ CÂU LỆNH BÊN TRÊN LÀM VIỆC BÌNH THƯỜNG.
            Dim MyDataMCD10 As New ResultBuffer( _
                                                    New TypedValue(1001, XData_MCD10), _
                                                        New TypedValue(1070, CShort(S2)) _
                                                    )
            acLine.XData() = MyDataMCD10

            AddRegAppTableRecord_MCD(XData_MCD11)
            'CÂU LỆNH DƯỚI ĐÂY LÀ ĐỂ GÁN APP ĐANG SỬ DỤNG ĐỂ CÂU LỆNH BÊN TRÊN LÀM VIỆC BÌNH THƯỜNG.
            Dim MyDataMCD11 As New ResultBuffer( _
                                                    New TypedValue(1001, XData_MCD11), _
                                                        New TypedValue(1070, CShort(S3)) _
                                                    )
            acLine.XData() = MyDataMCD11

            AddRegAppTableRecord_MCD(XData_MCD12)
            'CÂU LỆNH DƯỚI ĐÂY LÀ ĐỂ GÁN APP ĐANG SỬ DỤNG ĐỂ CÂU LỆNH BÊN TRÊN LÀM VIỆC BÌNH THƯỜNG.
            Dim MyDataMCD12 As New ResultBuffer( _
                                                    New TypedValue(1001, XData_MCD12), _
                                                        New TypedValue(1070, CShort(S4)) _
                                                    )
            acLine.XData() = MyDataMCD12

            AddRegAppTableRecord_MCD(XData_MCD13)
            'CÂU LỆNH DƯỚI ĐÂY LÀ ĐỂ GÁN APP ĐANG SỬ DỤNG ĐỂ CÂU LỆNH BÊN TRÊN LÀM VIỆC BÌNH THƯỜNG.
            Dim MyDataMCD13 As New ResultBuffer( _
                                                    New TypedValue(1001, XData_MCD13), _
                                                        New TypedValue(1070, CShort(S5)) _
                                                    )
            acLine.XData() = MyDataMCD13

            AddRegAppTableRecord_MCD(XData_MCD14)
            'CÂU LỆNH DƯỚI ĐÂY LÀ ĐỂ GÁN APP ĐANG SỬ DỤNG ĐỂ CÂU LỆNH BÊN TRÊN LÀM VIỆC BÌNH THƯỜNG.
            Dim MyDataMCD14 As New ResultBuffer( _
                                                    New TypedValue(1001, XData_MCD14), _
                                                        New TypedValue(1070, CShort(S11)) _
                                                    )
            acLine.XData() = MyDataMCD14

            AddRegAppTableRecord_MCD(XData_MCD15)
            'CÂU LỆNH DƯỚI ĐÂY LÀ ĐỂ GÁN APP ĐANG SỬ DỤNG ĐỂ CÂU LỆNH BÊN TRÊN LÀM VIỆC BÌNH THƯỜNG.
            Dim MyDataMCD15 As New ResultBuffer( _
                                                    New TypedValue(1001, XData_MCD15), _
                                                        New TypedValue(1070, CShort(S22)) _
                                                    )
            acLine.XData() = MyDataMCD15

            AddRegAppTableRecord_MCD(XData_MCD16)
            'CÂU LỆNH DƯỚI ĐÂY LÀ ĐỂ GÁN APP ĐANG SỬ DỤNG ĐỂ CÂU LỆNH BÊN TRÊN LÀM VIỆC BÌNH THƯỜNG.
            Dim MyDataMCD16 As New ResultBuffer( _
                                                    New TypedValue(1001, XData_MCD16), _
                                                        New TypedValue(1070, CShort(S33)) _
                                                    )
            acLine.XData() = MyDataMCD16

            AddRegAppTableRecord_MCD(XData_MCD17)
            'CÂU LỆNH DƯỚI ĐÂY LÀ ĐỂ GÁN APP ĐANG SỬ DỤNG ĐỂ CÂU LỆNH BÊN TRÊN LÀM VIỆC BÌNH THƯỜNG.
            Dim MyDataMCD17 As New ResultBuffer( _
                                                    New TypedValue(1001, XData_MCD17), _
                                                        New TypedValue(1070, CShort(S44)) _
                                                    )
            acLine.XData() = MyDataMCD17

            AddRegAppTableRecord_MCD(XData_MCD18)
            'CÂU LỆNH DƯỚI ĐÂY LÀ ĐỂ GÁN APP ĐANG SỬ DỤNG ĐỂ CÂU LỆNH BÊN TRÊN LÀM VIỆC BÌNH THƯỜNG.
            Dim MyDataMCD18 As New ResultBuffer( _
                                                    New TypedValue(1001, XData_MCD18), _
                                                        New TypedValue(1070, CShort(S55)) _
                                                    )
            acLine.XData() = MyDataMCD18

            AddRegAppTableRecord_MCD(XData_MCD19)
            'CÂU LỆNH DƯỚI ĐÂY LÀ ĐỂ GÁN APP ĐANG SỬ DỤNG ĐỂ CÂU LỆNH BÊN TRÊN LÀM VIỆC BÌNH THƯỜNG.
            Dim MyDataMCD19 As New ResultBuffer( _
                                                    New TypedValue(1001, XData_MCD19), _
                                                        New TypedValue(1070, CShort(S555)) _
                                                    )
            acLine.XData() = MyDataMCD19

            AddRegAppTableRecord_MCD(XData_MCD20)
            'CÂU LỆNH DƯỚI ĐÂY LÀ ĐỂ GÁN APP ĐANG SỬ DỤNG ĐỂ CÂU LỆNH BÊN TRÊN LÀM VIỆC BÌNH THƯỜNG.
            Dim MyDataMCD20 As New ResultBuffer( _
                                                    New TypedValue(1001, XData_MCD20), _
                                                        New TypedValue(1070, CShort(S6)) _
                                                    )
            acLine.XData() = MyDataMCD20

            AddRegAppTableRecord_MCD(XData_MCD21)
            'CÂU LỆNH DƯỚI ĐÂY LÀ ĐỂ GÁN APP ĐANG SỬ DỤNG ĐỂ CÂU LỆNH BÊN TRÊN LÀM VIỆC BÌNH THƯỜNG.
            Dim MyDataMCD21 As New ResultBuffer( _
                                                    New TypedValue(1001, XData_MCD21), _
                                                        New TypedValue(1070, CShort(S66)) _
                                                    )
            acLine.XData() = MyDataMCD21

            AddRegAppTableRecord_MCD(XData_MCD22)
            'CÂU LỆNH DƯỚI ĐÂY LÀ ĐỂ GÁN APP ĐANG SỬ DỤNG ĐỂ CÂU LỆNH BÊN TRÊN LÀM VIỆC BÌNH THƯỜNG.
            Dim MyDataMCD22 As New ResultBuffer( _
                                                    New TypedValue(1001, XData_MCD22), _
                                                        New TypedValue(1070, CShort(S7)) _
                                                    )
            acLine.XData() = MyDataMCD22

            AddRegAppTableRecord_MCD(XData_MCD23)
            'CÂU LỆNH DƯỚI ĐÂY LÀ ĐỂ GÁN APP ĐANG SỬ DỤNG ĐỂ CÂU LỆNH BÊN TRÊN LÀM VIỆC BÌNH THƯỜNG.
            Dim MyDataMCD23 As New ResultBuffer( _
                                                    New TypedValue(1001, XData_MCD23), _
                                                        New TypedValue(1070, CShort(S77)) _
                                                    )
            acLine.XData() = MyDataMCD23
            AddRegAppTableRecord_MCD(XData_MCD25)
            acLine.XData() = New ResultBuffer(New TypedValue(1001, XData_MCD25), New TypedValue(1070, CShort(Soluong_dam)))
            ' The line is added to model space only after all xdata is attached. If any step above
            ' throws, Using ends acTrans1 without commit and no line is left in the drawing.
            acBlkTblRec1.AppendEntity(acLine)
            acTrans1.AddNewlyCreatedDBObject(acLine, True)
            ' Without this commit, leaving Using ends the transaction and the new line is dropped.
            acTrans1.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Inserts block TEN_BLOCK at DIEMCHEN, sets the attribute with tag TEN_TAG to NOI_DUNG_THAY
    ''' and sets the Visibility dynamic property to 1.
    ''' </summary>
    Public Sub THAYTENBLOCKATT_DAM(DIEMCHEN As Point3d, TEN_BLOCK As String, TEN_TAG As String, NOI_DUNG_THAY As String)
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim ctbn As String = TEN_BLOCK
        Dim cdwgx As New DwgDatabase(doc)
        Dim Handle = New BlockInsertHelper(ctbn, DIEMCHEN, cdwgx)
        ' The attribute and visibility values are assigned before InsertBlock is called.
        Handle.AttributeValues(TEN_TAG) = NOI_DUNG_THAY
        Handle.DynamicPropertyValues("Visibility") = 1
        Handle.InsertBlock()
    End Sub
End Module
