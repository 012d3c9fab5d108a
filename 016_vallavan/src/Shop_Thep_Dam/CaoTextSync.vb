Imports Autodesk.AutoCAD.Runtime

Namespace Shop_Thep_Dam
Public Module CaoTextSync
    Private Const APP As String = "VALLAVAN.MBD"
    Private Const SEC As String = "ShopThep.Chung"
    Private Const KEY As String = "CaoTextGhiChu"
    ''' <summary>
    ''' Re-entry guard. Setting the other panel's Text raises its TextChanged, which calls OnChanged
    ''' again. While this is True, that nested call returns at once instead of bouncing back.
    ''' </summary>
    Private _syncing As Boolean = False

    Public Function LayChung() As String
        Try
            ' A read failure gives "", the same as a missing key.
            Return GetSetting(APP, SEC, KEY, "")
        Catch
            Return ""
        End Try
    End Function

    Public Sub LuuChung(val As String)
        Try
            SaveSetting(APP, SEC, KEY, val)
        Catch
        End Try
    End Sub

    ' fromShop=True nếu được gọi từ Shop Thép, False nếu từ Tạo Thép
    Public Sub OnChanged(val As String, fromShop As Boolean)
        If _syncing Then Return
        ' Empty text is neither saved nor copied, so clearing one box leaves the other as it was.
        If String.IsNullOrEmpty(val) Then Return
        _syncing = True
        Try
            LuuChung(val)
            If fromShop Then
                ' Cập nhật ô Cao Text trong Tạo Thép (không fire event TextChanged vì _syncing=True)
                Dim pal = Global.vallavan.Tao_Thep.MyCommands._TaoThepWPF
                If pal IsNot Nothing AndAlso pal.caotextghichu IsNot Nothing Then
                    ' Writes only on a real difference, so the panel is not touched when it
                    ' already matches.
                    If pal.caotextghichu.Text <> val Then
                        pal.caotextghichu.Text = val
                    End If
                End If
            Else
                ' Cập nhật ô Chiều cao text trong Shop Thép Settings
                Dim pal = MyCommands._ShopThepSettingsWPF
                If pal IsNot Nothing AndAlso pal.tbChieuCaoText IsNot Nothing Then
                    If pal.tbChieuCaoText.Text <> val Then
                        pal.tbChieuCaoText.Text = val
                    End If
                End If
            End If
        Catch
        Finally
            ' Reset in Finally so an error in either branch cannot leave syncing switched off for
            ' good.
            _syncing = False
        End Try
    End Sub
End Module
End Namespace
