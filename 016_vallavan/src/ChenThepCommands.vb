Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime

''' <summary>
''' The commands that ChenThepWPF's buttons send (CDD_VALLAVAN, KHT_VALLAVAN, CTD_VALLAVAN). The
''' window stores its boxes in sys_ChenThep before it sends them; each command asks for its points
''' and draws through cls_ChenThep.
''' </summary>
Public Module ChenThepCommands
    Public sys_ChenThep As New cls_ChenThepInfo

    ''' <summary>
    ''' "Vẽ thép": main bars (and, when laid both ways with "Có đai", the stirrup) in the picked
    ''' rectangle. SL_A is the layout: 1 both ways (SLX x SLY), 2 along X, 3 along Y at spacing A.
    ''' </summary>
    <CommandMethod("CDD_VALLAVAN")>
    Public Sub ChenThepDocDai()
        Dim pts = cls_ChenThep.GetTwoPoints()
        If pts Is Nothing OrElse pts.Count < 2 Then Return
        With sys_ChenThep
            cls_ChenThep.Chen_Thep_Doc_Dai(pts(0), pts(1), .TenCK, .KHThep, .SLCK, .H, .LoaiThep, .DK, .SL_A, .SLX, .SLY, .A, .SoLe, .CoDai,
                                           .LoaiDai, Val(.KHDai), .DK_Dai, Val(.a_Dai), .bv, .MocThep)
        End With
    End Sub

    ''' <summary>
    ''' "Vẽ đai": one tie of the kind LoaiDai names (the order of ChenThepWPF's list) in the picked
    ''' rectangle; a_Dai is a count or "length/spacing" (ChenThepWPF.XuLyGiaTri).
    ''' </summary>
    <CommandMethod("CTD_VALLAVAN")>
    Public Sub ChenThepDai()
        Dim pts = cls_ChenThep.GetTwoPoints()
        If pts Is Nothing OrElse pts.Count < 2 Then Return
        With sys_ChenThep
            Dim sl = ChenThepWPF.XuLyGiaTri(.a_Dai & "")
            Select Case CInt(.LoaiDai)
                Case 1 : cls_ChenThep.ChenThepDaiMoc(pts(0), pts(1), .TenCK, .SLCK, .KHDai, .DK_Dai, sl, .bv, .DK, .ChonBT_Thep)
                Case 2 : cls_ChenThep.Thep_Thang(pts(0), pts(1), .TenCK, .SLCK, .KHDai, .DK_Dai, sl, .bv, .DK, .ChonBT_Thep)
                Case 3 : cls_ChenThep.Thep_HaiDauMoc(pts(0), pts(1), .TenCK, .SLCK, .KHDai, .DK_Dai, sl, .bv, .DK, .ChonBT_Thep)
                Case 4 : cls_ChenThep.Thep_MotDauMoc(pts(0), pts(1), .TenCK, .SLCK, .KHDai, .DK_Dai, sl, .bv, .DK, .ChonBT_Thep)
                Case Else : cls_ChenThep.ChenThepDaiVuong(pts(0), pts(1), .TenCK, .SLCK, .KHDai, .DK_Dai, sl, .bv, .DK, .ChonBT_Thep)
            End Select
        End With
    End Sub

    ''' <summary>
    ''' "Vẽ ghi chú": the label of a picked bar, with the count the last "Vẽ thép" drew (the
    ''' perimeter of SLX x SLY, halved per mark when staggered) or the spacing A for one direction.
    ''' </summary>
    <CommandMethod("KHT_VALLAVAN")>
    Public Sub KyHieuThep()
        Dim id As ObjectId = ObjectId.Null
        Dim pts = cls_ChenThep.GetThreePoints(id)
        If pts Is Nothing OrElse pts.Count < 3 Then Return
        With sys_ChenThep
            Dim noidung As String
            If .SL_A = 1 Then
                Dim sl = (.SLX + .SLY) * 2 - 4
                If .SoLe = 1 Then sl /= 2
                noidung = sl & "%%c" & .DK
            Else
                noidung = "%%c" & .DK & "a" & .A
            End If
            cls_ChenThep.KyhieuThep_Xdata(pts(0).X, pts(0).Y, pts(1).X, pts(1).Y, pts(2).X, pts(2).Y, noidung, .KHThep,
                                          Shop_Thep_Dam.SteelItemExts.cao_chu_form_tao_thep(), 0, 0, id)
        End With
    End Sub
End Module
