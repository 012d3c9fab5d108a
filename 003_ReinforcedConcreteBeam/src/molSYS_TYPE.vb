''' <summary>
''' Declares the value-type records that describe a beam design: configuration groups, plan and beam
''' headers, spans, supports, sections, rebar counts, bar shapes and stirrups. Records nest field by
''' field: Config_Info gathers four config groups, Span_Info holds a Section_Info and a
''' Slab_Serial_Info, and every bar and stirrup record embeds a Bar_Shape_Info. Because these are
''' Structures, assignment copies the whole record, so a record read from a global array into a
''' local variable must be written back before the array sees any change. Fields start as 0, False
''' or Nothing until set.
''' </summary>
Module molSYS_TYPE

	Structure Config_Parameter_Info
		Dim A_Stirrup_Fi As Integer
		Dim B_Stirrup_Type_ID_4THANH As Integer
		Dim C_Stirrup_Type_ID_5THANH As Integer
		Dim D_Stirrup_Phan_bo_deu_A As Integer
		Dim E_Stirrup_Phan_bo_14_A1 As Integer
		Dim F_Stirrup_Phan_bo_14_A2 As Integer
		Dim G_Bar_Add_Bottom_SType_EType As Integer
	End Structure

	Structure Config_Lo_Info
		Dim A_Lov_Top As Integer
		Dim B_Lov_Bottom As Integer
		Dim C_Loc_Top As Integer
		Dim D_Loc_Bottom As Integer
		Dim E_Lod_Top As Integer
		Dim F_Lod_Bottom As Integer
		Dim G_Lo_Add As Integer
		Dim H_Cach_tinh_neo As Integer
	End Structure
	Structure Config_Thongke_Info
		Dim A_Chieu_dai_noi_chong As Integer
		Dim B_The_tich_tru_San As Boolean
	End Structure
	Structure Config_Typical_Info
		Dim A_CONKE_Fi As Integer
		Dim B_CONKE_A As Integer
		Dim C_Typical_Top_Fi As Integer
		Dim D_Typical_Top_Len As Integer
		Dim E_Typical_Mid_Fi As Integer
		Dim F_Typical_Mid_A As Integer
		Dim G_Typical_Mid_Len As Integer
		Dim H_Typical_Mid_Stirrup_Fi As Integer
		Dim I_Typical_Mid_Stirrup_A As Integer
		Dim K_Stirrup_Sub_Fi As Integer
		Dim L_Stirrup_Sub_A As Integer
		Dim M_Typical_Bar_Bottom_Div As Integer
		Dim N_Hoop_Min_Len As Integer
	End Structure
	Structure Config_MISC_Info
		Dim A_Ty_le_mat_cat_doc As Integer
		''' <summary>
		''' VBFixedString only tells the VB file functions such as FilePut and FileGet to treat the
		''' string as fixed width, one character here; assignment in code neither pads nor cuts the
		''' value.
		''' </summary>
		<VBFixedString(1)> Dim B_A_Symbol As String
	End Structure
	''' <summary>
	''' Config_Parameter_Info is not one of these four groups and is held in its own global beside
	''' this one.
	''' </summary>
	Structure Config_Info
		Dim A_Config_Lo As Config_Lo_Info
		Dim B_Config_Typical As Config_Typical_Info
		Dim C_Config_Thong_ke As Config_Thongke_Info
		Dim D_Config_MISC As Config_MISC_Info
	End Structure
	Structure Config_Bar_Capacity_Info
		Dim A_B As Integer
		Dim B_Bar_Capacity_Case As Integer
	End Structure
	Structure Axis_Label_Info
		<VBFixedString(10)> Dim A_Axis_Label As String
		Dim B_Enable As Boolean
	End Structure
	''' <summary>
	''' Span sizes are Decimal while STR_BEAM_DIM_SUP_INFO below uses Integer, so moving a
	''' fractional value from one to the other rounds it.
	''' </summary>
	Structure STR_BEAM_DIM_SPAN_INFO
		Dim A_L As Decimal 'Chiều dài dầm
		Dim B_B As Decimal 'Bề rộng
		Dim C_H As Decimal 'Chiều cao
		Dim D_Dx As Decimal 'Khoảng cách giữa điểm đầu dầm và điểm giữa nhịp
	End Structure

	Structure STR_BEAM_DIM_SUP_INFO
		Dim A_B As Integer
		Dim B_Dx As Integer
	End Structure
	''' <summary>
	''' Fixed widths of 50 and 6 characters apply when the record goes through the VB file
	''' functions.
	''' </summary>
	Structure PLAN_INFO
		<VBFixedString(50)> Dim A_Label As String
		<VBFixedString(6)> Dim B_CODE As String
		Dim C_Level As Decimal
		Dim D_Beam_Num As Integer
	End Structure

	''' <summary>
	''' Besides its own 10- and 6-character fields, the nested E_Axis_Label carries a further
	''' 10-character label and an enable flag.
	''' </summary>
	Structure Beam_General_Info
		<VBFixedString(10)> Dim A_Label As String
		<VBFixedString(6)> Dim B_CODE As String
		Dim C_Quantity As Integer '4.1 = 01 DAM LAP LAI
		Dim D_EL As Decimal
		Dim E_Axis_Label As Axis_Label_Info
		Dim F_Full_Beam As Boolean 'False: Dầm ngắn True: Dầm dài
	End Structure
	Structure Slab_Info
		Dim A_Enable As Boolean
		Dim B_Hf As Decimal
		Dim C_Cf As Decimal
	End Structure
	''' <summary>
	''' Each side keeps its own A_Enable flag, so one side can be switched off while the other is
	''' kept.
	''' </summary>
	Structure Slab_Serial_Info
		Dim A_Left As Slab_Info 'BEN KIA
		Dim B_Right As Slab_Info 'BEN NAY
	End Structure
	Structure Section_Info
		Dim A_B As Decimal
		Dim B_H As Decimal
		Dim C_Dx As Decimal
		Dim D_Dy As Decimal
	End Structure
	Structure Span_Info
		Dim A_Lenght As Decimal
		Dim B_Section As Section_Info
		Dim C_Slab As Slab_Serial_Info
		Dim D_SubPoint_Num As Integer
		Dim E_BarCapacity_ID As Integer
	End Structure
	Structure Support_Info
		Dim A_Type As Integer
		Dim B_Section As Section_Info
		<VBFixedString(15)> Dim C_Axis_Label As Axis_Label_Info
		Dim D_Has_Stirrup_Typical As Boolean
		Dim E_Stirrup_Typical_Num As Integer
	End Structure

	''' <summary>
	''' Eight plain Integer counters make up one group.
	''' </summary>
	Structure Rebar_Serial_Info
		Dim A_n As Integer
		Dim B_i As Integer
		Dim C_m As Integer
		Dim D_j As Integer
		Dim E_k As Integer
		Dim F_t As Integer
		''' <summary>
		''' In VB.NET both G_k3 and H_t3 take the As Integer type, so this line declares two Integer
		''' fields.
		''' </summary>
		Dim G_k3, H_t3 As Integer

	End Structure
	Structure Section_Rebar_Info
		Dim A_Top As Rebar_Serial_Info
		Dim B_Bottom As Rebar_Serial_Info
	End Structure

	''' <summary>
	''' Three nodes, each with a top and a bottom group, give six Rebar_Serial_Info records, which
	''' is 48 integers per entry.
	''' </summary>
	Structure Beam_Rebar_Info
		Dim A_SNode As Section_Rebar_Info
		Dim B_MNode As Section_Rebar_Info
		Dim C_ENode As Section_Rebar_Info
	End Structure
	''' <summary>
	''' One shape layout serves main bars, added bars and stirrups: an integer A_Type with Decimal
	''' coordinates and lengths.
	''' </summary>
	Structure Bar_Shape_Info
		Dim A_Type As Integer
		Dim B_X1 As Decimal
		Dim C_X2 As Decimal
		Dim D_Y1 As Decimal
		Dim E_Y2 As Decimal
		Dim F_Y3 As Decimal
		Dim G_Xt1 As Decimal
		Dim H_Xt2 As Decimal
		Dim I_L1 As Decimal
		Dim J_L2 As Decimal
	End Structure
	Structure Bar_Main_Info
		Dim A_Label As Integer 'Mã số
		Dim B_Fi As Integer 'Đường kính
		Dim C_Quantity As Integer 'Số lượng
		Dim D_SNode As Integer 'Vị trí trên gối đầu
		Dim E_ENode As Integer 'Vị trí trên gối cuối
		Dim F_Shape As Bar_Shape_Info
	End Structure

	''' <summary>
	''' Unlike Bar_Main_Info this record has D_Loc and a separate type for each end (F_SType,
	''' H_EType), and its shape field is I_Shape.
	''' </summary>
	Structure Bar_Add_Info
		Dim A_Label As Integer 'Mã sối
		Dim B_Fi As Integer 'Đường kính
		Dim C_Quantity As Integer 'Số lượng
		Dim D_Loc As Integer 'Vị trí, lớp 1 hay lớp 2
		Dim E_SNode As Integer 'Tính từ gối bên này
		Dim F_SType As Integer 'Tựa trên đầu
		Dim G_ENode As Integer 'Tính từ gối bên này
		Dim H_EType As Integer 'Tựa trên đầu cuối
		Dim I_Shape As Bar_Shape_Info
	End Structure
	''' <summary>
	''' The values 1 and 2 named in the C_Distr_Type comment are the same as
	''' SYS_ID_STIRRUP_PHANBO_01_DEU and SYS_ID_STIRRUP_PHANBO_02_14. A stirrup also carries a
	''' second label and shape in H_Sub_Label and I_Sub_Shape.
	''' </summary>
	Structure Stirrup_Info
		Dim A_Label As Integer
		Dim B_Fi As Integer
		Dim C_Distr_Type As Integer '1: STRUP_DECU. 2: 1/4
		Dim D_A1 As Decimal 'Cự ly đai, đoạn a1
		Dim E_A2 As Decimal 'Cự ly đai, đoạn a2
		Dim F_Type_ID As Integer
		Dim G_Shape As Bar_Shape_Info

		Dim H_Sub_Label As Integer
		Dim I_Sub_Shape As Bar_Shape_Info
	End Structure
	''' <summary>
	''' One section gathers geometry, slab data, nine Bar_Main_Info slots and one Stirrup_Info, so a
	''' copy of it carries all of these at once.
	''' </summary>
	Structure Beam_Section_Info
		Dim A_SectionNum As Integer
		Dim B_L As Decimal
		Dim C_Section As Section_Info
		Dim D_Slab As Slab_Serial_Info

		Dim E_Bar_Main_Top As Bar_Main_Info
		Dim F_Bar_Main_Bottom As Bar_Main_Info
		Dim G_Bar_Add_Top_M As Bar_Main_Info
		Dim H_Bar_Add_Top_K As Bar_Main_Info
		Dim I_Bar_Add_Bottom_K As Bar_Main_Info
		Dim K_Bar_Top_Typical As Bar_Main_Info
		Dim L_Bar_Mid_Typical As Bar_Main_Info 'Chưa dùng
		Dim M_Stirrup As Stirrup_Info
		Dim N_Stirrup_Mid_Typical As Bar_Main_Info
		Dim P_CONKE As Bar_Main_Info
		Dim Q_BarCapacity_ID As Integer
	End Structure

	Structure SubPoint_Info
		Dim A_Type As Integer
		Dim B_X As Decimal 'khoang cach tu den duong tam goi ben phai
		Dim C_Section As Section_Info

		Dim D_Has_Typical As Boolean
		Dim E_Typical_Type As Integer
		Dim F_Bar_Num As Integer
		Dim G_Bar_Fi As Integer

	End Structure
	''' <summary>
	''' ArrayList fields are references and start as Nothing, so each must be set with New ArrayList
	''' before Add; copying this structure copies only the references, and both copies then share
	''' the same lists.
	''' </summary>
	Structure Bar_Capacity_Info
		Dim A_Capacity As Integer
		Dim B_Main_Bottom_Quantity As ArrayList
		Dim C_Add_Bottom_Loc1_Quantity As ArrayList
		Dim D_Add_Bottom_Loc2_Quantity As ArrayList
		Dim E_Main_Top_Quantity As ArrayList
		Dim F_Add_Top_Loc1_Quantity As ArrayList
		Dim G_Add_Top_Loc2_Quantity As ArrayList
	End Structure
End Module
