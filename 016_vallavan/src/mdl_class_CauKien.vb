' Holds module-wide lists of building components and the quantity formulas for rough construction
' estimates. The formulas cover reinforcement weight for meshes, slabs, stirrups and main bars,
' and rule-of-thumb counts and areas chosen by a building-type string. The steel functions share
' one per-metre constant: each takes total bar length times that constant times diameter squared
' and rounds to two decimals. The building-type functions branch on the same labels and send any
' unmatched label, Nothing included, to their Else branch. Several of them call Tinh_so_phong_ngu
' or Tinh_so_phong_wc with the same label. KhuVuc_LoaiDonGia turns a region and price-type pair
' into a numeric id, and Tinh_VK_THEP_BT_Ham returns formwork, steel and concrete through ByRef
' arguments, using TrongLuong_ThepSan for the steel.
Imports AcApp = Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Math
Imports Newtonsoft.Json
Imports System.Windows
Imports System.Reflection
Imports Microsoft.Win32
Imports Microsoft.Web.WebView2.Wpf
Imports Microsoft.Web.WebView2.Core
Imports System.Drawing.Printing
Imports System.CodeDom.Compiler
Imports System.Security.Cryptography.X509Certificates

Partial Module mdl_class_CauKien
    ''' <summary>
    ''' Public module-level lists, one per component class, reachable from any code in the project;
    ''' none is created here, so each stays Nothing until some caller assigns it.
    ''' </summary>
    Public SYS_LIST_MONG_DON As List(Of Mong_Don)
    Public SYS_LIST_MONG_DON_NEW As List(Of Mong_Don_New)
    Public SYS_LIST_MONG_BANG As List(Of Mong_Bang)
    Public SYS_LIST_MONG_COC As List(Of Mong_Coc)
    Public SYS_LIST_GIANG_MONG As List(Of Giang_mong)
    Public SYS_LIST_NUOC_TUHOAI_HAM As List(Of Nuoc_Tuhoai_Ham)
    Public SYS_LIST_COT As List(Of Cot)
    Public SYS_LIST_DAM As List(Of dam)
    Public SYS_LIST_SAN As List(Of san)
    Public SYS_LIST_THANGBO As List(Of Thang_Bo)
    Public SYS_LIST_TUONG As List(Of Tuong)
    Public SYS_LIST_OP_LAT As List(Of op_lat)
    Public SYS_LIST_MAI As List(Of mai)
    Public SYS_LIST_NOITHAT As List(Of noithat)
    Public SYS_LIST_CODIEN As List(Of codien)
    Public SYS_LIST_LANHTO As List(Of LanhTo)
    Public SYS_LIST_BE_PHOT As List(Of Be_Phot)
    Public SYS_LIST_COC_KHOAN_NHOI As List(Of Coc_khoan_nhoi)

    ''' <summary>
    ''' Weighs a two-way bar mesh per component. Bars along X number Round(DaiY/Ax)+1 and each is
    ''' DaiX long; the Y direction swaps the roles. Each direction is rounded separately before the
    ''' sum is multiplied by SoLuongCK. Math.Round on Decimal uses banker's rounding, so a spacing
    ''' ratio of 2.5 gives 2+1 = 3 bars, not 4. A zero spacing throws DivideByZeroException. With no
    ''' As clause the result is returned as Object.
    ''' </summary>
    Function TrongLuong_ThepLuoi(ByVal SoLuongCK As Decimal, ByVal DaiX As Decimal, ByVal DaiY As Decimal, ByVal Phix As Decimal, ByVal Phiy As Decimal, ByVal Ax As Decimal, ByVal Ay As Decimal)
        '-----------------------------------------------------------------------------------
        '--------------------Khoi luong thep----------------------------------------------
        '---------------Chi tinh thep bang A3 xay thieu dot
        Dim kl_thep As Decimal = 0.00616537558266997D
        '-------------------- Cot thep pk x
        Dim cttx As Decimal = DaiY / Ax
        Dim ctx As Decimal = Round(cttx, 0) + 1
        Dim tongctx As Decimal = ctx * DaiX
        ' Example: DaiX 3, DaiY 2, Ax 0.2, Phix 10 gives 10+1 = 11 bars and 33 m, so 33 ×
        ' 0.0061654 × 100 ≈ 20.35. Phix ^ 2 is a Double, so this product is computed in Double and
        ' only becomes Decimal when stored.
        Dim t1 As Decimal = Round((tongctx * kl_thep * Phix ^ 2), 2)
        '-------------------- Cot thep pk y
        Dim cty As Decimal = DaiX / Ay
        Dim cttly As Decimal = Round(cty, 0) + 1
        Dim tongcty As Decimal = cttly * DaiY
        Dim t2 As Decimal = Round((tongcty * kl_thep * Phiy ^ 2), 2)
        '--------------------------
        Dim tonglg = SoLuongCK * (t1 + t2)
        Return tonglg
    End Function
    ''' <summary>
    ''' Uses the same bar counting and per-direction rounding as TrongLuong_ThepLuoi, but also
    ''' multiplies the total by SL_LOP_Thep, so two layers weigh twice one mesh. It declares
    ''' Decimal, so callers get a typed result.
    ''' </summary>
    Function TrongLuong_ThepSan(ByVal SoLuongCK As Decimal, ByVal DaiX As Decimal, ByVal DaiY As Decimal, ByVal Phix As Decimal, ByVal Phiy As Decimal, ByVal Ax As Decimal, ByVal Ay As Decimal, ByVal SL_LOP_Thep As Decimal) As Decimal
        '-----------------------------------------------------------------------------------
        '--------------------Khoi luong thep----------------------------------------------
        '---------------Chi tinh thep bang A3 xay thieu dot
        Dim kl_thep As Decimal = 0.00616537558266997D
        '-------------------- Cot thep pk x
        Dim cttx As Decimal = DaiY / Ax
        Dim ctx As Decimal = Round(cttx, 0) + 1
        Dim tongctx As Decimal = ctx * DaiX
        Dim t1 As Decimal = Round((tongctx * kl_thep * Phix ^ 2), 2)
        '-------------------- Cot thep pk y
        Dim cty As Decimal = DaiX / Ay
        Dim cttly As Decimal = Round(cty, 0) + 1
        Dim tongcty As Decimal = cttly * DaiY
        Dim t2 As Decimal = Round((tongcty * kl_thep * Phiy ^ 2), 2)
        '--------------------------
        Return SL_LOP_Thep * SoLuongCK * (t1 + t2)
    End Function
    ''' <summary>
    ''' Weighs closed stirrups along a member of length Dai. Each loop is 2 × ((B − 0.05) + (H −
    ''' 0.05) + 0.06) long, and Round(Dai/A)+1 loops are placed per component. Unlike the mesh
    ''' functions, rounding is applied once to the total over all SoLuongCK components rather than
    ''' per component.
    ''' </summary>
    Function TrongLuong_ThepDai(ByVal SoLuongCK As Decimal, ByVal Dai As Decimal, ByVal B As Decimal, ByVal H As Decimal, ByVal Phi As Decimal, ByVal A As Decimal)
        '--------------------Khoi luong thep----------------------------------------------
        Dim kl_thep As Decimal = 0.00616537558266997D
        Dim b_ As Decimal = B - 0.05
        Dim h_ As Decimal = H - 0.05
        Dim L As Decimal = 0.06
        Dim C_Dai_1_Thanh_Thep_Dai = 2 * (b_ + h_ + L)
        Dim So_thanh_Thep_dai = Round(Dai / A, 0) + 1
        Dim Tong_L_Thep_dai = So_thanh_Thep_dai * SoLuongCK
        Dim Tong_Cd_Thep_dai = C_Dai_1_Thanh_Thep_Dai * Tong_L_Thep_dai
        ' Example: B 0.2, H 0.3, Dai 3, A 0.15, Phi 6 and one component give a 0.92 m loop and 21
        ' loops, so 19.32 m weighs about 4.29.
        Dim Tong_KL_Thep_dai As Decimal = Round((Tong_Cd_Thep_dai * kl_thep * Phi ^ 2), 2)
        Return Tong_KL_Thep_dai
    End Function
    ''' <summary>
    ''' Weighs straight bars: total length is Dai × SoLuong bars × SoLuongCK components. Example:
    ''' Dai 3, 4 bars, 2 components and Phi 16 give 24 m and about 37.88.
    ''' </summary>
    Function TrongLuong_ThepChinh(ByVal SoLuongCK As Decimal, ByVal Dai As Decimal, ByVal SoLuong As Decimal, ByVal Phi As Decimal)
        '--------------------Khoi luong thep----------------------------------------------
        Dim kl_thep As Decimal = 0.00616537558266997D
        Dim CD_thep = SoLuong * SoLuongCK
        Dim Tong_Cd_Thep_chinh = Dai * CD_thep
        Dim Tong_KL_Thep_chinh As Decimal = Round((Tong_Cd_Thep_chinh * kl_thep * Phi ^ 2), 2)
        Return Tong_KL_Thep_chinh
    End Function
    ''' <summary>
    ''' Takes wall length as a fixed fraction of total beam length; 100 m of beams for Nhà phố gives
    ''' 75. Any label not listed, not only the commercial one, falls to the 0.7 ratio.
    ''' </summary>
    Function Tinh_Dai_tuong(ByVal Tong_L_Dam As Decimal, ByVal selectedValue As String) As Decimal
        Select Case selectedValue
            Case "Nhà phố"
                Tinh_Dai_tuong = Tong_L_Dam * 0.75
            Case "Biệt thự"
                Tinh_Dai_tuong = Tong_L_Dam * 0.8
            Case "Chung cư"
                Tinh_Dai_tuong = Tong_L_Dam * 0.7
            Case "Trường học"
                Tinh_Dai_tuong = Tong_L_Dam * 0.72
            Case "Công cộng"
                Tinh_Dai_tuong = Tong_L_Dam * 0.65
            Case Else
                '-----------Thuong mai----------
                Tinh_Dai_tuong = Tong_L_Dam * 0.7
        End Select
    End Function
    ''' <summary>
    ''' Counts one WC on the first floor plus a per-floor number on each floor above; 3 floors of
    ''' Biệt thự gives (3−1)×3+1 = 7. So_tang 0 yields −1 for the ×2 types, since nothing clamps it.
    ''' </summary>
    Function Tinh_so_phong_wc(ByVal So_tang As Decimal, ByVal selectedValue As String) As Decimal
        Select Case selectedValue
            Case "Nhà phố"
                Tinh_so_phong_wc = (So_tang - 1) * 2 + 1
            Case "Biệt thự"
                Tinh_so_phong_wc = (So_tang - 1) * 3 + 1
            Case "Chung cư"
                Tinh_so_phong_wc = (So_tang - 1) * 2 + 1
            Case "Trường học"
                Tinh_so_phong_wc = (So_tang - 1) * 4 + 1
            Case "Công cộng"
                Tinh_so_phong_wc = (So_tang - 1) * 4 + 1
            Case Else
                '-----------Thuong mai----------
                Tinh_so_phong_wc = (So_tang - 1) * 2 + 1
        End Select
    End Function
    ''' <summary>
    ''' Counts bedrooms only above the first floor, so one floor gives 0. The school and public
    ''' types always return 0 whatever the floor count.
    ''' </summary>
    Function Tinh_so_phong_ngu(ByVal So_tang As Decimal, ByVal selectedValue As String) As Decimal
        Select Case selectedValue
            Case "Nhà phố"
                Tinh_so_phong_ngu = (So_tang - 1) * 2
            Case "Biệt thự"
                Tinh_so_phong_ngu = (So_tang - 1) * 3
            Case "Chung cư"
                Tinh_so_phong_ngu = (So_tang - 1) * 2
            Case "Trường học"
                Tinh_so_phong_ngu = 0
            Case "Công cộng"
                Tinh_so_phong_ngu = 0
            Case Else
                '-----------Thuong mai----------
                Tinh_so_phong_ngu = (So_tang - 1) * 2
        End Select
    End Function
    ''' <summary>
    ''' Multiplies the room count by a fixed area per room for the type; 5 rooms of Nhà phố give
    ''' 22.5.
    ''' </summary>
    Function Tinh_S_latwc_san(ByVal Sophong As Decimal, ByVal selectedValue As String) As Decimal
        Select Case selectedValue
            Case "Nhà phố"
                Tinh_S_latwc_san = Sophong * 4.5
            Case "Biệt thự"
                Tinh_S_latwc_san = Sophong * 5.4
            Case "Chung cư"
                Tinh_S_latwc_san = Sophong * 4.05
            Case "Trường học"
                Tinh_S_latwc_san = Sophong * 10
            Case "Công cộng"
                Tinh_S_latwc_san = Sophong * 6
            Case Else
                '-----------Thuong mai----------
                Tinh_S_latwc_san = Sophong * 4.5
        End Select
    End Function
    ''' <summary>
    ''' Subtracts a fixed area per type from S_san. Chung cư subtracts nothing, and the
    ''' unlisted-label branch takes the same deduction as Trường học. Nothing stops the result going
    ''' negative when S_san is smaller than the deduction.
    ''' </summary>
    Function Tinh_S_lat_san(ByVal S_san As Decimal, ByVal selectedValue As String) As Decimal
        Select Case selectedValue
            Case "Nhà phố"
                Tinh_S_lat_san = S_san - 12.8
            Case "Biệt thự"
                Tinh_S_lat_san = S_san - 14.4
            Case "Chung cư"
                Tinh_S_lat_san = S_san
            Case "Trường học"
                Tinh_S_lat_san = S_san - 29.160000000000004
            Case "Công cộng"
                Tinh_S_lat_san = S_san - 19.44
            Case Else
                '-----------Thuong mai----------
                Tinh_S_lat_san = S_san - 29.160000000000004
        End Select
    End Function
    ''' <summary>
    ''' Multiplies Sophong by a per-room constant; the unlisted-label branch uses the same constant
    ''' as Nhà phố.
    ''' </summary>
    Function Tinh_S_opwc_san(ByVal Sophong As Decimal, ByVal selectedValue As String) As Decimal
        Select Case selectedValue
            Case "Nhà phố"
                Tinh_S_opwc_san = Sophong * 19.619999999999997
            Case "Biệt thự"
                Tinh_S_opwc_san = Sophong * 21.06
            Case "Chung cư"
                Tinh_S_opwc_san = Sophong * 18.18
            Case "Trường học"
                Tinh_S_opwc_san = Sophong * 29.64
            Case "Công cộng"
                Tinh_S_opwc_san = Sophong * 20.04
            Case Else
                '-----------Thuong mai----------
                Tinh_S_opwc_san = Sophong * 19.619999999999997
        End Select
    End Function
    ''' <summary>
    ''' Residential types add a bedroom term and a WC term of fixed sizes plus a fixed allowance,
    ''' taking room counts from Tinh_so_phong_ngu and Tinh_so_phong_wc under the same label. Schools
    ''' and public buildings instead take a share of S_san and ignore So_tang, while S_san has no
    ''' effect on the other branches. Example for Nhà phố with 3 floors: 4 × 2.64 + 5 × 1.98 + 8.4 =
    ''' 28.86.
    ''' </summary>
    Function Tinh_Cua(ByVal S_san As Decimal, ByVal So_tang As Decimal, ByVal selectedValue As String) As Decimal
        Select Case selectedValue
            Case "Nhà phố"
                Tinh_Cua = Tinh_so_phong_ngu(So_tang, selectedValue) * 2.2 * 1.2 + Tinh_so_phong_wc(So_tang, selectedValue) * 2.2 * 0.9 + 8.399999999999999
            Case "Biệt thự"
                ' Biệt thự uses a 2.2 × 1 WC term and adds a further bedroom term of 1.5 × 1.2 ×
                ' 0.5 = 0.9 per bedroom.
                Tinh_Cua = Tinh_so_phong_ngu(So_tang, selectedValue) * 2.2 * 1.2 + Tinh_so_phong_wc(So_tang, selectedValue) * 2.2 * 1 + 8.399999999999999 + Tinh_so_phong_ngu(So_tang, selectedValue) * 1.5 * 1.2 * 0.5
            Case "Chung cư"
                Tinh_Cua = Tinh_so_phong_ngu(So_tang, selectedValue) * 2.2 * 1 + Tinh_so_phong_wc(So_tang, selectedValue) * 2.2 * 0.8 + 3.9600000000000004 + Tinh_so_phong_ngu(So_tang, selectedValue) * 1.5 * 1.2 * 0.2
            Case "Trường học"
                Tinh_Cua = S_san * 0.23
            Case "Công cộng"
                Tinh_Cua = S_san * 0.25
            Case Else
                '-----------Thuong mai----------
                Tinh_Cua = Tinh_so_phong_ngu(So_tang, selectedValue) * 2.2 * 1.2 + Tinh_so_phong_wc(So_tang, selectedValue) * 2.2 * 0.9 + 8.399999999999999
        End Select
    End Function
    ''' <summary>
    ''' Returns a per-type multiplier. The unlisted-label branch has its own value of 1.15 rather
    ''' than sharing another type's.
    ''' </summary>
    Function Tinh_he_so_thang(ByVal selectedValue As String) As Decimal
        Select Case selectedValue
            Case "Nhà phố"
                Tinh_he_so_thang = 1
            Case "Biệt thự"
                Tinh_he_so_thang = 1.3
            Case "Chung cư"
                Tinh_he_so_thang = 1
            Case "Trường học"
                Tinh_he_so_thang = 1.2
            Case "Công cộng"
                Tinh_he_so_thang = 1.1
            Case Else
                '-----------Thuong mai----------
                Tinh_he_so_thang = 1.15
        End Select
    End Function
    ''' <summary>
    ''' Returns a fixed figure per type with no size input; non-residential and unlisted labels give
    ''' 0.
    ''' </summary>
    Function Tu_bep(ByVal selectedValue As String) As Decimal
        Select Case selectedValue
            Case "Nhà phố"
                Tu_bep = 5.5
            Case "Biệt thự"
                Tu_bep = 8
            Case "Chung cư"
                Tu_bep = 5
            Case "Trường học"
                Tu_bep = 0
            Case "Công cộng"
                Tu_bep = 0
            Case Else
                '-----------Thuong mai----------
                Tu_bep = 0
        End Select
    End Function
    ''' <summary>
    ''' Scales the bedroom count from Tinh_so_phong_ngu, so a one-floor building gives 0 even for
    ''' residential types.
    ''' </summary>
    Function Tu_ao(ByVal So_tang As Decimal, ByVal selectedValue As String) As Decimal
        Select Case selectedValue
            Case "Nhà phố"
                Tu_ao = Tinh_so_phong_ngu(So_tang, selectedValue) * 2.5
            Case "Biệt thự"
                Tu_ao = Tinh_so_phong_ngu(So_tang, selectedValue) * 3
            Case "Chung cư"
                Tu_ao = Tinh_so_phong_ngu(So_tang, selectedValue) * 2.2
            Case "Trường học"
                Tu_ao = 0
            Case "Công cộng"
                Tu_ao = 0
            Case Else
                '-----------Thuong mai----------
                Tu_ao = 0
        End Select
    End Function
    ''' <summary>
    ''' Scales the WC count from Tinh_so_phong_wc; 3 floors of Nhà phố give 5 × 1.5 = 7.5. Only the
    ''' three residential labels give a non-zero value.
    ''' </summary>
    Function Tu_lavabo(ByVal So_tang As Decimal, ByVal selectedValue As String) As Decimal
        Select Case selectedValue
            Case "Nhà phố"
                Tu_lavabo = Tinh_so_phong_wc(So_tang, selectedValue) * 1.5
            Case "Biệt thự"
                Tu_lavabo = Tinh_so_phong_wc(So_tang, selectedValue) * 2
            Case "Chung cư"
                Tu_lavabo = Tinh_so_phong_wc(So_tang, selectedValue) * 1.2
            Case "Trường học"
                Tu_lavabo = 0
            Case "Công cộng"
                Tu_lavabo = 0
            Case Else
                '-----------Thuong mai----------
                Tu_lavabo = 0
        End Select
    End Function
    ''' <summary>
    ''' Counts So_tang × k with no first-floor adjustment, so it differs from Tinh_so_phong_wc: 3
    ''' floors of Nhà phố give 6 here but 5 there. Schools, public and unlisted labels give 0 here,
    ''' not a count.
    ''' </summary>
    Function so_phong_wc(ByVal So_tang As Decimal, ByVal selectedValue As String) As Decimal
        Select Case selectedValue
            Case "Nhà phố"
                so_phong_wc = So_tang * 2
            Case "Biệt thự"
                so_phong_wc = So_tang * 3
            Case "Chung cư"
                so_phong_wc = So_tang * 2
            Case "Trường học"
                so_phong_wc = 0
            Case "Công cộng"
                so_phong_wc = 0
            Case Else
                '-----------Thuong mai----------
                so_phong_wc = 0
        End Select
    End Function
    ''' <summary>
    ''' Encodes the region as a tens value (10 to 70) and the price type as a units value (1 to 5),
    ''' then maps their sum to an id. Unknown region strings use 70 and unknown price-type strings
    ''' use 5, so every input reaches one of the listed sums.
    ''' </summary>
    Function KhuVuc_LoaiDonGia(ByVal selectedKhuVuc As String, ByVal selectedLoaiDon_Gia As String) As Decimal
        Dim KV As Integer
        Select Case selectedKhuVuc
            Case "Hà Nội"
                KV = 10
            Case "Đà Nẵng"
                KV = 20
            Case "TP Hồ Chí Minh"
                KV = 30
            Case "Miền Bắc"
                KV = 40
            Case "Miền Trung"
                KV = 50
            Case "Miền Nam"
                KV = 60
            Case Else
                KV = 70
        End Select

        Dim DonGia As Integer
        Select Case selectedLoaiDon_Gia
            Case "Chỉ giá vật liệu"
                DonGia = 1
            Case "Chỉ giá nhân công"
                DonGia = 2
            Case "Chỉ giá máy"
                DonGia = 3
            Case "Nhân công + Máy"
                DonGia = 4
            Case Else
                DonGia = 5
        End Select

        Dim CHOICEID As Integer
        ' The six named regions map to consecutive blocks of five ids from 10 to 39, in price-type
        ' order; the fallback region maps to 5 to 9. Example: Đà Nẵng with Chỉ giá máy gives 20 +
        ' 3 = 23, hence 17. Since all 35 sums are listed, the result is always between 5 and 39.
        Select Case KV + DonGia
            Case 11
                CHOICEID = 10
            Case 12
                CHOICEID = 11
            Case 13
                CHOICEID = 12
            Case 14
                CHOICEID = 13
            Case 15
                CHOICEID = 14
            Case 21
                CHOICEID = 15
            Case 22
                CHOICEID = 16
            Case 23
                CHOICEID = 17
            Case 24
                CHOICEID = 18
            Case 25
                CHOICEID = 19
            Case 31
                CHOICEID = 20
            Case 32
                CHOICEID = 21
            Case 33
                CHOICEID = 22
            Case 34
                CHOICEID = 23
            Case 35
                CHOICEID = 24
            Case 41
                CHOICEID = 25
            Case 42
                CHOICEID = 26
            Case 43
                CHOICEID = 27
            Case 44
                CHOICEID = 28
            Case 45
                CHOICEID = 29
            Case 51
                CHOICEID = 30
            Case 52
                CHOICEID = 31
            Case 53
                CHOICEID = 32
            Case 54
                CHOICEID = 33
            Case 55
                CHOICEID = 34
            Case 61
                CHOICEID = 35
            Case 62
                CHOICEID = 36
            Case 63
                CHOICEID = 37
            Case 64
                CHOICEID = 38
            Case 65
                CHOICEID = 39
            Case 71
                CHOICEID = 5
            Case 72
                CHOICEID = 6
            Case 73
                CHOICEID = 7
            Case 74
                CHOICEID = 8
            Case 75
                CHOICEID = 9
            Case Else
                '--------- Hien tai------------
        End Select
        Return CHOICEID
    End Function
    '----------Cau kien bê tông lắp ghép lòng mương--------------
    Public Sub Tinh_VK_THEP_BT_Ham(ByVal SoTang As Decimal, ByVal dai As Decimal, ByVal rong As Decimal, ByVal cao As Decimal,
                                     ByRef _KL_van_khuon As Decimal, ByRef _KL_thep As Decimal, ByRef _KL_betong As Decimal)
        ' Converts millimetre inputs to metres, with SoTang as the unit count. Formwork covers two
        ' dai × cao faces per unit, and concrete is rong × dai × cao per unit. Steel reuses
        ' TrongLuong_ThepSan over a dai × cao face with Phix and Phiy of 18, 0.2 spacing both ways
        ' and 2 layers, so rong affects only the concrete.
        _KL_van_khuon = SoTang * 2 * (dai / 1000) * (cao / 1000)
        _KL_betong = SoTang * (rong / 1000) * (dai / 1000) * (cao / 1000)
        ' Example: SoTang 1, dai 2000, rong 200, cao 1000 gives formwork 4 and concrete 0.4. Steel
        ' is 2 × (6 × 2 m and 11 × 1 m, weighed as 23.97 + 21.97) = 91.88.
        _KL_thep = TrongLuong_ThepSan(SoTang, dai / 1000, cao / 1000, 18, 18, 0.2, 0.2, 2)
    End Sub
End Module
