''' <summary>
''' The beam types that the plug-in's beam code declares and 003's molSYS_TYPE lacks; the rest of
''' the module is 003_ReinforcedConcreteBeam/src/molSYS_TYPE.vb, built into this assembly too.
''' </summary>
Partial Module molSYS_TYPE
    ''' <summary>One picked beam: plan number and beam number, both from 1 (frmMain1 fills ID_Array).</summary>
    Structure ID_info
        Dim A_Plan_ID As Integer
        Dim B_Beam_ID As Integer
        Sub New(ByVal Plan_ID As Integer, ByVal Beam_ID As Integer)
            A_Plan_ID = Plan_ID
            B_Beam_ID = Beam_ID
        End Sub
    End Structure
    ''' <summary>One distinct beam cross-section: size, slab, bars, stirrups and spacers at a point (molDraw.Get_Section_Serial).</summary>
    Structure Section_Serial_Info
        Dim A_Section As Section_Info
        Dim B_Slab As Slab_Serial_Info
        Dim C_Bar As Section_Bar_Info
        Dim D_Stirrup As Stirrup_Serial_Info
        Dim E_Bar_Typical_Mid As Section_Typical_Mid_Info
        Dim F_CONKE As CONKE_Section_Serial_Info
        Dim G_BarCapacity_ID As Integer
    End Structure
    ''' <summary>Support types of Support_Info.A_Type, as molSYS_VAR's SYS_ID_SUPPORT_TYPE_* (molDraw draws each).</summary>
    Enum Node
        Columnn = SYS_ID_SUPPORT_TYPE_01_COLUMN
        Wall_Start = SYS_ID_SUPPORT_TYPE_02_WALL
        Sticker_Right = SYS_ID_SUPPORT_TYPE_03_WALL2
        Rib_HSpandrel = SYS_ID_SUPPORT_TYPE_04_BEAM
        Rib_HSticker_Cantilever = SYS_ID_SUPPORT_TYPE_05_CONSOLE
        Capp = SYS_ID_SUPPORT_TYPE_06_FREE
        Footing = SYS_ID_SUPPORT_TYPE_07_COLUMN_TOP
    End Enum
    ''' <summary>Layer of an added bottom bar (Bar_Add_Info.D_Loc): first layer, second layer, mid-span.</summary>
    Enum Bar_Add_Location_Enum
        L_Bottom = 1
        L_Top = 2
        L_Mid = 3
    End Enum
    ''' <summary>Bars of one group crossing a section: their labels (ArrayList of Integer), diameter and count.</summary>
    Structure Bar_Info
        Dim A_Label As ArrayList
        Dim B_Fi As Integer
        Dim C_Quantity As Integer
    End Structure
    ''' <summary>Main (I), added middle (M), left (K), right (K3) and typical (T) bars of one face.</summary>
    Structure Section_Bar_Layer_Info
        Dim A_IBar As Bar_Info
        Dim B_MBar As Bar_Info
        Dim C_KBar As Bar_Info
        Dim D_K3Bar As Bar_Info
        Dim E_TBar As Bar_Info
    End Structure
    Structure Section_Bar_Info
        Dim A_Top As Section_Bar_Layer_Info
        Dim B_Bottom As Section_Bar_Layer_Info
    End Structure
    ''' <summary>A stirrup at a section: label, diameter and the spacings (ArrayList) met there.</summary>
    Structure Section_Stirup_Info
        Dim A_Label As Integer
        Dim B_Fi As Integer
        Dim C_A1 As ArrayList
    End Structure
    Structure Stirrup_Serial_Info
        Dim A_Type_ID As Integer
        Dim B_Main_Stirrup As Section_Stirup_Info
        Dim C_Add_Stirrup As Section_Stirup_Info
    End Structure
    ''' <summary>Labels (ArrayLists) of the mid-height side bars and their links at a section.</summary>
    Structure Section_Typical_Mid_Info
        Dim A_Bar_Label As ArrayList
        Dim B_Stirrup_Label As ArrayList
        Dim C_Layer_Quantity As Integer
    End Structure
    ''' <summary>Section numbers labelled at the start, middle and end of a span.</summary>
    Structure Section_Label_Info
        Dim A_SNode As Integer
        Dim B_MNode As Integer
        Dim C_ENode As Integer
    End Structure
    Structure Bar_Typical_Mid_Info
        Dim A_Bar_Label As Integer
        Dim B_Stirrup_Label As Integer
        Dim C_Layer_Quantity As Integer
        Dim D_SNode As Integer
        Dim E_ENode As Integer
        Dim F_Shape As Bar_Shape_Info
    End Structure
    Structure Bar_Typical_Top_Info
        Dim A_Label As Integer
        Dim B_Status As Boolean
        Dim C_Fi As Integer
        Dim D_Quantity As Integer
        Dim E_Shape As Bar_Shape_Info
    End Structure
    ''' <summary>Spacer bars (con kê) of a span, at its start node.</summary>
    Structure CONKE_Span_Serial_Info
        Dim A_SNode As CONKE_Section_Serial_Info
        Dim B_MNode As CONKE_Section_Serial_Info
        Dim C_ENode As CONKE_Section_Serial_Info
    End Structure
    Structure CONKE_Section_Serial_Info
        Dim A_Top As CONKE_Info
        Dim B_Top2 As CONKE_Info
        Dim C_Bottom As CONKE_Info
        Dim D_Bottom2 As CONKE_Info
    End Structure
    Structure CONKE_Info
        Dim A_Label As Integer
        Dim B_Status As Boolean
        Dim C_Fi As Integer
        Dim D_A1 As Integer
        Dim E_L1 As Decimal
    End Structure
    ''' <summary>The plug-in's beam settings (molFile's Config_Info record) hold these beside 003's fields.</summary>
    Partial Structure Config_Typical_Info
        Dim M_Typical_Bar_Div_Bottom As Integer
        Dim N_Typical_Bar_Div_Top_1 As Integer
        Dim O_Typical_Bar_Div_Top_2 As Integer
        Dim P_Typical_Bar_Div_Top_3 As Integer
        Dim Q_Hoop_Min_Len As Integer
        Dim R_No_ConKe As Boolean
        Dim E_Typical_Mid_H As Integer
    End Structure
    Partial Structure Config_MISC_Info
        Dim C_Lop_be_tong_norlazo_ve As Decimal
    End Structure
End Module
