' Two AutoCAD commands draw a single footing from the values held in sys_MongDonNew. Each one
' locks the active document, asks for an insertion point into the shared pt, and leaves if
' SYS_GET_OUT2 is set after the prompt. Both split the plan sizes into three segments per axis and
' pack every parameter into one "$"-joined string. They then draw the name text, the footing plan
' and the lean-concrete rectangle from a corner found by subtracting Xcc and ycc from the picked
' point. VEMONGDON_ALL_SXCAD also places three more views, a steel take-off and its table, all
' inside one committed transaction.
Imports System.Windows
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime

Partial Public Class cls_mongDonNew


    ''' <summary>
    ''' Full command: it draws the plan, three views, the take-off and the table, and uses the SLCK
    ''' count wherever MBMD_SXCAD passes 1.
    ''' </summary>
    <CommandMethod("VEMONGDON_ALL_SXCAD")>
    Public Shared Sub VeMongDonAllNew()
        ' The lock covers the whole command, including the early exit, and Using releases it on
        ' either path.
        Using lock_doc As DocumentLock = EDs.DOC().LockDocument()
            ChonDiemChen(Point3d.Origin, pt, "Chọn vị trí đặt móng...")
            ' Leaving here means no parameter is read and nothing is drawn when the point prompt
            ' did not succeed.
            If SYS_GET_OUT2 = True Then Exit Sub
            ' The count stays a String (sl_) and is passed unchanged as both quantity arguments of
            ' the drawing calls below.
            Dim tencauket As String = sys_MongDonNew.TenCK
            Dim sl_ As String = sys_MongDonNew.SLCK
            Dim Loaimong As Double = sys_MongDonNew.LoaiMong
            Dim Xm As Double = sys_MongDonNew.Xm
            Dim Ym As Double = sys_MongDonNew.Ym
            Dim Xccot As Double = sys_MongDonNew.Xccot
            Dim Yccot As Double = sys_MongDonNew.Yccot
            Dim Xc As Double = sys_MongDonNew.Xc
            Dim Yc As Double = sys_MongDonNew.Yc
            Dim Hcom As Double = sys_MongDonNew.Hcom
            Dim Hcm As Double = sys_MongDonNew.Hcm
            Dim Hdm As Double = sys_MongDonNew.Hdm
            Dim Xcc As Double = sys_MongDonNew.Xcc
            Dim ycc As Double = sys_MongDonNew.ycc
            Dim X1 As Double = sys_MongDonNew.X1
            Dim Y1 As Double = sys_MongDonNew.Y1
            Dim CDN As Double = sys_MongDonNew.CDN
            Dim CDTN As Double = sys_MongDonNew.CDTN
            Dim Giang As Double = sys_MongDonNew.Giang
            Dim CDG As Double = sys_MongDonNew.CDG
            Dim Hg As Double = sys_MongDonNew.Hg
            Dim btl As Double = sys_MongDonNew.btl
            Dim HaiLopThep As Double = sys_MongDonNew.HaiLopThep
            Dim NoiThepSoLe As Double = sys_MongDonNew.NoiThepSoLe
            Dim bv As Double = sys_MongDonNew.bv
            Dim NhaCongNghiep As Double = sys_MongDonNew.NhaCongNghiep
            Dim DeCoNeo As Double = sys_MongDonNew.ThepDeCoNeo
            Dim ThepDuoiX As Double = sys_MongDonNew.ThepDuoiX
            Dim bvc As Double = sys_MongDonNew.bvc
            Dim MongCuTram As Double = sys_MongDonNew.MongCuTram
            Dim Lcu As Double = sys_MongDonNew.Lcu
            Dim DKcu As Double = sys_MongDonNew.DKcu
            Dim MatdoCu As Double = sys_MongDonNew.MatdoCu
            Dim DayDemCat As Double = sys_MongDonNew.DayDemCat
            Dim MongDemCat As Double = sys_MongDonNew.MongDemCat
            '---
            Dim SLfaCX As Double = sys_MongDonNew.SLfaCX
            Dim SLfaCY As Double = sys_MongDonNew.SLfaCY
            Dim DKfaC As Double = sys_MongDonNew.DKfaC
            Dim DKdai As Double = sys_MongDonNew.DKdai
            Dim Adai As Double = sys_MongDonNew.Adai
            Dim DKfaX As Double = sys_MongDonNew.DKfaX
            Dim DKfaY As Double = sys_MongDonNew.DKfaY
            Dim SLfaX As Double = sys_MongDonNew.SLfaX
            Dim SLfaY As Double = sys_MongDonNew.SLfaY
            Dim V1 As Double = sys_MongDonNew.V1
            Dim V2 As Double = sys_MongDonNew.V2
            Dim V3 As Double = sys_MongDonNew.V3
            Dim V4 As Double = sys_MongDonNew.V4
            Dim btl1 As Double = sys_MongDonNew.btl1
            Dim btl2 As Double = sys_MongDonNew.btl2
            Dim btl3 As Double = sys_MongDonNew.btl3
            Dim btl4 As Double = sys_MongDonNew.btl4
            '---------------------PARAMETER ---------------------------
