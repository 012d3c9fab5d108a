' Builds a quantity takeoff for isolated footings from drawing lines that carry the footing
' parameters as XData. The one shared command walks the user's selection and reads 22 numeric
' parameters from each Line. Lines with identical parameter sets are folded into groups held in
' the shared Thong_Ke_List array, whose used length is Thong_Ke_Num. After a placement prompt,
' each group's excavation, formwork, reinforcement and concrete quantities are worked out from
' millimetre inputs. They are passed with explanatory formula strings to
' xuat_tien_luong_ra_cad.EX_DT_MDON, one table per group laid out left to right, while an error
' reports its description on the command line.
Imports Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD
Imports System.ComponentModel
Partial Public Class Main_mong_don
    Inherits System.Windows.Forms.Form

#Region "MÓNG ĐƠN"
    ''' <summary>
    ''' Runs the whole command in one pass. Reading and grouping happen inside a transaction in
    ''' which objects are only opened for read and nothing is committed. Output then runs per group
    ''' after that transaction is disposed. Groups are numbered from 1 in the order their first line
    ''' appears in the selection.
    ''' </summary>
    Public Shared Sub xuat_tien_luong_mong_don()
        ' Registry key under HKEY_CURRENT_USER from which the anchorage factor, the added
        ' starter-bar length and the cover are read for every group.
        Dim sKey As String = "HKEY_CURRENT_USER\Software\sxcad_altarix.com\mong_don"
        ' A statement that throws sends control to Loi_Xuat, which reports the error on the
        ' command line and ends the command.
        On Error GoTo Loi_Xuat

        ' The selection is taken with no filter, so any entity type can be picked; only Line
        ' entities are used further on.
        Dim edt As Editor = DocumentManager.MdiActiveDocument.Editor
        Dim Obj_Results As PromptSelectionResult = edt.GetSelection()

        ' Only Cancel ends the command here; OK continues, and any other status also falls through
        ' to the code below.
        If Obj_Results.Status = PromptStatus.OK Then

        ElseIf Obj_Results.Status = PromptStatus.Cancel Then
            Exit Sub
        End If

        Dim ss As SelectionSet = Obj_Results.Value

        ' An empty selection ends the command before the shared group list is touched.
        If ss.Count = 0 Then
            Exit Sub
        End If

        ' Resets only the group count, not the array contents: slots above the new count may still
        ' hold data from an earlier run, but they are overwritten as groups are appended.
        Thong_Ke_Num = 0

        'Lấy Database của bản vẽ hiện hành
        Dim db As Database = DocumentManager.MdiActiveDocument.Database

        'Khởi tạo một Transaction
        Using Trans As Transaction = db.TransactionManager.StartTransaction()
            For Each obj As SelectedObject In ss
                ' Each object is opened read-only, and only entities whose runtime type name is
                ' exactly Line go on; polylines and other types are passed over without a message.
                Dim ent As Entity = Trans.GetObject(obj.ObjectId, OpenMode.ForRead)
                ' Ép kiểu đối tượng được chọn về đối tượng Line 
                If ent.GetType().Name = "Line" Then
                    Dim spLine As Line = CType(ent, Line)
                    ' Lấy điểm đầu của đoạn thẳng 
                    Dim pt As Point3d = spLine.StartPoint
                    ' All 22 parameters start at 0, so a line lacking one of the XData
                    ' applications is grouped as if that parameter were 0.
                    Dim Lx As Decimal = 0
                    Dim Ly As Decimal = 0
                    Dim Xcc As Decimal = 0
                    Dim Ycc As Decimal = 0
                    Dim BTL As Decimal = 0
                    Dim HDM As Decimal = 0
                    Dim HCM As Decimal = 0
                    Dim Hcom As Decimal = 0
                    Dim Hg As Decimal = 0
                    Dim Xcot As Decimal = 0
                    Dim Ycot As Decimal = 0
                    Dim X1 As Decimal = 0
                    Dim Y1 As Decimal = 0
                    Dim FaX As Decimal = 0
                    Dim FaY As Decimal = 0
                    Dim A_Fa_X As Decimal = 0
                    Dim A_Fa_Y As Decimal = 0
                    Dim SL_FA_X_CC As Decimal = 0
                    Dim SL_FA_Y_CC As Decimal = 0
                    Dim FA_CC As Decimal = 0
                    Dim FA_DAI_CC As Decimal = 0
                    Dim A_FA_DAI_CC As Decimal = 0
                    ' Fetches the same entity again through the same transaction, so DBObj and
                    ' spLine refer to one object.
                    Dim DBObj As DBObject = Trans.GetObject(spLine.ObjectId, OpenMode.ForRead)
                    ' Each parameter sits in its own registered XData application as a real or a
                    ' 16-bit integer, in mm (as the /1000 conversions below assume). Other type
                    ' codes are ignored, and a missing application leaves the value at 0. If
                    ' several such entries exist, the last one wins.
                    Dim xd_data_XData_App01 As ResultBuffer = DBObj.GetXDataForApplication(XData_App01)
                    If xd_data_XData_App01 IsNot Nothing Then
                        Dim typedVal As TypedValue
                        Dim xdEnum As ResultBufferEnumerator = xd_data_XData_App01.GetEnumerator()
                        While xdEnum.MoveNext()
                            typedVal = xdEnum.Current()
                            If typedVal.TypeCode = DxfCode.ExtendedDataInteger16 Or typedVal.TypeCode = DxfCode.ExtendedDataReal Then
                                ' CType turns either the 16-bit integer or the double into
                                ' Decimal, so an integer 200 and a real 200.0 compare equal during
                                ' grouping.
                                Lx = CType(typedVal.Value, Decimal)
                            End If

                        End While
                    End If ' =====================================
                    Dim xd_data_XData_App02 As ResultBuffer = DBObj.GetXDataForApplication(XData_App02)
                    If xd_data_XData_App02 IsNot Nothing Then
                        Dim typedVal As TypedValue
                        Dim xdEnum As ResultBufferEnumerator = xd_data_XData_App02.GetEnumerator()
                        While xdEnum.MoveNext()
                            typedVal = xdEnum.Current()
                            If typedVal.TypeCode = DxfCode.ExtendedDataInteger16 Or typedVal.TypeCode = DxfCode.ExtendedDataReal Then
                                Ly = CType(typedVal.Value, Decimal)
                            End If

                        End While
                    End If ' =====================================
                    Dim xd_data_XData_App1 As ResultBuffer = DBObj.GetXDataForApplication(XData_App1)
                    If xd_data_XData_App1 IsNot Nothing Then
                        Dim typedVal As TypedValue
                        Dim xdEnum As ResultBufferEnumerator = xd_data_XData_App1.GetEnumerator()
                        While xdEnum.MoveNext()
                            typedVal = xdEnum.Current()
                            If typedVal.TypeCode = DxfCode.ExtendedDataInteger16 Or typedVal.TypeCode = DxfCode.ExtendedDataReal Then
                                Xcc = CType(typedVal.Value, Decimal)
                            End If

                        End While
                    End If ' =====================================
                    Dim xd_data_XData_App2 As ResultBuffer = DBObj.GetXDataForApplication(XData_App2)
                    If xd_data_XData_App2 IsNot Nothing Then
                        Dim typedVal As TypedValue
                        Dim xdEnum As ResultBufferEnumerator = xd_data_XData_App2.GetEnumerator()
                        While xdEnum.MoveNext()
                            typedVal = xdEnum.Current()
                            If typedVal.TypeCode = DxfCode.ExtendedDataInteger16 Or typedVal.TypeCode = DxfCode.ExtendedDataReal Then
                                Ycc = CType(typedVal.Value, Decimal)
                            End If

                        End While
                    End If ' =====================================
                    Dim xd_data_XData_App3 As ResultBuffer = DBObj.GetXDataForApplication(XData_App3)
                    If xd_data_XData_App3 IsNot Nothing Then
                        Dim typedVal As TypedValue
                        Dim xdEnum As ResultBufferEnumerator = xd_data_XData_App3.GetEnumerator()
                        While xdEnum.MoveNext()
                            typedVal = xdEnum.Current()
                            If typedVal.TypeCode = DxfCode.ExtendedDataInteger16 Or typedVal.TypeCode = DxfCode.ExtendedDataReal Then
                                BTL = CType(typedVal.Value, Decimal)
                            End If

                        End While
                    End If ' =====================================
                    Dim xd_data_XData_App4 As ResultBuffer = DBObj.GetXDataForApplication(XData_App4)
                    If xd_data_XData_App4 IsNot Nothing Then
                        Dim typedVal As TypedValue
                        Dim xdEnum As ResultBufferEnumerator = xd_data_XData_App4.GetEnumerator()
                        While xdEnum.MoveNext()
                            typedVal = xdEnum.Current()
                            If typedVal.TypeCode = DxfCode.ExtendedDataInteger16 Or typedVal.TypeCode = DxfCode.ExtendedDataReal Then
                                HDM = CType(typedVal.Value, Decimal)
                            End If

                        End While
                    End If ' =====================================
                    Dim xd_data_XData_App5 As ResultBuffer = DBObj.GetXDataForApplication(XData_App5)
                    If xd_data_XData_App5 IsNot Nothing Then
                        Dim typedVal As TypedValue
                        Dim xdEnum As ResultBufferEnumerator = xd_data_XData_App5.GetEnumerator()
                        While xdEnum.MoveNext()
                            typedVal = xdEnum.Current()
                            If typedVal.TypeCode = DxfCode.ExtendedDataInteger16 Or typedVal.TypeCode = DxfCode.ExtendedDataReal Then
                                HCM = CType(typedVal.Value, Decimal)
                            End If

                        End While
                    End If ' =====================================
                    Dim xd_data_XData_App6 As ResultBuffer = DBObj.GetXDataForApplication(XData_App6)
                    If xd_data_XData_App6 IsNot Nothing Then
                        Dim typedVal As TypedValue
                        Dim xdEnum As ResultBufferEnumerator = xd_data_XData_App6.GetEnumerator()
                        While xdEnum.MoveNext()
                            typedVal = xdEnum.Current()
                            If typedVal.TypeCode = DxfCode.ExtendedDataInteger16 Or typedVal.TypeCode = DxfCode.ExtendedDataReal Then
                                Hcom = CType(typedVal.Value, Decimal)
                            End If

                        End While
                    End If ' =====================================
                    Dim xd_data_XData_App7 As ResultBuffer = DBObj.GetXDataForApplication(XData_App7)
                    If xd_data_XData_App7 IsNot Nothing Then
                        Dim typedVal As TypedValue
                        Dim xdEnum As ResultBufferEnumerator = xd_data_XData_App7.GetEnumerator()
                        While xdEnum.MoveNext()
                            typedVal = xdEnum.Current()
                            If typedVal.TypeCode = DxfCode.ExtendedDataInteger16 Or typedVal.TypeCode = DxfCode.ExtendedDataReal Then
                                Hg = CType(typedVal.Value, Decimal)
                            End If

                        End While
                    End If ' =====================================
                    Dim xd_data_XData_App8 As ResultBuffer = DBObj.GetXDataForApplication(XData_App8)
                    If xd_data_XData_App8 IsNot Nothing Then
                        Dim typedVal As TypedValue
                        Dim xdEnum As ResultBufferEnumerator = xd_data_XData_App8.GetEnumerator()
                        While xdEnum.MoveNext()
                            typedVal = xdEnum.Current()
                            If typedVal.TypeCode = DxfCode.ExtendedDataInteger16 Or typedVal.TypeCode = DxfCode.ExtendedDataReal Then
                                Xcot = CType(typedVal.Value, Decimal)
                            End If

                        End While
                    End If ' =====================================
                    Dim xd_data_XData_App9 As ResultBuffer = DBObj.GetXDataForApplication(XData_App9)
                    If xd_data_XData_App9 IsNot Nothing Then
                        Dim typedVal As TypedValue
                        Dim xdEnum As ResultBufferEnumerator = xd_data_XData_App9.GetEnumerator()
                        While xdEnum.MoveNext()
                            typedVal = xdEnum.Current()
                            If typedVal.TypeCode = DxfCode.ExtendedDataInteger16 Or typedVal.TypeCode = DxfCode.ExtendedDataReal Then
                                Ycot = CType(typedVal.Value, Decimal)
                            End If

                        End While
                    End If ' =====================================
                    Dim xd_data_XData_App10 As ResultBuffer = DBObj.GetXDataForApplication(XData_App10)
                    If xd_data_XData_App10 IsNot Nothing Then
                        Dim typedVal As TypedValue
                        Dim xdEnum As ResultBufferEnumerator = xd_data_XData_App10.GetEnumerator()
                        While xdEnum.MoveNext()
                            typedVal = xdEnum.Current()
                            If typedVal.TypeCode = DxfCode.ExtendedDataInteger16 Or typedVal.TypeCode = DxfCode.ExtendedDataReal Then
                                X1 = CType(typedVal.Value, Decimal)
                            End If

                        End While
                    End If ' =====================================
                    Dim xd_data_XData_App11 As ResultBuffer = DBObj.GetXDataForApplication(XData_App11)
                    If xd_data_XData_App11 IsNot Nothing Then
                        Dim typedVal As TypedValue
                        Dim xdEnum As ResultBufferEnumerator = xd_data_XData_App11.GetEnumerator()
                        While xdEnum.MoveNext()
                            typedVal = xdEnum.Current()
                            If typedVal.TypeCode = DxfCode.ExtendedDataInteger16 Or typedVal.TypeCode = DxfCode.ExtendedDataReal Then
                                Y1 = CType(typedVal.Value, Decimal)
                            End If

                        End While
                    End If ' =====================================
                    Dim xd_data_XData_App12 As ResultBuffer = DBObj.GetXDataForApplication(XData_App12)
                    If xd_data_XData_App12 IsNot Nothing Then
                        Dim typedVal As TypedValue
                        Dim xdEnum As ResultBufferEnumerator = xd_data_XData_App12.GetEnumerator()
                        While xdEnum.MoveNext()
                            typedVal = xdEnum.Current()
                            If typedVal.TypeCode = DxfCode.ExtendedDataInteger16 Or typedVal.TypeCode = DxfCode.ExtendedDataReal Then
                                ' FaX is used later as the diameter of the bars along Lx, while
                                ' FaY below becomes their spacing.
                                FaX = CType(typedVal.Value, Decimal)
                            End If

                        End While
                    End If ' =====================================
                    Dim xd_data_XData_App13 As ResultBuffer = DBObj.GetXDataForApplication(XData_App13)
                    If xd_data_XData_App13 IsNot Nothing Then
                        Dim typedVal As TypedValue
                        Dim xdEnum As ResultBufferEnumerator = xd_data_XData_App13.GetEnumerator()
                        While xdEnum.MoveNext()
                            typedVal = xdEnum.Current()
                            If typedVal.TypeCode = DxfCode.ExtendedDataInteger16 Or typedVal.TypeCode = DxfCode.ExtendedDataReal Then
                                FaY = CType(typedVal.Value, Decimal)
                            End If

                        End While
                    End If ' =====================================
                    Dim xd_data_XData_App14 As ResultBuffer = DBObj.GetXDataForApplication(XData_App14)
                    If xd_data_XData_App14 IsNot Nothing Then
                        Dim typedVal As TypedValue
                        Dim xdEnum As ResultBufferEnumerator = xd_data_XData_App14.GetEnumerator()
                        While xdEnum.MoveNext()
                            typedVal = xdEnum.Current()
                            If typedVal.TypeCode = DxfCode.ExtendedDataInteger16 Or typedVal.TypeCode = DxfCode.ExtendedDataReal Then
                                ' A_Fa_X and A_Fa_Y play the same two roles, diameter and spacing,
                                ' for the bars along Ly.
                                A_Fa_X = CType(typedVal.Value, Decimal)
                            End If

                        End While
                    End If ' =====================================
                    Dim xd_data_XData_App15 As ResultBuffer = DBObj.GetXDataForApplication(XData_App15)
                    If xd_data_XData_App15 IsNot Nothing Then
                        Dim typedVal As TypedValue
                        Dim xdEnum As ResultBufferEnumerator = xd_data_XData_App15.GetEnumerator()
                        While xdEnum.MoveNext()
                            typedVal = xdEnum.Current()
                            If typedVal.TypeCode = DxfCode.ExtendedDataInteger16 Or typedVal.TypeCode = DxfCode.ExtendedDataReal Then
                                A_Fa_Y = CType(typedVal.Value, Decimal)
                            End If

                        End While
                    End If ' =====================================
                    Dim xd_data_XData_App16 As ResultBuffer = DBObj.GetXDataForApplication(XData_App16)
                    If xd_data_XData_App16 IsNot Nothing Then
                        Dim typedVal As TypedValue
                        Dim xdEnum As ResultBufferEnumerator = xd_data_XData_App16.GetEnumerator()
                        While xdEnum.MoveNext()
                            typedVal = xdEnum.Current()
                            If typedVal.TypeCode = DxfCode.ExtendedDataInteger16 Or typedVal.TypeCode = DxfCode.ExtendedDataReal Then
                                ' SL_FA_X_CC and SL_FA_Y_CC are added together later to give the
                                ' number of bar c per footing.
                                SL_FA_X_CC = CType(typedVal.Value, Decimal)
                            End If

                        End While
                    End If ' =====================================
                    Dim xd_data_XData_App17 As ResultBuffer = DBObj.GetXDataForApplication(XData_App17)
                    If xd_data_XData_App17 IsNot Nothing Then
                        Dim typedVal As TypedValue
                        Dim xdEnum As ResultBufferEnumerator = xd_data_XData_App17.GetEnumerator()
                        While xdEnum.MoveNext()
                            typedVal = xdEnum.Current()
                            If typedVal.TypeCode = DxfCode.ExtendedDataInteger16 Or typedVal.TypeCode = DxfCode.ExtendedDataReal Then
                                SL_FA_Y_CC = CType(typedVal.Value, Decimal)
                            End If

                        End While
                    End If ' =====================================
                    Dim xd_data_XData_App18 As ResultBuffer = DBObj.GetXDataForApplication(XData_App18)
                    If xd_data_XData_App18 IsNot Nothing Then
                        Dim typedVal As TypedValue
                        Dim xdEnum As ResultBufferEnumerator = xd_data_XData_App18.GetEnumerator()
                        While xdEnum.MoveNext()
                            typedVal = xdEnum.Current()
                            If typedVal.TypeCode = DxfCode.ExtendedDataInteger16 Or typedVal.TypeCode = DxfCode.ExtendedDataReal Then
                                ' FA_CC is both the diameter of bar c and the multiplier applied
                                ' to the registry anchorage value.
                                FA_CC = CType(typedVal.Value, Decimal)
                            End If

                        End While
                    End If ' =====================================
                    Dim xd_data_XData_App19 As ResultBuffer = DBObj.GetXDataForApplication(XData_App19)
                    If xd_data_XData_App19 IsNot Nothing Then
                        Dim typedVal As TypedValue
                        Dim xdEnum As ResultBufferEnumerator = xd_data_XData_App19.GetEnumerator()
                        While xdEnum.MoveNext()
                            typedVal = xdEnum.Current()
                            If typedVal.TypeCode = DxfCode.ExtendedDataInteger16 Or typedVal.TypeCode = DxfCode.ExtendedDataReal Then
                                ' FA_DAI_CC is the diameter of the ties (bar d), and A_FA_DAI_CC
                                ' below is their spacing along the height.
                                FA_DAI_CC = CType(typedVal.Value, Decimal)
                            End If

                        End While
                    End If ' =====================================
                    Dim xd_data_XData_App20 As ResultBuffer = DBObj.GetXDataForApplication(XData_App20)
                    If xd_data_XData_App20 IsNot Nothing Then
                        Dim typedVal As TypedValue
                        Dim xdEnum As ResultBufferEnumerator = xd_data_XData_App20.GetEnumerator()
                        While xdEnum.MoveNext()
                            typedVal = xdEnum.Current()
                            If typedVal.TypeCode = DxfCode.ExtendedDataInteger16 Or typedVal.TypeCode = DxfCode.ExtendedDataReal Then
                                A_FA_DAI_CC = CType(typedVal.Value, Decimal)
                            End If

                        End While
                    End If ' =====================================
                    ' Linear search for a stored group with all 22 values equal; a match adds one
                    ' to that group's SoLuong and ends the search at the first hit. Only exact
                    ' Decimal equality counts, so 1500 and 1500.5 form separate groups.
                    Dim Thong_Ke_Bang_Chung As Boolean = False
                    Dim j As Decimal = 0
                    While j <= Thong_Ke_Num
                        If Lx = Thong_Ke_List(j).Lx And Ly = Thong_Ke_List(j).Ly And Xcc = Thong_Ke_List(j).Xcc And Ycc = Thong_Ke_List(j).Ycc And BTL = Thong_Ke_List(j).BTL And HDM = Thong_Ke_List(j).HDM And HCM = Thong_Ke_List(j).HCM And Hcom = Thong_Ke_List(j).Hcom And Hg = Thong_Ke_List(j).Hg And Xcot = Thong_Ke_List(j).Xcot And Ycot = Thong_Ke_List(j).Ycot And X1 = Thong_Ke_List(j).X1 And Y1 = Thong_Ke_List(j).Y1 And FaX = Thong_Ke_List(j).FaX And FaY = Thong_Ke_List(j).FaY And A_Fa_X = Thong_Ke_List(j).A_Fa_X And A_Fa_Y = Thong_Ke_List(j).A_Fa_Y And SL_FA_X_CC = Thong_Ke_List(j).SL_FA_X_CC And SL_FA_Y_CC = Thong_Ke_List(j).SL_FA_Y_CC And FA_CC = Thong_Ke_List(j).FA_CC And FA_DAI_CC = Thong_Ke_List(j).FA_DAI_CC And A_FA_DAI_CC = Thong_Ke_List(j).A_FA_DAI_CC Then
                            Thong_Ke_List(j).SoLuong += 1
                            Thong_Ke_Bang_Chung = True
                            Exit While
                        End If
                        j += 1
                    End While

                    ' With no match, the parameters become a new group at the next index. The
                    ' array must be large enough for the number of distinct parameter sets; an
                    ' index past its bounds raises an error that goes to Loi_Xuat.
                    If Thong_Ke_Bang_Chung = False Then
                        Thong_Ke_Num += 1
                        Thong_Ke_List(Thong_Ke_Num).Lx = Lx
                        Thong_Ke_List(Thong_Ke_Num).Ly = Ly
                        Thong_Ke_List(Thong_Ke_Num).Xcc = Xcc
                        Thong_Ke_List(Thong_Ke_Num).Ycc = Ycc
                        Thong_Ke_List(Thong_Ke_Num).BTL = BTL
                        Thong_Ke_List(Thong_Ke_Num).HDM = HDM
                        Thong_Ke_List(Thong_Ke_Num).HCM = HCM
                        Thong_Ke_List(Thong_Ke_Num).Hcom = Hcom
                        Thong_Ke_List(Thong_Ke_Num).Hg = Hg
                        Thong_Ke_List(Thong_Ke_Num).Xcot = Xcot
                        Thong_Ke_List(Thong_Ke_Num).Ycot = Ycot
                        Thong_Ke_List(Thong_Ke_Num).X1 = X1
                        Thong_Ke_List(Thong_Ke_Num).Y1 = Y1
                        Thong_Ke_List(Thong_Ke_Num).FaX = FaX
                        Thong_Ke_List(Thong_Ke_Num).FaY = FaY
                        Thong_Ke_List(Thong_Ke_Num).A_Fa_X = A_Fa_X
                        Thong_Ke_List(Thong_Ke_Num).A_Fa_Y = A_Fa_Y
                        Thong_Ke_List(Thong_Ke_Num).SL_FA_X_CC = SL_FA_X_CC
                        Thong_Ke_List(Thong_Ke_Num).SL_FA_Y_CC = SL_FA_Y_CC
                        Thong_Ke_List(Thong_Ke_Num).FA_CC = FA_CC
                        Thong_Ke_List(Thong_Ke_Num).FA_DAI_CC = FA_DAI_CC
                        Thong_Ke_List(Thong_Ke_Num).A_FA_DAI_CC = A_FA_DAI_CC

                        ' The group records the start point of its first line only; later matching
                        ' lines just raise the count.
                        Thong_Ke_List(Thong_Ke_Num).P1X = pt.X
                        Thong_Ke_List(Thong_Ke_Num).P1Y = pt.Y
                        Thong_Ke_List(Thong_Ke_Num).SoLuong = 1
                    End If

                End If
            Next
        End Using

        ' The loop's local pt went out of scope with the For block, so the name here resolves
        ' outside this method's locals. The tables below are placed from its X and Y. The prompt
        ' appears even when no Line was found; the table loop then does nothing.
        ChonDiemChen(Point3d.Origin, pt, "Chọn điểm đặt")

        If Thong_Ke_Num > 0 Then

            ' Groups are read from index 1 up to Thong_Ke_Num, the slots filled by the grouping
            ' step.
            Dim ND As Decimal = 1
            While ND <= Thong_Ke_Num

                ' Copies the group into a flat array whose order fixes the indexes read below: 0
                ' to 21 are the parameters, 22 the count, 23 and 24 the stored point.
                Dim Thong_Ke_List_0 As Decimal() = {Thong_Ke_List(ND).Lx, Thong_Ke_List(ND).Ly, Thong_Ke_List(ND).Xcc, Thong_Ke_List(ND).Ycc, Thong_Ke_List(ND).BTL, Thong_Ke_List(ND).HDM, Thong_Ke_List(ND).HCM, Thong_Ke_List(ND).Hcom, Thong_Ke_List(ND).Hg, Thong_Ke_List(ND).Xcot, Thong_Ke_List(ND).Ycot, Thong_Ke_List(ND).X1, Thong_Ke_List(ND).Y1, Thong_Ke_List(ND).FaX, Thong_Ke_List(ND).FaY, Thong_Ke_List(ND).A_Fa_X, Thong_Ke_List(ND).A_Fa_Y, Thong_Ke_List(ND).SL_FA_X_CC, Thong_Ke_List(ND).SL_FA_Y_CC, Thong_Ke_List(ND).FA_CC, Thong_Ke_List(ND).FA_DAI_CC, Thong_Ke_List(ND).A_FA_DAI_CC, Thong_Ke_List(ND).SoLuong, Thong_Ke_List(ND).P1X, Thong_Ke_List(ND).P1Y}

                Dim Lx As Decimal = Thong_Ke_List_0(0)
                Dim Ly As Decimal = Thong_Ke_List_0(1)
                Dim Xcc As Decimal = Thong_Ke_List_0(2)
                Dim Ycc As Decimal = Thong_Ke_List_0(3)
                Dim BTL As Decimal = Thong_Ke_List_0(4)
                Dim HDM As Decimal = Thong_Ke_List_0(5)
                Dim HCM As Decimal = Thong_Ke_List_0(6)
                Dim Hcom As Decimal = Thong_Ke_List_0(7)
                Dim Hg As Decimal = Thong_Ke_List_0(8)
                Dim Xcot As Decimal = Thong_Ke_List_0(9)
                Dim Ycot As Decimal = Thong_Ke_List_0(10)
                Dim X1 As Decimal = Thong_Ke_List_0(11)
                Dim Y1 As Decimal = Thong_Ke_List_0(12)
                Dim FaX As Decimal = Thong_Ke_List_0(13)
                Dim FaY As Decimal = Thong_Ke_List_0(14)
                Dim A_Fa_X As Decimal = Thong_Ke_List_0(15)
                Dim A_Fa_Y As Decimal = Thong_Ke_List_0(16)
                Dim SL_FA_X_CC As Decimal = Thong_Ke_List_0(17)
                Dim SL_FA_Y_CC As Decimal = Thong_Ke_List_0(18)
                Dim FA_CC As Decimal = Thong_Ke_List_0(19)
                Dim FA_DAI_CC As Decimal = Thong_Ke_List_0(20)
                Dim A_FA_DAI_CC As Decimal = Thong_Ke_List_0(21)
                ' SoLuong multiplies every quantity below, so each table covers all footings in
                ' its group.
                Dim SoLuong As Decimal = Thong_Ke_List_0(22)

                Dim P1x As Decimal = Thong_Ke_List_0(23)
                Dim P1y As Decimal = Thong_Ke_List_0(24)
                'Lay thong so tu Registry
                'Lay thong so thep 
                On Error Resume Next

                ' Errors are ignored while the three settings are read. A missing key or value
                ' returns Nothing, which converts to 0; an absent cover, for example, makes bar a
                ' span the full Lx. The values are read again for every group.
                Dim Neo_thep As Decimal = My.Computer.Registry.GetValue(sKey, "Neo_thep_MD", Nothing)
                Dim Khoang_Ho As Decimal = My.Computer.Registry.GetValue(sKey, "thep_chan_Cot_MD", Nothing)
                Dim norlazo_ve As Decimal = My.Computer.Registry.GetValue(sKey, "baove_thep_MD", Nothing)
                ' Restores the command-wide handler, so failures in the formulas below, such as a
                ' zero spacing, end the command with a message.
                On Error GoTo Loi_Xuat

                ' Each table is shifted 2500 mm right of the previous one: group 1 at pt.X, group
                ' 2 at pt.X + 2500, group 3 at pt.X + 5000.
                Dim diemchenx As Decimal = (ND - 1) * 2500 'mm
                'Hệ số khối lượng thép: pi / 4 * 7850 / 10^9
                Dim he_so_thep As Decimal = 0.00000616537558266997D

                'Thép a theo phương Lx
                Dim thepa_Dai_Lx As Decimal = Lx - norlazo_ve
                ' Bar a runs along Lx with the cover taken off both ends: Lx 1500 and cover 50
                ' give a 1400 mm bar.
                Dim thepa_Duong_kinh As Decimal = FaX
                Dim thepa_Dai As Decimal = Lx - 2 * norlazo_ve
                ' Math.Round uses banker's rounding, so an exact half goes to the even count: 1250
                ' / 500 = 2.5 gives 2 bars, and 1500 / 200 = 7.5 gives 8. Ly 2000 at spacing 150
                ' gives 13.33, which rounds to 13. No end bar is added here, unlike the stirrups.
                ' A zero spacing makes the division throw, and that error is then reported.
                Dim thepa_So_thanh As Decimal = Math.Round(Ly / FaY, 0)
                ' Totals cover every footing in the group: 8 bars times SoLuong 3 gives 24 bars,
                ' and 24 × 1400 = 33600 mm of bar.
                Dim thepa_Total_So_thanh As Decimal = thepa_So_thanh * SoLuong
                Dim thepa_Total_Dai As Decimal = thepa_Dai * thepa_Total_So_thanh
                ' Mass in kg is length in mm × coefficient × diameter squared: 33600 ×
                ' 0.0000061654 × 12² ≈ 29.83 kg for 12 mm bars, rounded to two decimals.
                Dim thepa_Khoi_Luong As Decimal = Math.Round(thepa_Total_Dai * he_so_thep * (thepa_Duong_kinh ^ 2), 2)

                'Thép b theo phương Ly
                Dim thepb_Dai_Ly As Decimal = Ly - norlazo_ve
                ' Bar b mirrors bar a with the axes swapped: length from Ly less two covers, count
                ' from Lx over A_Fa_Y, diameter from A_Fa_X.
                Dim thepb_Duong_kinh As Decimal = A_Fa_X
                Dim thepb_Dai As Decimal = Ly - 2 * norlazo_ve
                ' Like bar a, no end bar is added: Lx 1500 at spacing 200 gives Round(7.5) = 8
                ' bars.
                Dim thepb_So_thanh As Decimal = Math.Round(Lx / A_Fa_Y, 0)
                Dim thepb_Total_So_thanh As Decimal = thepb_So_thanh * SoLuong
                Dim thepb_Total_Dai As Decimal = thepb_Dai * thepb_Total_So_thanh
                Dim thepb_Khoi_Luong As Decimal = Math.Round(thepb_Total_Dai * he_so_thep * (thepb_Duong_kinh ^ 2), 2)

                'Thép c chờ cổ móng
                Dim thepc_Dai_Chinh As Decimal = HDM + HCM + Hcom + Neo_thep * FA_CC - norlazo_ve
                ' Bar c length adds the three heights, an anchorage of Neo_thep diameters and the
                ' registry value Khoang_Ho, minus one cover. Heights 300, 200 and 500 with
                ' Neo_thep 30 and FA_CC 16 give 1000 + 480 − 50 = 1430, and Khoang_Ho 200 makes
                ' 1630 mm.
                Dim thepc_Duong_kinh As Decimal = FA_CC
                Dim thepc_Dai As Decimal = thepc_Dai_Chinh + Khoang_Ho
                ' The count is the two stored counts added, not derived from a spacing.
                Dim thepc_So_thanh As Decimal = SL_FA_X_CC + SL_FA_Y_CC
                Dim thepc_Total_So_thanh As Decimal = thepc_So_thanh * SoLuong
                Dim thepc_Total_Dai As Decimal = thepc_Dai * thepc_Total_So_thanh
                ' Example: 8 + 8 bars with SoLuong 3 make 48 bars, 48 × 1630 = 78240 mm, and at 16
                ' mm that is 78240 × 0.0000061654 × 256 ≈ 123.49 kg.
                Dim thepc_Khoi_Luong As Decimal = Math.Round(thepc_Total_Dai * he_so_thep * (thepc_Duong_kinh ^ 2), 2)

                'Thép d đai cổ móng
                Dim thepd_Canh_1 As Decimal = Ycot - 2 * norlazo_ve
                ' Bar d is a closed tie around the column section less cover on each side; its
                ' length is that inner perimeter plus a fixed 120 mm. Xcot = Ycot = 300 with cover
                ' 50 give sides 200 and 200, so (200 + 200) × 2 + 120 = 920 mm.
                Dim thepd_Canh_2 As Decimal = Xcot - 2 * norlazo_ve
                Dim thepd_Moc As Decimal = 60
                Dim thepd_Duong_kinh As Decimal = FA_DAI_CC
                Dim thepd_Dai As Decimal = (thepd_Canh_1 + thepd_Canh_2) * 2 + 120
                ' Ties are spaced over the summed height less 150 mm, with one added for the end.
                ' A height of 1000 at spacing 200 gives Round(850 / 200) = Round(4.25) = 4, plus 1
                ' = 5 ties per footing.
                Dim thepd_So_thanh As Decimal = Math.Round((HDM + HCM + Hcom - 150) / A_FA_DAI_CC, 0) + 1
                Dim thepd_Total_So_thanh As Decimal = thepd_So_thanh * SoLuong
                Dim thepd_Total_Dai As Decimal = thepd_Dai * thepd_Total_So_thanh
                ' Example: 5 ties × SoLuong 3 = 15 ties, 15 × 920 = 13800 mm, and at 8 mm that is
                ' 13800 × 0.0000061654 × 64 ≈ 5.45 kg.
                Dim thepd_Khoi_Luong As Decimal = Math.Round(thepd_Total_Dai * he_so_thep * (thepd_Duong_kinh ^ 2), 2)

                ' The total sums the four masses after each was already rounded to two decimals.
                Dim thep_Tong_Khoi_Luong As Decimal = thepa_Khoi_Luong + thepb_Khoi_Luong + thepc_Khoi_Luong + thepd_Khoi_Luong

                ' The Decimal ND concatenates as a whole number, so the first group's label ends
                ' in 1, the second in 2.
                Dim Ten_Mong As String = "MÓNG MĐ" & ND

                'Đào đất
                Dim Dien_Giai_Dao_Dat As String = SoLuong & "*" & (Lx + 2 * BTL) / 1000 & "*" & (Ly + 2 * BTL) / 1000 & "*" & BTL / 1000 & " = " &
                    Math.Round(SoLuong * (Lx + 2 * BTL) / 1000 * (Ly + 2 * BTL) / 1000 * BTL / 1000, 3)
                ' Excavation widens the pad by BTL on every side and uses BTL again as the depth,
                ' converting mm to m. Lx = Ly = 1500, BTL 100 and SoLuong 3 give 3 × 1.7 × 1.7 ×
                ' 0.1 = 0.867 m³. The string above builds the same product as text, with numbers
                ' formatted for the current culture.
                Dim KL_Dao_Dat As Decimal = Math.Round(SoLuong * ((Lx + 2 * BTL) / 1000 * (Ly + 2 * BTL) / 1000 * BTL / 1000), 3)

                'Ván khuôn
                Dim Dien_Giai_VK_De As String = SoLuong & "*" & 2 & "*(" & Lx / 1000 & "+" & Ly / 1000 & ")*" & HDM / 1000 & " = " &
                    Math.Round(SoLuong * 2 * (Lx / 1000 + Ly / 1000) * HDM / 1000, 3)
                ' Formwork counts the pad sides over height HDM plus the neck sides over Hcom,
                ' with no term for HCM. With a 1.5 × 1.5 pad of height 0.3 and a 0.3 × 0.3 neck of
                ' height 0.5, one footing gives 2 × 3 × 0.3 = 1.8 plus 2 × 0.6 × 0.5 = 0.6, so
                ' SoLuong 3 gives 7.2 m².
                Dim Dien_Giai_VK_Co As String = SoLuong & "*" & 2 & "*(" & Xcot / 1000 & "+" & Ycot / 1000 & ")*" & Hcom / 1000 & " = " &
                    Math.Round(SoLuong * 2 * (Xcot / 1000 + Ycot / 1000) * Hcom / 1000, 3)
                ' The total repeats the formulas of both text lines in one expression, so any
                ' change to a formula has to be made in both places.
                Dim KL_Van_Khuon As Decimal = Math.Round(SoLuong * (2 * (Lx / 1000 + Ly / 1000) * HDM / 1000 + 2 * (Xcot / 1000 + Ycot / 1000) * Hcom / 1000), 3)

                'Cốt thép
                Dim Dien_Giai_Thep As String = Math.Round(thep_Tong_Khoi_Luong, 3) & " = " & Math.Round(thep_Tong_Khoi_Luong, 3)
                ' The steel explanation repeats the total on both sides of the equals sign, in kg;
                ' the per-bar breakdown is not passed to the table.
                Dim KL_Thep As Decimal = Math.Round(thep_Tong_Khoi_Luong, 3)

                'Bê tông
                Dim Dien_Giai_BT_De As String = SoLuong & "*" & Lx / 1000 & "*" & Ly / 1000 & "*" & HDM / 1000 & " = " &
                    Math.Round(SoLuong * Lx / 1000 * Ly / 1000 * HDM / 1000, 3)
                ' The sloped part is a frustum of height HCM between the Lx by Ly pad and a top
                ' face 0.1 m wider than the column in each direction. It uses the prismoid formula
                ' h/6 × (A1 + (a1 + a2)(b1 + b2) + A2). A 1.5 × 1.5 pad, a 0.4 × 0.4 top and HCM
                ' 200 give 0.2 / 6 × (2.25 + 1.9 × 1.9 + 0.16) ≈ 0.2007 m³ per footing.
                Dim Dien_Giai_BT_Vat As String = SoLuong & "*(" & HCM / 1000 & "/" & 6 & ")*(" & Lx / 1000 & "*" & Ly / 1000 &
                    "+(" & Lx / 1000 & "+" & (Xcot / 1000 + 0.1) & ")*(" & Ly / 1000 & "+" & (Ycot / 1000 + 0.1) & ")+" &
                    (Xcot / 1000 + 0.1) & "*" & (Ycot / 1000 + 0.1) & ") = " &
                    Math.Round(SoLuong * (HCM / 1000 / 6) * (Lx / 1000 * Ly / 1000 + (Lx / 1000 + (Xcot / 1000 + 0.1)) * (Ly / 1000 + (Ycot / 1000 + 0.1)) + (Xcot / 1000 + 0.1) * (Ycot / 1000 + 0.1)), 3)
                ' The neck block is Xcot × Ycot × Hcom; 300 × 300 × 500 gives 0.045 m³ per
                ' footing.
                Dim Dien_Giai_BT_Co As String = SoLuong & "*" & Xcot / 1000 & "*" & Ycot / 1000 & "*" & Hcom / 1000 & " = " &
                    Math.Round(SoLuong * Xcot / 1000 * Ycot / 1000 * Hcom / 1000, 3)
                ' The concrete total adds pad, neck and frustum before rounding: 0.675 + 0.045 +
                ' 0.2007 ≈ 0.9207 per footing, so SoLuong 3 gives 2.762 m³. The three text lines
                ' are rounded separately, so their sum can differ from this total in the last
                ' digit.
                Dim KL_Be_Tong As Decimal = Math.Round(SoLuong * (Lx / 1000 * Ly / 1000 * HDM / 1000 + Xcot / 1000 * Ycot / 1000 * Hcom / 1000 +
                    HCM / 1000 / 6 * (Lx / 1000 * Ly / 1000 + (Lx / 1000 + (Xcot / 1000 + 0.1)) * (Ly / 1000 + (Ycot / 1000 + 0.1)) + (Xcot / 1000 + 0.1) * (Ycot / 1000 + 0.1))), 3)

                ' Arguments are positional, so each explanation string must stay paired with its
                ' total in this order, after the label and the shifted insertion point.
                xuat_tien_luong_ra_cad.EX_DT_MDON(pt.X + diemchenx, pt.Y, 3, Ten_Mong, Dien_Giai_Dao_Dat, KL_Dao_Dat, Dien_Giai_VK_De, Dien_Giai_VK_Co, KL_Van_Khuon, Dien_Giai_Thep, KL_Thep, Dien_Giai_BT_De, Dien_Giai_BT_Vat, Dien_Giai_BT_Co, KL_Be_Tong)

                ' ND steps by one, so each group gets exactly one table.
                ND += 1
            End While
        End If

        ' Leaves before the handler label, so a successful run prints no error line.
        Exit Sub
Loi_Xuat:
        ' Err.Description carries the message of whichever statement failed, and the sub then
        ' ends, so groups after the failing one get no table.
        DocumentManager.MdiActiveDocument.Editor.WriteMessage(vbLf & "Lỗi: " & Err.Description)
    End Sub

#End Region


End Class
