' Builds a quantity take-off for isolated footings drawn as Line entities: each selected line can
' carry 22 footing parameters as XData, identical parameter sets are counted as one group, and
' each group becomes a table of lean concrete, formwork, reinforcement weight and concrete volume.
' Control runs in two passes inside xuat_tien_luong_mong_don. First a read-only transaction fills
' Thong_Ke_List slots 1 to Thong_Ke_Num. Then ChonDiemChen is called with pt, and each slot is
' turned into formula strings and rounded totals for xuat_tien_luong_ra_cad.EX_DT_MDON.
' Thong_Ke_Num and Thong_Ke_List live outside the method: the first pass resets and fills them and
' the second only reads them, so the passes must keep this order. Cover, anchorage and starter
' length come from the current user's registry, and runtime errors are skipped rather than
' reported.
#Region "Imports"

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime


Imports Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AutoCAD.DatabaseServices.TransactionManager

Imports Autodesk.AutoCAD.Geometry

Imports System.Drawing

Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Forms









#End Region

Partial Public Class Main_MongDon
    Inherits System.Windows.Forms.Form

#Region "funtion "
    ''' <summary>
    ''' Runs the whole take-off in one call and is Shared, so it needs no form instance. It reaches
    ''' the drawing through Application.DocumentManager.MdiActiveDocument, so a drawing must be
    ''' open. Nothing is returned: results leave only through the group state and the tables
    ''' EX_DT_MDON is asked to draw.
    ''' </summary>
    Public Shared Sub xuat_tien_luong_mong_don()

        ' The key name starts with the HKEY_CURRENT_USER root, which My.Computer.Registry.GetValue
        ' needs to find the hive. The three settings read in the second pass all come from this
        ' one key, so they follow the Windows user rather than the drawing.
        Dim mangkey As String = "HKEY_CURRENT_USER\Software\sxcad_altarix.com\mong_don"
        ' From here on, any runtime error resumes at the next statement. A failed assignment
        ' leaves its variable at its previous value, which is 0 for the Decimals declared below.
        On Error Resume Next

        ' The editor here and the database fetched further down both come from the active
        ' document, so the selection and the object reads refer to the same drawing.
        Dim ed = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor
        ' GetSelection runs without a filter, so any entity type can be picked. Lines are sorted
        ' out later by type name, and a pick that holds no lines yields no groups.
        Dim acSSPrompt As PromptSelectionResult = ed.GetSelection()

        ' Cancel ends the command with no output. Other statuses fall through to the checks below.
        If acSSPrompt.Status = PromptStatus.OK Then

        ElseIf acSSPrompt.Status = PromptStatus.Cancel Then
            Exit Sub
        Else

        End If
        ' Value is taken whatever the status was, since only Cancel returns early.
        Dim SelectionSet As SelectionSet = acSSPrompt.Value

        If SelectionSet.Count = 0 Then
            Exit Sub
        End If

        ' The group count is reset on every run, and groups are stored from index 1. This happens
        ' after the empty-selection exit, so a cancelled pick leaves the earlier results
        ' untouched.
        Thong_Ke_Num = 0
        ' The database is used only to start the transaction through which each selected object is
        ' opened.
        Dim db = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
        ' The transaction only reads. It is disposed without Commit, and the tables are drawn
        ' after it closes.
        Using tr As Transaction = db.TransactionManager.StartTransaction()
            ' Each SelectedObject carries an ObjectId, and every object is opened for read, so the
            ' drawing itself is not modified by this pass.
            For Each id As SelectedObject In SelectionSet
                ' Selection results are graphical entities, so the cast to Entity holds; the exact
                ' type is tested next by its name.
                Dim ent = DirectCast(tr.GetObject(id.ObjectId, OpenMode.ForRead), [Entity])

                ' Only entities whose runtime type is exactly Line are counted. Other selected
                ' entities are passed over without notice.
                If ent.GetType().Name = "Line" Then
                    ' The cast succeeds because the runtime type name was just checked to be Line.
                    Dim enLine As Line = CType(ent, Line)

                    ' The start point is kept only when this line opens a new group.
                    Dim pStart = enLine.StartPoint

                    ' All 22 parameters are declared inside the loop and start at 0, so a value
                    ' missing from this line's XData reads as 0 instead of carrying over from the
                    ' line before. Together they form the key compared against every stored group.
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


                    ' Obj is the same line opened again for read, and it is used only for the 22
                    ' XData reads that follow.
                    Dim Obj = tr.GetObject(enLine.ObjectId, OpenMode.ForRead)
                    ' Each footing parameter sits under its own registered application name, and
                    ' only the 1040 (real) or 1070 (16-bit integer) item is read. 1010 point items
                    ' are skipped. If an application holds several such items, the last one wins.
                    ' If an application is absent, the parameter stays 0.
                    Dim rXData As ResultBuffer = Obj.GetXDataForApplication(XData_App01)

                    If Not (rXData Is Nothing) Then

                        ' The enumerator walks every TypedValue of the application's XData,
                        ' including the leading application-name item, which falls to Case Else.
                        Dim rXDataEnum As ResultBufferEnumerator = rXData.GetEnumerator()
                        While rXDataEnum.MoveNext()
                            Dim rp As TypedValue = rXDataEnum.Current

                            Select Case rp.TypeCode
                                Case 1010
                                Case 1070, 1040
                                    ' CType turns the boxed Short or Double into Decimal. A Double
                                    ' too large for Decimal throws, Resume Next skips the
                                    ' assignment, and Lx keeps its previous value.
                                    Lx = CType(rp.Value, Decimal)
                                Case Else
                            End Select
                        End While

                    End If

                    ' XData_App02 feeds Ly, the second footing size, which is used with Lx in
                    ' every area and volume below.
                    Dim rXData02 As ResultBuffer = Obj.GetXDataForApplication(XData_App02)

                    If Not (rXData02 Is Nothing) Then

                        Dim rXDataEnum As ResultBufferEnumerator = rXData02.GetEnumerator()
                        While rXDataEnum.MoveNext()
                            Dim rp As TypedValue = rXDataEnum.Current

                            Select Case rp.TypeCode
                                Case 1010
                                Case 1070, 1040
                                    Ly = CType(rp.Value, Decimal)
                                Case Else
                            End Select
                        End While

                    End If

                    ' From here, XData_App1 through XData_App20 feed the remaining 20 parameters
                    ' in the same order as the group fields, Xcc to A_FA_DAI_CC. Pairing a
                    ' constant with a different variable changes which stored value reaches which
                    ' formula.
                    Dim rXData1 As ResultBuffer = Obj.GetXDataForApplication(XData_App1)

                    If Not (rXData1 Is Nothing) Then

                        Dim rXDataEnum As ResultBufferEnumerator = rXData1.GetEnumerator()
                        While rXDataEnum.MoveNext()
                            Dim rp As TypedValue = rXDataEnum.Current

                            Select Case rp.TypeCode
                                Case 1010
                                Case 1070, 1040
                                    Xcc = CType(rp.Value, Decimal)
                                Case Else
                            End Select
                        End While

                    End If

                    Dim rXData2 As ResultBuffer = Obj.GetXDataForApplication(XData_App2)

                    If Not (rXData2 Is Nothing) Then

                        Dim rXDataEnum As ResultBufferEnumerator = rXData2.GetEnumerator()
                        While rXDataEnum.MoveNext()
                            Dim rp As TypedValue = rXDataEnum.Current

                            Select Case rp.TypeCode
                                Case 1010
                                Case 1070, 1040
                                    Ycc = CType(rp.Value, Decimal)
                                Case Else
                            End Select
                        End While

                    End If

                    ' BTL is both the overhang and the thickness of the lean concrete pad in the
                    ' first table line.
                    Dim rXData3 As ResultBuffer = Obj.GetXDataForApplication(XData_App3)

                    If Not (rXData3 Is Nothing) Then

                        Dim rXDataEnum As ResultBufferEnumerator = rXData3.GetEnumerator()
                        While rXDataEnum.MoveNext()
                            Dim rp As TypedValue = rXDataEnum.Current

                            Select Case rp.TypeCode
                                Case 1010
                                Case 1070, 1040
                                    BTL = CType(rp.Value, Decimal)
                                Case Else
                            End Select
                        End While

                    End If

                    ' HDM enters the formwork, the concrete volume, the column bar length and the
                    ' stirrup count, so a missing value changes all four.
                    Dim rXData4 As ResultBuffer = Obj.GetXDataForApplication(XData_App4)

                    If Not (rXData4 Is Nothing) Then

                        Dim rXDataEnum As ResultBufferEnumerator = rXData4.GetEnumerator()
                        While rXDataEnum.MoveNext()
                            Dim rp As TypedValue = rXDataEnum.Current

                            Select Case rp.TypeCode
                                Case 1010
                                Case 1070, 1040
                                    HDM = CType(rp.Value, Decimal)
                                Case Else
                            End Select
                        End While

                    End If

                    ' HCM is the height of the sloped part. It adds to the column bar length and
                    ' stirrup count and sets the prismoid volume, but it gets no formwork.
                    Dim rXData5 As ResultBuffer = Obj.GetXDataForApplication(XData_App5)

                    If Not (rXData5 Is Nothing) Then

                        Dim rXDataEnum As ResultBufferEnumerator = rXData5.GetEnumerator()
                        While rXDataEnum.MoveNext()
                            Dim rp As TypedValue = rXDataEnum.Current

                            Select Case rp.TypeCode
                                Case 1010
                                Case 1070, 1040
                                    HCM = CType(rp.Value, Decimal)
                                Case Else
                            End Select
                        End While

                    End If

                    ' Hcom is used in the column formwork and column concrete lines, and it also
                    ' adds to the column bar length and stirrup count.
                    Dim rXData6 As ResultBuffer = Obj.GetXDataForApplication(XData_App6)

                    If Not (rXData6 Is Nothing) Then

                        Dim rXDataEnum As ResultBufferEnumerator = rXData6.GetEnumerator()
                        While rXDataEnum.MoveNext()
                            Dim rp As TypedValue = rXDataEnum.Current

                            Select Case rp.TypeCode
                                Case 1010
                                Case 1070, 1040
                                    Hcom = CType(rp.Value, Decimal)
                                Case Else
                            End Select
                        End While

                    End If

                    ' Hg takes part in the group match like every other parameter.
                    Dim rXData7 As ResultBuffer = Obj.GetXDataForApplication(XData_App7)

                    If Not (rXData7 Is Nothing) Then

                        Dim rXDataEnum As ResultBufferEnumerator = rXData7.GetEnumerator()
                        While rXDataEnum.MoveNext()
                            Dim rp As TypedValue = rXDataEnum.Current

                            Select Case rp.TypeCode
                                Case 1010
                                Case 1070, 1040
                                    Hg = CType(rp.Value, Decimal)
                                Case Else
                            End Select
                        End While

                    End If

                    ' Xcot and Ycot, read here and next, give the column section. They size the
                    ' stirrup, the column formwork and concrete, and, with 0.1 m added, the top
                    ' face of the prismoid.
                    Dim rXData8 As ResultBuffer = Obj.GetXDataForApplication(XData_App8)

                    If Not (rXData8 Is Nothing) Then

                        Dim rXDataEnum As ResultBufferEnumerator = rXData8.GetEnumerator()
                        While rXDataEnum.MoveNext()
                            Dim rp As TypedValue = rXDataEnum.Current

                            Select Case rp.TypeCode
                                Case 1010
                                Case 1070, 1040
                                    Xcot = CType(rp.Value, Decimal)
                                Case Else
                            End Select
                        End While

                    End If

                    Dim rXData9 As ResultBuffer = Obj.GetXDataForApplication(XData_App9)

                    If Not (rXData9 Is Nothing) Then

                        Dim rXDataEnum As ResultBufferEnumerator = rXData9.GetEnumerator()
                        While rXDataEnum.MoveNext()
                            Dim rp As TypedValue = rXDataEnum.Current

                            Select Case rp.TypeCode
                                Case 1010
                                Case 1070, 1040
                                    Ycot = CType(rp.Value, Decimal)
                                Case Else
                            End Select
                        End While

                    End If

                    Dim rXData10 As ResultBuffer = Obj.GetXDataForApplication(XData_App10)

                    If Not (rXData10 Is Nothing) Then

                        Dim rXDataEnum As ResultBufferEnumerator = rXData10.GetEnumerator()
                        While rXDataEnum.MoveNext()
                            Dim rp As TypedValue = rXDataEnum.Current

                            Select Case rp.TypeCode
                                Case 1010
                                Case 1070, 1040
                                    X1 = CType(rp.Value, Decimal)
                                Case Else
                            End Select
                        End While

                    End If

                    Dim rXData11 As ResultBuffer = Obj.GetXDataForApplication(XData_App11)

                    If Not (rXData11 Is Nothing) Then

                        Dim rXDataEnum As ResultBufferEnumerator = rXData11.GetEnumerator()
                        While rXDataEnum.MoveNext()
                            Dim rp As TypedValue = rXDataEnum.Current

                            Select Case rp.TypeCode
                                Case 1010
                                Case 1070, 1040
                                    Y1 = CType(rp.Value, Decimal)
                                Case Else
                            End Select
                        End While

                    End If

                    ' FaX is the diameter of the X-direction bars and is the value squared in
                    ' their weight.
                    Dim rXData12 As ResultBuffer = Obj.GetXDataForApplication(XData_App12)

                    If Not (rXData12 Is Nothing) Then

                        Dim rXDataEnum As ResultBufferEnumerator = rXData12.GetEnumerator()
                        While rXDataEnum.MoveNext()
                            Dim rp As TypedValue = rXDataEnum.Current

                            Select Case rp.TypeCode
                                Case 1010
                                Case 1070, 1040
                                    FaX = CType(rp.Value, Decimal)
                                Case Else
                            End Select
                        End While

                    End If

                    ' FaY is the spacing of the X-direction bars, and Ly is divided by it to get
                    ' their count.
                    Dim rXData13 As ResultBuffer = Obj.GetXDataForApplication(XData_App13)

                    If Not (rXData13 Is Nothing) Then

                        Dim rXDataEnum As ResultBufferEnumerator = rXData13.GetEnumerator()
                        While rXDataEnum.MoveNext()
                            Dim rp As TypedValue = rXDataEnum.Current

                            Select Case rp.TypeCode
                                Case 1010
                                Case 1070, 1040
                                    FaY = CType(rp.Value, Decimal)
                                Case Else
                            End Select
                        End While

                    End If

                    ' A_Fa_X is the Y-direction bar diameter, and A_Fa_Y, read next, is their
                    ' spacing, which divides Lx.
                    Dim rXData14 As ResultBuffer = Obj.GetXDataForApplication(XData_App14)

                    If Not (rXData14 Is Nothing) Then

                        Dim rXDataEnum As ResultBufferEnumerator = rXData14.GetEnumerator()
                        While rXDataEnum.MoveNext()
                            Dim rp As TypedValue = rXDataEnum.Current

                            Select Case rp.TypeCode
                                Case 1010
                                Case 1070, 1040
                                    A_Fa_X = CType(rp.Value, Decimal)
                                Case Else
                            End Select
                        End While

                    End If

                    Dim rXData15 As ResultBuffer = Obj.GetXDataForApplication(XData_App15)

                    If Not (rXData15 Is Nothing) Then

                        Dim rXDataEnum As ResultBufferEnumerator = rXData15.GetEnumerator()
                        While rXDataEnum.MoveNext()
                            Dim rp As TypedValue = rXDataEnum.Current

                            Select Case rp.TypeCode
                                Case 1010
                                Case 1070, 1040
                                    A_Fa_Y = CType(rp.Value, Decimal)
                                Case Else
                            End Select
                        End While

                    End If

                    ' SL_FA_X_CC and SL_FA_Y_CC, read here and next, are added together to give
                    ' the column bar count per footing.
                    Dim rXData16 As ResultBuffer = Obj.GetXDataForApplication(XData_App16)

                    If Not (rXData16 Is Nothing) Then

                        Dim rXDataEnum As ResultBufferEnumerator = rXData16.GetEnumerator()
                        While rXDataEnum.MoveNext()
                            Dim rp As TypedValue = rXDataEnum.Current

                            Select Case rp.TypeCode
                                Case 1010
                                Case 1070, 1040
                                    SL_FA_X_CC = CType(rp.Value, Decimal)
                                Case Else
                            End Select
                        End While

                    End If

                    Dim rXData17 As ResultBuffer = Obj.GetXDataForApplication(XData_App17)

                    If Not (rXData17 Is Nothing) Then

                        Dim rXDataEnum As ResultBufferEnumerator = rXData17.GetEnumerator()
                        While rXDataEnum.MoveNext()
                            Dim rp As TypedValue = rXDataEnum.Current

                            Select Case rp.TypeCode
                                Case 1010
                                Case 1070, 1040
                                    SL_FA_Y_CC = CType(rp.Value, Decimal)
                                Case Else
                            End Select
                        End While

                    End If

                    ' FA_CC is the column bar diameter. It also multiplies Neo_thep_MD, so the
                    ' anchorage length is a number of bar diameters.
                    Dim rXData18 As ResultBuffer = Obj.GetXDataForApplication(XData_App18)

                    If Not (rXData18 Is Nothing) Then

                        Dim rXDataEnum As ResultBufferEnumerator = rXData18.GetEnumerator()
                        While rXDataEnum.MoveNext()
                            Dim rp As TypedValue = rXDataEnum.Current

                            Select Case rp.TypeCode
                                Case 1010
                                Case 1070, 1040
                                    FA_CC = CType(rp.Value, Decimal)
                                Case Else
                            End Select
                        End While

                    End If

                    ' FA_DAI_CC is the stirrup diameter, and A_FA_DAI_CC, read next, is the
                    ' stirrup spacing that divides the column height.
                    Dim rXData19 As ResultBuffer = Obj.GetXDataForApplication(XData_App19)

                    If Not (rXData19 Is Nothing) Then

                        Dim rXDataEnum As ResultBufferEnumerator = rXData19.GetEnumerator()
                        While rXDataEnum.MoveNext()
                            Dim rp As TypedValue = rXDataEnum.Current

                            Select Case rp.TypeCode
                                Case 1010
                                Case 1070, 1040
                                    FA_DAI_CC = CType(rp.Value, Decimal)
                                Case Else
                            End Select
                        End While

                    End If

                    Dim rXData20 As ResultBuffer = Obj.GetXDataForApplication(XData_App20)

                    If Not (rXData20 Is Nothing) Then

                        Dim rXDataEnum As ResultBufferEnumerator = rXData20.GetEnumerator()
                        While rXDataEnum.MoveNext()
                            Dim rp As TypedValue = rXDataEnum.Current

                            Select Case rp.TypeCode
                                Case 1010
                                Case 1070, 1040
                                    A_FA_DAI_CC = CType(rp.Value, Decimal)
                                Case Else
                            End Select
                        End While

                    End If

                    ' cc records whether the scan below found a matching group, and it is reset
                    ' for each line.
                    Dim cc As Boolean = False

                    ' A footing joins an existing group only when all 22 parameters match exactly.
                    ' Position is not compared, so identical footings anywhere in the drawing are
                    ' counted together. Groups are looked up by a linear scan, so the cost grows
                    ' with the number of distinct groups.
                    For i As Decimal = 0 To Thong_Ke_Num
                        ' The 22 equality tests are joined with And, not AndAlso, so every test is
                        ' evaluated for each slot. Decimal equality is exact, so 1500 and 1500.0
                        ' match, while 1500 and 1500.01 form two groups.
                        If Lx = Thong_Ke_List(i).Lx And Ly = Thong_Ke_List(i).Ly And Xcc = Thong_Ke_List(i).Xcc And Ycc = Thong_Ke_List(i).Ycc _
                                     And BTL = Thong_Ke_List(i).BTL And HDM = Thong_Ke_List(i).HDM And HCM = Thong_Ke_List(i).HCM _
                                     And Hcom = Thong_Ke_List(i).Hcom And Hg = Thong_Ke_List(i).Hg And Xcot = Thong_Ke_List(i).Xcot _
                                     And Ycot = Thong_Ke_List(i).Ycot And X1 = Thong_Ke_List(i).X1 And Y1 = Thong_Ke_List(i).Y1 _
                                     And FaX = Thong_Ke_List(i).FaX And FaY = Thong_Ke_List(i).FaY And A_Fa_X = Thong_Ke_List(i).A_Fa_X _
                                     And A_Fa_Y = Thong_Ke_List(i).A_Fa_Y And SL_FA_X_CC = Thong_Ke_List(i).SL_FA_X_CC _
                                     And SL_FA_Y_CC = Thong_Ke_List(i).SL_FA_Y_CC And FA_CC = Thong_Ke_List(i).FA_CC _
                                     And FA_DAI_CC = Thong_Ke_List(i).FA_DAI_CC And A_FA_DAI_CC = Thong_Ke_List(i).A_FA_DAI_CC Then
                            Thong_Ke_List(i).SoLuong = Thong_Ke_List(i).SoLuong + 1
                            cc = True
                            ' A slot is added only when no slot matches, so no two slots from
                            ' index 1 up hold the same parameters, and stopping at the first match
                            ' loses nothing.
                            Exit For
                        End If
                    Next

                    ' A new group takes its parameters and the start point of the first matching
                    ' line. Later members only raise SoLuong.
                    If cc = False Then
                        ' Thong_Ke_Num is raised before the slot is written, which keeps the
                        ' groups at indexes 1 to Thong_Ke_Num, the range the second pass reads.
                        Thong_Ke_Num = Thong_Ke_Num + 1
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
                        ' The Double start point is stored in the group's Decimal fields.
                        Thong_Ke_List(Thong_Ke_Num).P1X = pStart.X
                        Thong_Ke_List(Thong_Ke_Num).P1Y = pStart.Y
                        ' A new group counts its own first footing, and later matches add the
                        ' rest.
                        Thong_Ke_List(Thong_Ke_Num).SoLuong = 1
                    End If

                End If

            Next

        End Using

        ' pt is the base point for every table placed below.
        ChonDiemChen(Autodesk.AutoCAD.Geometry.Point3d.Origin, pt, "Chọn điểm đặt")

        ' With no groups no table is drawn, although the base-point prompt has already been shown.
        If Thong_Ke_Num > 0 Then
            ' i starts at 1, the first stored slot, and also serves as the group number in the
            ' label and as the factor for the table's X offset.
            For i As Decimal = 1 To Thong_Ke_Num

                ' The With block copies each field into a local of the same name, so the formulas
                ' read like those of the first pass. The locals are created anew for each group.
                With Thong_Ke_List(i)

                    Dim Lx As Decimal = .Lx
                    Dim Ly As Decimal = .Ly
                    Dim Xcc As Decimal = .Xcc
                    Dim Ycc As Decimal = .Ycc
                    Dim BTL As Decimal = .BTL
                    Dim HDM As Decimal = .HDM
                    Dim HCM As Decimal = .HCM
                    Dim Hcom As Decimal = .Hcom
                    Dim Hg As Decimal = .Hg
                    Dim Xcot As Decimal = .Xcot
                    Dim Ycot As Decimal = .Ycot
                    Dim X1 As Decimal = .X1
                    Dim Y1 As Decimal = .Y1
                    Dim FaX As Decimal = .FaX
                    Dim FaY As Decimal = .FaY
                    Dim A_Fa_X As Decimal = .A_Fa_X
                    Dim A_Fa_Y As Decimal = .A_Fa_Y
                    Dim SL_FA_X_CC As Decimal = .SL_FA_X_CC
                    Dim SL_FA_Y_CC As Decimal = .SL_FA_Y_CC
                    Dim FA_CC As Decimal = .FA_CC
                    Dim FA_DAI_CC As Decimal = .FA_DAI_CC
                    Dim A_FA_DAI_CC As Decimal = .A_FA_DAI_CC
                    Dim SoLuong As Decimal = .SoLuong
                    Dim P1X As Decimal = .P1X
                    Dim P1Y As Decimal = .P1Y

                    On Error Resume Next
                    ' The registry values are read again for every group. A missing value returns
                    ' Nothing, which converts to 0, so the anchorage, starter length or cover then
                    ' drops out of the formulas.
                    Dim Neo_thep_MD As Decimal = CType(My.Computer.Registry.GetValue(mangkey, "Neo_thep_MD", Nothing), Decimal)
                    ' thep_chan_Cot_MD is added once to each column bar. baove_thep_MD is
                    ' subtracted twice from each mat bar and each stirrup side, and once from the
                    ' column bar height.
                    Dim thep_chan_Cot_MD As Decimal = CType(My.Computer.Registry.GetValue(mangkey, "thep_chan_Cot_MD", Nothing), Decimal)
                    Dim baove_thep_MD As Decimal = CType(My.Computer.Registry.GetValue(mangkey, "baove_thep_MD", Nothing), Decimal)

                    ' Tables are laid out along X, 2500 units apart. For example, group 3 starts
                    ' at pt.X + 5000.
                    Dim _Delta_X As Decimal = (i - 1) * 2500

                    ' Bar weight is total length times this factor times the bar diameter squared.
                    ' For example, 1000 mm of bar with diameter 12 gives 1000 × 0.0000061654 × 144
                    ' ≈ 0.89.
                    Dim HS_TL_Thep As Decimal = 0.00000616537558266997D

                    ' Thep phuong X
                    Dim Dai_Thep_X As Decimal = Lx - 2 * baove_thep_MD
                    Dim D_Thep_X As Decimal = FaX
                    ' One X bar spans the footing length less the cover at both ends. For example,
                    ' Lx 1500 with cover 50 gives 1400.
                    Dim Dai_1_Thanh_X As Decimal = Lx - 2 * baove_thep_MD
                    ' X-direction bars use FaX as their diameter and FaY as their spacing, so the
                    ' count comes from Ly. For example, Ly 1800 and FaY 200 give 9 bars.
                    ' Math.Round on Decimal rounds half to even, so 2.5 gives 2 and 3.5 gives 4.
                    Dim SL_Thanh_X As Decimal = Math.Round(Ly / FaY, 0)
                    ' Counts scale with the group size SoLuong. If FaY is 0, the division throws,
                    ' Resume Next skips that line, and SL_Thanh_X stays 0, so the X bars add no
                    ' weight.
                    Dim Tong_SL_X As Decimal = SL_Thanh_X * SoLuong
                    ' The total length is the per-bar length times every bar in the group, in the
                    ' same units as the XData sizes.
                    Dim Tong_Dai_X As Decimal = Dai_1_Thanh_X * Tong_SL_X
                    ' Diameters are squared with ^, which yields a Double, and the weight is then
                    ' rounded to 0.01.
                    Dim KL_Thep_X As Decimal = Math.Round(Tong_Dai_X * HS_TL_Thep * FaX ^ 2, 2)

                    ' Thep phuong Y
                    Dim Dai_Thep_Y As Decimal = Ly - 2 * baove_thep_MD
                    Dim D_Thep_Y As Decimal = A_Fa_X
                    ' One Y bar is Ly less two covers. For example, 1800 − 100 = 1700.
                    Dim Dai_1_Thanh_Y As Decimal = Ly - 2 * baove_thep_MD
                    ' Y-direction bars use A_Fa_X as their diameter and A_Fa_Y as their spacing,
                    ' so the count comes from Lx.
                    Dim SL_Thanh_Y As Decimal = Math.Round(Lx / A_Fa_Y, 0)
                    ' For example, Lx 1500 with A_Fa_Y 200 gives 7.5, which rounds half to even to
                    ' 8 bars per footing.
                    Dim Tong_SL_Y As Decimal = SL_Thanh_Y * SoLuong
                    Dim Tong_Dai_Y As Decimal = Dai_1_Thanh_Y * Tong_SL_Y
                    ' Continuing the example, 2 footings give 16 bars and 27200 of length. With
                    ' A_Fa_X 12, the weight is 27200 × 0.0000061654 × 144 ≈ 24.15.
                    Dim KL_Thep_Y As Decimal = Math.Round(Tong_Dai_Y * HS_TL_Thep * A_Fa_X ^ 2, 2)

                    ' Thep cot
                    Dim Dai_Doc_Cot As Decimal = HDM + HCM + Hcom + Neo_thep_MD * FA_CC - baove_thep_MD
                    Dim D_Thep_Cot As Decimal = FA_CC
                    ' The column bar runs through HDM, HCM and Hcom, plus an anchorage of
                    ' Neo_thep_MD bar diameters, less one cover, plus the starter length. For
                    ' example, 300 + 300 + 400 + 30 × 16 − 50 = 1430, and a starter of 200 makes
                    ' 1630.
                    Dim Dai_1_Thanh_Cot As Decimal = Dai_Doc_Cot + thep_chan_Cot_MD
                    ' Each footing's column gets the X-side and Y-side bar counts added together.
                    ' For example, 4 + 4 gives 8 bars.
                    Dim SL_Thanh_Cot As Decimal = SL_FA_X_CC + SL_FA_Y_CC
                    Dim Tong_SL_Cot As Decimal = SL_Thanh_Cot * SoLuong
                    Dim Tong_Dai_Cot As Decimal = Dai_1_Thanh_Cot * Tong_SL_Cot
                    Dim KL_Thep_Cot As Decimal = Math.Round(Tong_Dai_Cot * HS_TL_Thep * FA_CC ^ 2, 2)

                    ' Thep dai
                    Dim Canh_1_Dai As Decimal = Ycot - 2 * baove_thep_MD
                    ' Canh_2_Dai is the column's X size less two covers, and with Canh_1_Dai from
                    ' Ycot it forms the stirrup rectangle.
                    Dim Canh_2_Dai As Decimal = Xcot - 2 * baove_thep_MD
                    Dim Moc_Dai As Decimal = 60
                    Dim D_Thep_Dai As Decimal = FA_DAI_CC
                    ' The length is the stirrup perimeter plus 120. For example, with a 300 × 400
                    ' column and 25 cover, (350 + 250) × 2 + 120 = 1320.
                    Dim Dai_1_Thanh_Dai As Decimal = (Canh_1_Dai + Canh_2_Dai) * 2 + 120
                    ' The stirrup count is the height less 150, divided by the spacing, rounded
                    ' half to even, plus one. For example, (1000 − 150) / 200 = 4.25 rounds to 4,
                    ' giving 5 stirrups.
                    Dim SL_Thanh_Dai As Decimal = Math.Round((HDM + HCM + Hcom - 150) / A_FA_DAI_CC, 0) + 1
                    ' Stirrups per footing times SoLuong give the group total. A spacing of 0
                    ' makes the count line throw, so SL_Thanh_Dai stays 0 under Resume Next and
                    ' the stirrups add no weight.
                    Dim Tong_SL_Dai As Decimal = SL_Thanh_Dai * SoLuong
                    Dim Tong_Dai_Dai As Decimal = Dai_1_Thanh_Dai * Tong_SL_Dai
                    Dim KL_Thep_Dai As Decimal = Math.Round(Tong_Dai_Dai * HS_TL_Thep * FA_DAI_CC ^ 2, 2)

                    ' Each of the four weights is already rounded to 0.01, so this sum has at most
                    ' two decimals and is the figure reported in the reinforcement line.
                    Dim Tong_KL_Thep As Decimal = KL_Thep_X + KL_Thep_Y + KL_Thep_Cot + KL_Thep_Dai

                    ' The label numbers groups in the order they were first found in the
                    ' selection.
                    Dim STR0 As String = "MÓNG MĐ" & i

                    ' Be tong lot
                    Dim STR1 As String = SoLuong & "*" & (Lx + 2 * BTL) / 1000 & "*" & (Ly + 2 * BTL) / 1000 & "*" & BTL / 1000 & " = " & Math.Round(SoLuong * (Lx + 2 * BTL) / 1000 * (Ly + 2 * BTL) / 1000 * BTL / 1000, 3)
                    ' The lean concrete pad extends BTL beyond the footing on every side and is
                    ' BTL thick. Millimetres are converted to metres. For example, 2 footings with
                    ' Lx 1500, Ly 1800 and BTL 100 give 2 × 1.7 × 2.0 × 0.1 = 0.68 m³.
                    Dim _KL_1 As Decimal = Math.Round(SoLuong * ((Lx + 2 * BTL) / 1000 * (Ly + 2 * BTL) / 1000 * BTL / 1000), 3)

                    ' Van khuon
                    Dim STR2 As String = SoLuong & "*" & 2 & "*(" & Lx / 1000 & "+" & Ly / 1000 & ")*" & HDM / 1000 & " = " & Math.Round(SoLuong * 2 * (Lx / 1000 + Ly / 1000) * HDM / 1000, 3)
                    ' STR3 is the column formwork over Hcom. For example, 2 footings with a 300 ×
                    ' 400 column and Hcom 400 print 2*2*(0.3+0.4)*0.4 = 1.12. With Lx 1500, Ly
                    ' 1800 and HDM 300, STR2 gives 3.96, so _KL_2 is 5.08. Joining Decimals with &
                    ' formats them with the current culture, so the decimal separator in the table
                    ' follows the Windows settings.
                    Dim STR3 As String = SoLuong & "*" & 2 & "*(" & Xcot / 1000 & "+" & Ycot / 1000 & ")*" & Hcom / 1000 & " = " & Math.Round(SoLuong * 2 * (Xcot / 1000 + Ycot / 1000) * Hcom / 1000, 3)
                    ' The total must stay the sum of the STR2 and STR3 expressions. Formwork
                    ' covers the footing perimeter over HDM and the column perimeter over Hcom,
                    ' while the sloped HCM part gets none.
                    Dim _KL_2 As Decimal = Math.Round(SoLuong * (2 * (Lx / 1000 + Ly / 1000) * HDM / 1000 + 2 * (Xcot / 1000 + Ycot / 1000) * Hcom / 1000), 3)

                    ' Cot thep
                    Dim STR4 As String = Math.Round(Tong_KL_Thep, 3) & " = " & Math.Round(Tong_KL_Thep, 3)
                    ' _KL_3 is the same rounded total that STR4 prints on both sides of its equals
                    ' sign. Because Tong_KL_Thep has at most two decimals, rounding to three
                    ' leaves it unchanged.
                    Dim _KL_3 As Decimal = Math.Round(Tong_KL_Thep, 3)

                    ' Be tong
                    Dim STR5 As String = SoLuong & "*" & Lx / 1000 & "*" & Ly / 1000 & "*" & HDM / 1000 & " = " & Math.Round(SoLuong * Lx / 1000 * Ly / 1000 * HDM / 1000, 3)
                    ' This is the prismoidal volume of the sloped part: h/6 × (bottom area +
                    ' (a1+a2)(b1+b2) + top area). The top face is the column section plus 0.1 m in
                    ' each direction. Because & binds looser than +, each sum is printed as one
                    ' number. For example, HCM 300, a 1.5 × 1.8 base and a 300 × 400 column give
                    ' 0.05 × (2.7 + 1.9 × 2.3 + 0.4 × 0.5) = 0.3635 per footing.
                    Dim STR6 As String = SoLuong & "*(" & HCM / 1000 & "/" & 6 & ")*(" & Lx / 1000 & "*" & Ly / 1000 & "+(" & Lx / 1000 & "+" & Xcot / 1000 + 0.1 & ")*(" & Ly / 1000 & "+" & Ycot / 1000 + 0.1 & ")+" & Xcot / 1000 + 0.1 & "*" & Ycot / 1000 + 0.1 & ") = " & Math.Round(SoLuong * (HCM / 1000 / 6) * (Lx / 1000 * Ly / 1000 + (Lx / 1000 + (Xcot / 1000 + 0.1)) * (Ly / 1000 + (Ycot / 1000 + 0.1)) + (Xcot / 1000 + 0.1) * (Ycot / 1000 + 0.1)), 3)
                    ' STR7 is the column concrete above the sloped part. For example, 2 × 0.3 ×
                    ' 0.4 × 0.4 = 0.096. The call after the total passes each group's strings and
                    ' totals in table order: the pad line and its total, two formwork lines and
                    ' their total, the steel line and its total, then three concrete lines and
                    ' their total. The base point is shifted along X by _Delta_X.
                    Dim STR7 As String = SoLuong & "*" & Xcot / 1000 & "*" & Ycot / 1000 & "*" & Hcom / 1000 & " = " & Math.Round(SoLuong * Xcot / 1000 * Ycot / 1000 * Hcom / 1000, 3)
                    ' The total must stay the sum of the STR5, STR6 and STR7 expressions. Each
                    ' string is rounded separately, so the printed lines can differ from this
                    ' total by about 0.001.
                    Dim _KL_4 As Decimal = Math.Round(SoLuong * (Lx / 1000 * Ly / 1000 * HDM / 1000 + Xcot / 1000 * Ycot / 1000 * Hcom / 1000 + HCM / 1000 / 6 * (Lx / 1000 * Ly / 1000 + (Lx / 1000 + (Xcot / 1000 + 0.1)) * (Ly / 1000 + (Ycot / 1000 + 0.1)) + (Xcot / 1000 + 0.1) * (Ycot / 1000 + 0.1))), 3)

                    ' The X offset is converted to Double because drawing coordinates are Double.
                    xuat_tien_luong_ra_cad.EX_DT_MDON(pt.X + Convert.ToDouble(_Delta_X), pt.Y, 3, STR0, STR1, _KL_1, STR2, STR3, _KL_2, _
                     STR4, _KL_3, STR5, STR6, STR7, _KL_4)
                End With
            Next

        End If


    End Sub

#End Region


End Class