#Region "Tham so"
            ' Xm is split into X1, Xccot and the remainder, so TS2A+TS2C+TS2B always equals Xm.
            ' The same holds for Ym in TS3A..TS3B. For example, Xm=2400, X1=800 and Xccot=400 give
            ' TS2B=1200. If X1+Xccot exceeds Xm, TS2B goes negative and is passed on as is.
            Dim TS2A As Double = X1
            Dim TS2C As Double = Xccot
            Dim TS2B As Double = Xm - X1 - Xccot
            Dim TS3A As Double = Y1
            Dim TS3C As Double = Yccot
            Dim TS3B As Double = Ym - Y1 - Yccot

            ' The three heights are reordered as Hdm, Hcm, Hcom, the order in which every drawing
            ' call below takes them.
            Dim TS7A As Double = Hdm
            Dim TS7B As Double = Hcm
            Dim TS7C As Double = Hcom
            ' This builds 47 values joined by 46 "$" separators, with the name first. MBMD_SXCAD
            ' builds the same order, so both must change together if a field is added. Doubles are
            ' turned into text by the & operator, which formats them with the current culture.
            Dim strtenthamso = tencauket & "$" &
                "" & Loaimong & "$" &
                "" & Xm & "$" & Ym & "$" & Xccot & "$" & Yccot & "$" & Xc & "$" & Yc & "$" &
                "" & Hcom & "$" & Hcm & "$" & Hdm & "$" & Xcc & "$" & ycc & "$" &
                "" & X1 & "$" & Y1 & "$" & CDN & "$" & CDTN & "$" & Giang & "$" & CDG & "$" & Hg & "$" & btl & "$" & HaiLopThep & "$" &
                "" & SLfaCX & "$" & SLfaCY & "$" & DKfaC & "$" & DKdai & "$" & Adai & "$" & DKfaX & "$" & DKfaY & "$" & SLfaX & "$" & SLfaY & "$" &
                "" & btl1 & "$" & btl2 & "$" & btl3 & "$" & btl4 & "$" &
                "" & bv & "$" & NoiThepSoLe & "$" & NhaCongNghiep & "$" & DeCoNeo & "$" & ThepDuoiX & "$" & bvc & "$" &
                "" & MongCuTram & "$" & Lcu & "$" & DKcu & "$" & MatdoCu & "$" & DayDemCat & "$" & MongDemCat
            '--------------------VẼ MONG PKNEW--------------------------
