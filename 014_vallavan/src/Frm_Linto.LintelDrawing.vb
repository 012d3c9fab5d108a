Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports acApp = Autodesk.AutoCAD.ApplicationServices.Core.Application
Partial Public Class Frm_Linto
    Inherits System.Windows.Forms.Form

    Private Sub Frm_Linto_FormClosed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.FormClosed
        RegistryHelper_lanhto.SaveAllSettings("sxCAD\melronia", Me)

    End Sub

    Private Sub Frm_Linto_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' If loading the saved settings fails, the form still opens with its designer values, and
        ' the graphics setup still runs.
        On Error GoTo L0
        RegistryHelper_lanhto.LoadAllSettings("sxCAD\melronia", Me)
L0:
        Khoi_Tao_Moi_Truong_Do_Hoa()
    End Sub



    <Autodesk.AutoCAD.Runtime.CommandMethod("LTO_SXCAD")> _
   Public Sub Ve_Lanhto()
        ' Each run opens another modeless dialog, so several can be open at once.
        Dim a As New Frm_Linto
        a.Show()
    End Sub
    Private Sub btnVe_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnVe.Click
        ' The form is modeless, so the document must be locked before the drawing is changed.
        Using EDs.DOC.LockDocument
            Khoi_Tao_Moi_Truong_Do_Hoa()
            ' Settings are saved before point picking, so they persist even if the picks are
            ' cancelled.
            RegistryHelper_lanhto.SaveAllSettings("sxCAD\melronia", Me)

            ' The dialog is hidden so the user can pick on the drawing.
            Me.Hide()
            VE_GHI_Xdata()

            Dim ed As Autodesk.AutoCAD.EditorInput.Editor
            ed = acApp.DocumentManager.MdiActiveDocument.Editor
            With ed

                .WriteMessage(ControlChars.Lf & "Cảm ơn bạn đã sử dụng sxCAD!")

            End With
            SetLayerColor_SETUP()
        End Using
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Using EDs.DOC.LockDocument
            Dim Ac_Main As New Active_main
            Dim Check As Boolean

            Check = Ac_Main.Kiem_Tra_Ban_Quyen99()

            If Check = True Then
                Me.Hide()
                Dim doc As Document = acApp.DocumentManager.MdiActiveDocument
                'Gán câu lệnh thực hiện.
                doc.SendStringToExecute("THONGKELANHTO_SXCAD ", True, False, False)
                Dim ed As Autodesk.AutoCAD.EditorInput.Editor
                ed = acApp.DocumentManager.MdiActiveDocument.Editor
                With ed

                    .WriteMessage(ControlChars.Lf & "Cảm ơn bạn đã sử dụng sxCAD!")

                End With
                ' Closing raises FormClosed, which saves the settings.
                Me.Close()
            Else
                Dim Active As New Active_main
                Application.ShowModalDialog(Active)
            End If
        End Using
    End Sub
    <Autodesk.AutoCAD.Runtime.CommandMethod("VELANHTO_SXCAD")> _
    Public Sub VE_GHI_Xdata()
        Dim Ngamtuong, B1, B2, H1, H2, CDO, Sl1, Fi1, Fi2, A2, Fi3, A3, Fi4, A4 As Double

        ' Val reads only the leading number and always takes "." as the decimal point. Empty or
        ' non-numeric text gives 0.
        Ngamtuong = Val(txtNgamTuong.Text)
        B1 = Val(txtB1.Text)
        B2 = Val(txtB2.Text)
        H1 = Val(txtH1.Text)
        H2 = Val(txtH2.Text)
        CDO = Val(txtCDO.Text)
        Sl1 = Val(txtSL1.Text)
        Fi1 = Val(txtFi1.Text)
        Fi2 = Val(txtFi2.Text)
        A2 = Val(txtA2.Text)
        Fi3 = Val(txtFi3.Text)
        A3 = Val(txtA3.Text)
        Fi4 = Val(txtFi4.Text)
        A4 = Val(txtA4.Text)


        Dim Loai_LT As Double

        ' The first checked button wins. If none is checked, Loai_LT stays 0: the weight then
        ' follows the non-type-3 branch, and the first polyline keeps its default colour.
        Select Case True
            Case Ra_melronia.Checked
                Loai_LT = 1
            Case Ra_melronia_dung.Checked
                Loai_LT = 2
            Case Ra_o_vang.Checked
                Loai_LT = 3
        End Select

        Khoi_Tao_Moi_Truong_Do_Hoa_LT()
        Dim Ptdau, Ptcuoi As Point3d
        Ptdau = New Point3d()
        Ptcuoi = New Point3d()
        Ptdau = Get_Point_LT("Chọn điểm thứ nhất")
        ' A set SYS_GET_OUT_LT after picking means nothing is drawn.
        If SYS_GET_OUT_LT = True Then Exit Sub
        Ptcuoi = Get_Point_LT_with_RLine(Ptdau, ControlChars.Lf & "Chọn điểm thứ hai")
        If SYS_GET_OUT_LT = True Then Exit Sub

        Draw_LanhTo_LT2(Ptdau, Ptcuoi, Ngamtuong, B1, B2, H1, H2, CDO, Sl1, Fi1, Fi2, A2, Fi3, A3, Fi4, A4, Loai_LT)
    End Sub

    Public Sub Draw_LanhTo_LT2(ByVal P1 As Point3d, ByVal P2 As Point3d, ByVal NgamTuong As Double, ByVal b1 As Double, ByVal b2 As Double, ByVal h1 As Double, ByVal h2 As Double, ByVal CDo As Double, ByVal Sl1 As Double, ByVal Fi11 As Double, ByVal Fi2 As Double, ByVal A2 As Double, ByVal Fi3 As Double, ByVal A3 As Double, ByVal Fi4 As Double, ByVal A4 As Double, ByVal Loai_LT As Double)
        Dim Ltuong, LTo_Full As Double
        Ltuong = CDbl(Return_Khoang_Cach_LT(CDec(P1.X), CDec(P1.Y), CDec(P2.X), CDec(P2.Y)))
        ' LTo_Full is the drawn length: the span plus one embedment at each end.
        LTo_Full = Ltuong + 2 * NgamTuong


        Dim LTopLine As Double
        LTopLine = Ltuong

        Dim AddLength As Double
        AddLength = NgamTuong
        'Lay toa do dau diem va goc quay
        Dim X1, Y1, X2, Y2, goc As Double
        X1 = P1.X
        Y1 = P1.Y

        X2 = P2.X
        Y2 = P2.Y
        ' Atan2 covers every direction, including vertical picks. If both points coincide it
        ' returns 0, so the ends are pushed along +X.
        goc = Math.Atan2(Y2 - Y1, X2 - X1)
        'Tinh toan toa do diem dau diem cuoi cua region
        'Diem dau
        X1 = X1 - AddLength * Math.Cos(goc)
        Y1 = Y1 - AddLength * Math.Sin(goc)
        'Diem cuoi
        X2 = X2 + AddLength * Math.Cos(goc)
        Y2 = Y2 + AddLength * Math.Sin(goc)
        Dim PArray As New ArrayList()

        PArray.Add(New Point2d(X1, Y1))
        PArray.Add(New Point2d(X2, Y2))
        ' Two polylines are created over the same two points. This one goes to model space, with
        ' every input stored as xdata. The second goes to the current space, which can be paper
        ' space, and carries the weight.
        Using outerTrans As Transaction = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction()
            Add_PLine_LT_with_XData_LT(PArray, "LA.KHAC", CDec(LTo_Full), CDec(NgamTuong), CDec(b1), CDec(b2), CDec(h1), CDec(h2), CDec(CDo), CDec(Sl1), CDec(Fi11), CDec(Fi2), CDec(A2), CDec(Fi3), CDec(A3), CDec(Fi4), CDec(A4), CDec(Loai_LT))

            Dim hOffset As Double
            hOffset = 0
            ' LTopLine excludes the embedment, because Add_PL_Xdata_LTOV adds 2 × NgamTuong itself.
            Add_PL_Xdata_LTOV(PArray, LTopLine, NgamTuong, b1, b2, h1, h2, CDo, Sl1, Fi11, Fi2, A2, Fi3, A3, Fi4, A4, Loai_LT)
            outerTrans.Commit()
        End Using
    End Sub

    Public Sub Add_PL_Xdata_LTOV(ByVal pArray As ArrayList, ByVal Ltuong As Double, ByVal NgamTuong As Double, ByVal b1 As Double, ByVal b2 As Double, ByVal h1 As Double, ByVal h2 As Double, ByVal CDo As Double, ByVal Sl1 As Double, ByVal Fi11 As Double, ByVal Fi2 As Double, ByVal A2 As Double, ByVal Fi3 As Double, ByVal A3 As Double, ByVal Fi4 As Double, ByVal A4 As Double, ByVal Loai_LT As Double)
        Dim PlOT As New Polyline()
        If PlOT Is Nothing Then
            Return
        End If
        Dim db As Database = HostApplicationServices.WorkingDatabase
        ' If anything throws before Commit, disposing the transaction aborts it and no polyline is
        ' added.
        Using trans As Transaction = db.TransactionManager.StartTransaction()
            ' ObjectId of the owner BlockTableRecord
            Dim ownerId As ObjectId
            ' This is whichever space is active, model or paper.
            ownerId = db.CurrentSpaceId

            Dim btr As BlockTableRecord = TryCast(trans.GetObject(ownerId, OpenMode.ForWrite), BlockTableRecord)
            'Add Polyline with array
            For i As Integer = 0 To pArray.Count - 1 Step 1
                Dim pt As Point2d = CType(pArray(i), Point2d)
                PlOT.AddVertexAt(i, pt, 0, 0, 0)
            Next
            ' The layer must already exist in the drawing, or setting it throws.
            PlOT.Layer = "LA.KHAC"
            PlOT.ColorIndex = 252
            Dim m, D3 As Decimal
            '            Tinh toan trong luong
            m = 1
            D3 = 0.00000616537558266997D
            Dim Section_A, Section_L, Coordinates_Q, Number_Rebar, NetRebar_Q As Decimal
            Dim Bar_Len As Decimal
            Dim Bar_Weight_T1, Bar_Weight_T21, Lf, Bar_Weight_T2 As Decimal
            Dim Bar_Weight_T41, Bar_Weight_T4 As Decimal
            Dim Tong_so_trong_luong As Double


            ' Only type 3 adds the leg bars (T2) and the cross bars (T4). The Else branch repeats
            ' the main-bar and stirrup code, so a change to either copy has to be made in both.
            If Loai_LT = 3 Then
                '''thanh chu U 
                Section_A = CDec(Ltuong + 2 * NgamTuong - 50)
                Section_L = CDec(Fi11)
                Lf = Section_A
                Number_Rebar = CDec(Sl1)
                NetRebar_Q = Number_Rebar * m
                Coordinates_Q = Lf * NetRebar_Q
                ' Weight = round(length × D3 × diameter², 3). With Ltuong 1000, NgamTuong 200, Sl1
                ' 2 and Fi11 12: Section_A = 1350, Coordinates_Q = 2700, and 2700 × D3 × 144
                ' rounds to 2.397.
                Bar_Weight_T1 = CDec(Math.Round(CDbl((Coordinates_Q * D3)) * System.Math.Pow(Section_L, 2), 3))

                ' Only 2, 3, 4, 6 and 8 bars give a stirrup weight. Any other Sl1 leaves
                ' Bar_Weight_T21 at its Decimal default of 0, so the total counts the main bars
                ' only.
                If Sl1 = 4.0 Or Sl1 = 6.0 Or Sl1 = 8.0 Then
                    Dim BL1, BL2, BL3, BL4 As Decimal
                    Dim BL As Decimal
                    Dim LboB, CL As Decimal
                    Dim Bar_Weight_B1 As Decimal

                    BL1 = CDec(h1 - 50)
                    BL2 = CDec(b1 - 50)
                    BL3 = CDec(60)
                    BL4 = CDec(Fi2)

                    ' Closed stirrup length = 2 × ((h1 − 50) + (b1 − 50)) + 120. For example, h1
                    ' 300 and b1 220 give 2 × (250 + 170) + 120 = 960.
                    BL = (BL1 + BL2) * 2 + 120

                    ' Math.Round on a Double rounds halves to even. For example, 1350 / 300 = 4.5
                    ' becomes 4, giving CL = 5. If A2 is 0, the quotient is infinite and CDec
                    ' throws OverflowException.
                    CL = CDec(Math.Round(Section_A / A2, 0) + 1)
                    LboB = CL * m
                    Bar_Len = BL * LboB
                    Bar_Weight_B1 = CDec(Math.Round(CDbl((Bar_Len * D3)) * System.Math.Pow(BL4, 2), 3))

                    Bar_Weight_T21 = Bar_Weight_B1


                ElseIf Sl1 = 2.0 Or Sl1 = 3.0 Then

                    Dim BL1, BL2, BL3 As Decimal
                    Dim LboB, CL As Decimal
                    Dim FB, Bar_Weight_B1 As Decimal

                    BL1 = CDec(b1 - 50)
                    BL2 = CDec(60)
                    BL3 = CDec(Fi2)
                    ' Open stirrup length = (b1 − 50) + 120. For example, b1 220 gives 290.
                    FB = BL1 + 2 * BL2

                    CL = CDec(Math.Round(Section_A / A2, 0) + 1)
                    LboB = CL * m

                    Bar_Len = FB * LboB
                    Bar_Weight_B1 = CDec(Math.Round(CDbl((Bar_Len * D3)) * System.Math.Pow(BL3, 2), 3))
                    Bar_Weight_T21 = Bar_Weight_B1
                End If

                ''''''''CHÂN CHỮ U
                Dim CLC, LboC, FCL, QCR As Decimal
                Dim RebarTo_B, RebarTo_W, Fichain3, Fichain4, Chainn3 As Decimal

                ''''thanh chân u
                '''''''''''TONG KICH THUOC TRU
                RebarTo_B = CDec(b1 + b2 - 50)

                RebarTo_W = CDec(h2 - 25)

                Fichain3 = CDec(Fi3)

                ' One leg bar is (b1 + b2 − 50) + (h2 − 25) long. For example, b1 220, b2 110 and
                ' h2 100 give 280 + 75 = 355.
                Chainn3 = RebarTo_B + RebarTo_W

                'And Chain number of C1
                CLC = CDec(Math.Round((Ltuong - 50) / A3, 0) + 1)
                LboC = CLC * m

                Bar_Len = Chainn3 * LboC

                Bar_Weight_T2 = CDec(Math.Round(CDbl((Bar_Len * D3)) * System.Math.Pow(Fichain3, 2), 3))

                '''''''''' THEP CHON THEO CHIEU NGANG

                FCL = CDec(Ltuong + 2 * NgamTuong - 50)
                Fichain4 = CDec(Fi4)

                ' The bar count across b2 is round(b2 / A4) + 1. For example, 110 / 100 gives 2
                ' bars.
                QCR = CDec(Math.Round(b2 / A4, 0) + 1)
                LboC = QCR * m

                Bar_Len = FCL * LboC

                Bar_Weight_T41 = CDec(Math.Round(CDbl((Bar_Len * D3)) * System.Math.Pow(Fichain4, 2), 3))

                Bar_Weight_T4 = Bar_Weight_T41
                ' Only type 3 sums all four groups.
                Tong_so_trong_luong = CDbl(Bar_Weight_T1 + Bar_Weight_T21 + Bar_Weight_T2 + Bar_Weight_T4)


            Else


                '''thanh chu U 

                Section_A = CDec(Ltuong + 2 * NgamTuong - 50)
                Section_L = CDec(Fi11)
                Lf = Section_A
                Number_Rebar = CDec(Sl1)
                NetRebar_Q = Number_Rebar * m
                Coordinates_Q = Lf * NetRebar_Q
                Bar_Weight_T1 = CDec(Math.Round(CDbl((Coordinates_Q * D3)) * System.Math.Pow(Section_L, 2), 3))

                If Sl1 = 4.0 Or Sl1 = 6.0 Or Sl1 = 8.0 Then
                    Dim BL1, BL2, BL3, BL4 As Decimal
                    Dim BL As Decimal
                    Dim LboB, CL As Decimal
                    Dim Bar_Weight_B1 As Decimal

                    BL1 = CDec(h1 - 50)
                    BL2 = CDec(b1 - 50)
                    BL3 = CDec(60)
                    BL4 = CDec(Fi2)

                    BL = (BL1 + BL2) * 2 + 120

                    CL = CDec(Math.Round(Section_A / A2, 0) + 1)
                    LboB = CL * m
                    Bar_Len = BL * LboB
                    Bar_Weight_B1 = CDec(Math.Round(CDbl((Bar_Len * D3)) * System.Math.Pow(BL4, 2), 3))

                    Bar_Weight_T21 = Bar_Weight_B1


                ElseIf Sl1 = 2.0 Or Sl1 = 3.0 Then

                    Dim BL1, BL2, BL3 As Decimal
                    Dim LboB, CL As Decimal
                    Dim FB, Bar_Weight_B1 As Decimal

                    BL1 = CDec(b1 - 50)
                    BL2 = CDec(60)
                    BL3 = CDec(Fi2)
                    FB = BL1 + 2 * BL2

                    CL = CDec(Math.Round(Section_A / A2, 0) + 1)
                    LboB = CL * m

                    Bar_Len = FB * LboB
                    Bar_Weight_B1 = CDec(Math.Round(CDbl((Bar_Len * D3)) * System.Math.Pow(BL3, 2), 3))
                    Bar_Weight_T21 = Bar_Weight_B1

                End If
                Tong_so_trong_luong = CDbl(Bar_Weight_T1 + Bar_Weight_T21)
            End If
            btr.AppendEntity(PlOT)

            trans.AddNewlyCreatedDBObject(PlOT, True)
            ' The polyline is already in the database and the transaction when its data is
            ' attached.
            Xdatas.AddXdata(PlOT, "MELRONIA_SXCAD", Ltuong, NgamTuong, b1, b2, h1, h2, Tong_so_trong_luong, Loai_LT)
            trans.Commit()
        End Using
    End Sub


    Public Sub Add_PLine_LT_with_XData_LT(ByVal pArray As ArrayList, ByVal tLayer As String, ByVal Llt As Decimal, ByVal NgamTuong As Decimal, ByVal B1 As Decimal, ByVal B2 As Decimal, ByVal H1 As Decimal, ByVal H2 As Decimal, ByVal CDo As Decimal, ByVal SL1 As Decimal, ByVal Fi1 As Decimal, ByVal Fi2 As Decimal, ByVal A2 As Decimal, ByVal Fi3 As Decimal, ByVal A3 As Decimal, ByVal Fi4 As Decimal, ByVal A4 As Decimal, ByVal Loai_LT As Decimal)

        Dim acDoc As Document = acApp.DocumentManager.MdiActiveDocument

        Dim acCurDb As Database
        acCurDb = acDoc.Database

        ' An empty point list draws nothing.
        If pArray.Count = 0 Then Exit Sub

        ' Lock the document
        Using acLckDoc As DocumentLock = acDoc.LockDocument

            '  Start a transaction 
            Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()

                ' Open the Block table 
                Dim acBlkTbl As BlockTable
                acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId,
                                             OpenMode.ForRead)

                ' Open the Block table record Model space 
                Dim acBlkTblRec As BlockTableRecord
                ' This always targets model space, whatever space is current.
                acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace),
                                                OpenMode.ForWrite)

                '  Create the polyline with vertex and add the polyline to the drawing
                Dim openPoly As New Polyline()


                ' Set the proper layer and color for the polyline
                openPoly.SetDatabaseDefaults()

                For i As Integer = 0 To pArray.Count - 1 Step 1
                    Dim pt As Point2d = CType(pArray(i), Point2d)
                    openPoly.AddVertexAt(i, pt, 0, 0, 0)
                Next
                openPoly.Layer = tLayer
                ' Types 1, 2 and 3 get colours 6, 5 and 2. Any other value keeps the default
                ' colour.
                If Loai_LT = 1 Then
                    openPoly.ColorIndex = 6
                ElseIf Loai_LT = 2 Then
                    openPoly.ColorIndex = 5
                ElseIf Loai_LT = 3 Then
                    openPoly.ColorIndex = 2
                End If
                ' The width is in drawing units, so the line shows as a 50-unit band.
                openPoly.ConstantWidth = 50.0

                ' Each XData assignment below names a different application, and AutoCAD replaces
                ' only that application's xdata, so the sixteen values build up side by side
                ' instead of overwriting each other. Each name is registered just before its
                ' buffer is assigned, because xdata under an unregistered application name is
                ' rejected.
                mdl_lanhto.AddRegAppTableRecordLT(mdl_lanhto.XData_LT01)
                ' Build the ResultBuffer that contains the data we want to attach
                ' to the polyline

                Dim rb1 As New ResultBuffer( _
                    New TypedValue(1001, mdl_lanhto.XData_LT01), _
                    New TypedValue(1040, CDbl(Llt)))

                ' Set the Xdata to the polyline
                openPoly.XData = rb1

                mdl_lanhto.AddRegAppTableRecordLT(mdl_lanhto.XData_LT02)
                ' Build the ResultBuffer that contains the data we want to attach
                ' to the polyline

                Dim rb2 As New ResultBuffer( _
                    New TypedValue(1001, mdl_lanhto.XData_LT02), _
                    New TypedValue(1040, CDbl(NgamTuong)))

                ' Set the Xdata to the polyline
                openPoly.XData = rb2

                '#########################################
                mdl_lanhto.AddRegAppTableRecordLT("MELRONIA_1")
                ' Build the ResultBuffer that contains the data we want to attach
                ' to the polyline

                Dim rb3 As New ResultBuffer( _
                    New TypedValue(1001, "MELRONIA_1"), _
                    New TypedValue(1040, CDbl(B1)))

                ' Set the Xdata to the polyline
                openPoly.XData = rb3

                mdl_lanhto.AddRegAppTableRecordLT("MELRONIA_2")
                ' Build the ResultBuffer that contains the data we want to attach
                ' to the polyline

                Dim rb4 As New ResultBuffer( _
                    New TypedValue(1001, "MELRONIA_2"), _
                    New TypedValue(1040, CDbl(B2)))

                ' Set the Xdata to the polyline
                openPoly.XData = rb4

                mdl_lanhto.AddRegAppTableRecordLT("MELRONIA_3")
                ' Build the ResultBuffer that contains the data we want to attach
                ' to the polyline

                Dim rb5 As New ResultBuffer( _
                    New TypedValue(1001, "MELRONIA_3"), _
                    New TypedValue(1040, CDbl(H1)))

                ' Set the Xdata to the polyline
                openPoly.XData = rb5

                mdl_lanhto.AddRegAppTableRecordLT("MELRONIA_4")
                ' Build the ResultBuffer that contains the data we want to attach
                ' to the polyline

                Dim rb6 As New ResultBuffer( _
                    New TypedValue(1001, "MELRONIA_4"), _
                    New TypedValue(1040, CDbl(H2)))

                ' Set the Xdata to the polyline
                openPoly.XData = rb6

                mdl_lanhto.AddRegAppTableRecordLT("MELRONIA_5")
                ' Build the ResultBuffer that contains the data we want to attach
                ' to the polyline

                Dim rb7 As New ResultBuffer( _
                    New TypedValue(1001, "MELRONIA_5"), _
                    New TypedValue(1040, CDbl(CDo)))

                ' Set the Xdata to the polyline
                openPoly.XData = rb7

                mdl_lanhto.AddRegAppTableRecordLT("MELRONIA_6")
                ' Build the ResultBuffer that contains the data we want to attach
                ' to the polyline

                Dim rb8 As New ResultBuffer( _
                    New TypedValue(1001, "MELRONIA_6"), _
                    New TypedValue(1040, CDbl(SL1)))

                ' Set the Xdata to the polyline
                openPoly.XData = rb8

                mdl_lanhto.AddRegAppTableRecordLT("MELRONIA_7")
                ' Build the ResultBuffer that contains the data we want to attach
                ' to the polyline

                Dim rb9 As New ResultBuffer( _
                    New TypedValue(1001, "MELRONIA_7"), _
                    New TypedValue(1040, CDbl(Fi1)))

                ' Set the Xdata to the polyline
                openPoly.XData = rb9


                mdl_lanhto.AddRegAppTableRecordLT("MELRONIA_8")
                ' Build the ResultBuffer that contains the data we want to attach
                ' to the polyline

                Dim rb10 As New ResultBuffer( _
                    New TypedValue(1001, "MELRONIA_8"), _
                    New TypedValue(1040, CDbl(Fi2)))

                ' Set the Xdata to the polyline
                openPoly.XData = rb10

                mdl_lanhto.AddRegAppTableRecordLT("MELRONIA_9")
                ' Build the ResultBuffer that contains the data we want to attach
                ' to the polyline

                Dim rb11 As New ResultBuffer( _
                    New TypedValue(1001, "MELRONIA_9"), _
                    New TypedValue(1040, CDbl(A2)))

                ' Set the Xdata to the polyline
                openPoly.XData = rb11

                mdl_lanhto.AddRegAppTableRecordLT("MELRONIA_10")
                ' Build the ResultBuffer that contains the data we want to attach
                ' to the polyline

                Dim rb12 As New ResultBuffer( _
                    New TypedValue(1001, "MELRONIA_10"), _
                    New TypedValue(1040, CDbl(Fi3)))

                ' Set the Xdata to the polyline
                openPoly.XData = rb12

                mdl_lanhto.AddRegAppTableRecordLT("MELRONIA_11")
                ' Build the ResultBuffer that contains the data we want to attach
                ' to the polyline

                Dim rb13 As New ResultBuffer( _
                    New TypedValue(1001, "MELRONIA_11"), _
                    New TypedValue(1040, CDbl(A3)))

                ' Set the Xdata to the polyline
                openPoly.XData = rb13


                mdl_lanhto.AddRegAppTableRecordLT("MELRONIA_12")
                ' Build the ResultBuffer that contains the data we want to attach
                ' to the polyline

                Dim rb14 As New ResultBuffer( _
                    New TypedValue(1001, "MELRONIA_12"), _
                    New TypedValue(1040, CDbl(Fi4)))

                ' Set the Xdata to the polyline
                openPoly.XData = rb14


                mdl_lanhto.AddRegAppTableRecordLT("MELRONIA_13")
                ' Build the ResultBuffer that contains the data we want to attach
                ' to the polyline

                Dim rb15 As New ResultBuffer( _
                    New TypedValue(1001, "MELRONIA_13"), _
                    New TypedValue(1040, CDbl(A4)))

                ' Set the Xdata to the polyline
                openPoly.XData = rb15

                mdl_lanhto.AddRegAppTableRecordLT("MELRONIA_14")
                ' Build the ResultBuffer that contains the data we want to attach
                ' to the polyline

                Dim rb16 As New ResultBuffer( _
                    New TypedValue(1001, "MELRONIA_14"), _
                    New TypedValue(1040, CDbl(Loai_LT)))

                ' Set the Xdata to the polyline
                openPoly.XData = rb16

                ' Add the new object to the block table record and the transaction
                acBlkTblRec.AppendEntity(openPoly)
                acTrans.AddNewlyCreatedDBObject(openPoly, True)

                ' Commit the changes and dispose of the transaction
                acTrans.Commit()
            End Using
        End Using
    End Sub
End Class