#End Region
            '-----------------------
            molSYS_VAR2.TuyenTinh = sys_MongDonNew.TuyenTinh_MD
            '--KHOANG CACH GIUA 2 MONG--------
            Dim KC_MD As Double = 2000
            ' Both gaps are fixed at 2000 drawing units. DZ_MD is the gap plus Xm, and DZ_MC is
            ' the gap plus Ym; for example, Xm=2400 gives DZ_MD=4400.
            Dim KC_MC As Double = 2000
            Dim DZ_MD As Double = KC_MC + TS2A + TS2C + TS2B
            Dim DZ_MC As Double = KC_MC + TS3A + TS3C + TS3B
            '----------------
            Dim x0 As Double = pt.X
            Dim y0 As Double = pt.Y
            ' Every entity of this command is written in this one transaction. If anything throws
            ' before Commit, Using disposes it uncommitted, so nothing from this run is kept.
            Using st As Transaction = EDs.DOC().Database.TransactionManager.StartTransaction
                ' The text goes at the middle of the TS2C segment in X and the middle of the TS3B
                ' segment in Y, relative to the corner passed at the end. Its height is three
                ' times caochu_MD().
                AddTextSXC(TS2A + TS2C / 2, TS3A + TS3C + TS3B / 2, tencauket, caochu_MD() * 3, LA_TEXT(), 0.7, 0, x0 - Xcc, y0 - ycc, False)
                ' The plan receives the Y segments before the X segments, then the three heights
                ' and V1..V4, with sl_ as the quantity.
                HinhMongDon(x0 - Xcc, y0 - ycc, strtenthamso, LA_BT(), TS3A, TS3C, TS3B, TS2A, TS2C, TS2B, TS7A, TS7B, TS7C, V1, V2, V3, V4, "MB", Khoi3dMongDon, sl_, sl_, tencauket, 1)
                ' The lean-concrete base moves btl1 left and btl3 down from the footing corner.
                ' Its extents grow to Ym+btl3+btl4 and Xm+btl1+btl2; for example, Xm=2400 with
                ' btl1=btl2=100 gives 2600.
                HinhHopChuNhat(x0 - Xcc - btl1, y0 - ycc - btl3, "", LA_KHAC(), btl3 + TS3A + TS3C + TS3B + btl4, btl1 + TS2A + TS2C + TS2B + btl2, btl, "MB", Khoi3dBeTongLot, sl_, sl_, tencauket, 1)
                '----BẢNG THỐNG KÊ
                Dim pt_MD As Point3d = New Point3d(x0 + TS2A + TS2C + TS2B + KC_MD, y0, 0)
                ' pt_MD lies Xm+KC_MD to the right of the pick point, e.g. x0=0 and Xm=2400 put it
                ' at 4400. The next view is DZ_MD further right (8800), and the third is DZ_MC
                ' below.
                VeMongMDDon(pt_MD.X, pt_MD.Y, strtenthamso, TS3A, TS3C, TS3B, TS2A, TS2C, TS2B, TS7A, TS7B, TS7C, V1, V2, V3, V4, "", sl_, sl_, tencauket, 1)
                VeMongMCDon(pt_MD.X + DZ_MD, pt_MD.Y, strtenthamso, TS3A, TS3C, TS3B, TS2A, TS2C, TS2B, TS7A, TS7B, TS7C, V1, V2, V3, V4, "", sl_, sl_, tencauket, 1)
                VeMongMBDon(pt_MD.X, pt_MD.Y - DZ_MC, strtenthamso, TS3A, TS3C, TS3B, TS2A, TS2C, TS2B, TS7A, TS7B, TS7C, V1, V2, V3, V4, "", sl_, sl_, tencauket, 1)
                ' ThongKeThep draws at pt_MD.X+2*Xm and returns one CauKienInfor. It is wrapped in
                ' a one-item list because DrawTable takes a list.
                Dim lst2 As New List(Of Mat_Bang_Dam.CauKienInfor)
                Dim listCkiet2 As Mat_Bang_Dam.CauKienInfor = ThongKeThep(pt_MD.X + 2 * (TS2A + TS2C + TS2B), pt_MD.Y, strtenthamso, TS3A, TS3C, TS3B, TS2A, TS2C, TS2B, TS7A, TS7B, TS7C, V1, V2, V3, V4, "", sl_, sl_, tencauket, 1)
                lst2.Add(listCkiet2)
                ' The table sits a fixed 10000 units right of pt_MD, whatever the footing size.
                Dim pt_ThongKe As Point3d = New Point3d(pt_MD.X + 10000, pt_MD.Y, 0)
                Mat_Bang_Dam.TongHopBlockSteels.DrawTable(lst2, pt_ThongKe)
                ' Commit happens only after the table is drawn, so the plan, views and table are
                ' kept together.
                st.Commit()
            End Using
        End Using
    End Sub
    ''' <summary>
    ''' Plan-only command. It draws the name text, the footing and the lean concrete, opens no
    ''' transaction itself, and does not set molSYS_VAR2.TuyenTinh.
    ''' </summary>
    <CommandMethod("MBMD_SXCAD")>
    Public Shared Sub VeMongDonNew()

        ' The lock is held for the prompt and all three drawing calls, and is released on the
        ' early exit too.
        Using lock_doc As DocumentLock = EDs.DOC().LockDocument()
            ChonDiemChen(Point3d.Origin, pt, "Chọn vị trí đặt móng...")
            If SYS_GET_OUT2 = True Then Exit Sub
            Dim tencauket As String = sys_MongDonNew.TenCK
            Dim Loaimong As Double = sys_MongDonNew.LoaiMong
            Dim Xm As Double = sys_MongDonNew.Xm
            Dim Ym As Double = sys_MongDonNew.Ym
            Dim Xccot As Double = sys_MongDonNew.Xccot
            Dim Yccot As Double = sys_MongDonNew.Yccot
            Dim Xc As Double = sys_MongDonNew.Xc
            Dim Yc As Double = sys_MongDonNew.Yc
            Dim Hcom As Double = sys_MongDonNew.Hcom
            Dim Hcm As Double = sys_MongDonNew.Hcm
            Dim Hdm As Double = sys_MongDonNew.Hdm
            Dim Xcc As Double = sys_MongDonNew.Xcc
            Dim ycc As Double = sys_MongDonNew.ycc
            Dim X1 As Double = sys_MongDonNew.X1
            Dim Y1 As Double = sys_MongDonNew.Y1
            Dim CDN As Double = sys_MongDonNew.CDN
            Dim CDTN As Double = sys_MongDonNew.CDTN
            Dim Giang As Double = sys_MongDonNew.Giang
            Dim CDG As Double = sys_MongDonNew.CDG
            Dim Hg As Double = sys_MongDonNew.Hg
            Dim btl As Double = sys_MongDonNew.btl
            Dim HaiLopThep As Double = sys_MongDonNew.HaiLopThep
            Dim NoiThepSoLe As Double = sys_MongDonNew.NoiThepSoLe
            Dim bv As Double = sys_MongDonNew.bv
            Dim NhaCongNghiep As Double = sys_MongDonNew.NhaCongNghiep
            Dim DeCoNeo As Double = sys_MongDonNew.ThepDeCoNeo
            Dim ThepDuoiX As Double = sys_MongDonNew.ThepDuoiX
            Dim bvc As Double = sys_MongDonNew.bvc
            Dim MongCuTram As Double = sys_MongDonNew.MongCuTram
            Dim Lcu As Double = sys_MongDonNew.Lcu
            Dim DKcu As Double = sys_MongDonNew.DKcu
            Dim MatdoCu As Double = sys_MongDonNew.MatdoCu
            Dim DayDemCat As Double = sys_MongDonNew.DayDemCat
            Dim MongDemCat As Double = sys_MongDonNew.MongDemCat
            '---
            Dim SLfaCX As Double = sys_MongDonNew.SLfaCX
            Dim SLfaCY As Double = sys_MongDonNew.SLfaCY
            Dim DKfaC As Double = sys_MongDonNew.DKfaC
            Dim DKdai As Double = sys_MongDonNew.DKdai
            Dim Adai As Double = sys_MongDonNew.Adai
            Dim DKfaX As Double = sys_MongDonNew.DKfaX
            Dim DKfaY As Double = sys_MongDonNew.DKfaY
            Dim SLfaX As Double = sys_MongDonNew.SLfaX
            Dim SLfaY As Double = sys_MongDonNew.SLfaY
            Dim V1 As Double = sys_MongDonNew.V1
            Dim V2 As Double = sys_MongDonNew.V2
            Dim V3 As Double = sys_MongDonNew.V3
            Dim V4 As Double = sys_MongDonNew.V4
            Dim btl1 As Double = sys_MongDonNew.btl1
            Dim btl2 As Double = sys_MongDonNew.btl2
            Dim btl3 As Double = sys_MongDonNew.btl3
            Dim btl4 As Double = sys_MongDonNew.btl4
            '-----------------SAP XEP BIEN VI TRI LAI-----------
            Dim TS2A As Double = X1
            Dim TS2C As Double = Xccot
            Dim TS2B As Double = Xm - X1 - Xccot
            Dim TS3A As Double = Y1
            Dim TS3C As Double = Yccot
            Dim TS3B As Double = Ym - Y1 - Yccot
            Dim TS7A As Double = Hdm
            Dim TS7B As Double = Hcm
            Dim TS7C As Double = Hcom
            '-----------CHUOI THAM SO-----------------------
            Dim strtenthamso = tencauket & "$" & Loaimong & "$" & Xm & "$" & Ym & "$" & Xccot & "$" & Yccot & "$" & Xc & "$" & Yc & "$" &
                "" & Hcom & "$" & Hcm & "$" & Hdm & "$" & Xcc & "$" & ycc & "$" & X1 & "$" & Y1 & "$" & CDN & "$" & CDTN & "$" & Giang & "$" & CDG & "$" & Hg & "$" & btl & "$" & HaiLopThep & "$" &
                "" & SLfaCX & "$" & SLfaCY & "$" & DKfaC & "$" & DKdai & "$" & Adai & "$" & DKfaX & "$" & DKfaY & "$" & SLfaX & "$" & SLfaY & "$" &
                "" & btl1 & "$" & btl2 & "$" & btl3 & "$" & btl4 & "$" &
                "" & bv & "$" & NoiThepSoLe & "$" & NhaCongNghiep & "$" & DeCoNeo & "$" & ThepDuoiX & "$" & bvc & "$" &
                "" & MongCuTram & "$" & Lcu & "$" & DKcu & "$" & MatdoCu & "$" & DayDemCat & "$" & MongDemCat
            '--CHO Ký hieu ten van la tenmong.chi can an ky hieu ten la an help
            AddTextSXC(TS2A + TS2C / 2, TS3A + TS3C + TS3B / 2, tencauket, caochu_MD() * 3, LA_TEXT(), 0.7, 0, pt.X - Xcc, pt.Y - ycc, False)
            ' The quantity is the literal 1 in both places instead of the SLCK count.
            HinhMongDon(pt.X - Xcc, pt.Y - ycc, strtenthamso, LA_BT(), TS3A, TS3C, TS3B, TS2A, TS2C, TS2B, TS7A, TS7B, TS7C, V1, V2, V3, V4, "MB", Khoi3dMongDon, 1, 1, tencauket, 1)
            ' The rectangle uses the same btl1..btl4 margins as in the full command, measured from
            ' the same Xcc/ycc-shifted corner.
            HinhHopChuNhat(pt.X - Xcc - btl1, pt.Y - ycc - btl3, "", LA_KHAC(), btl3 + TS3A + TS3C + TS3B + btl4, btl1 + TS2A + TS2C + TS2B + btl2, btl, "MB", Khoi3dBeTongLot, 1, 1, tencauket, 1)
        End Using
    End Sub

End Class
