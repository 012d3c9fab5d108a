' Models the slab panels of a tank grid and the reinforcement settings for a slab.
' GenerateFromGrid turns each cell between consecutive X and Y axes into a base panel, and also
' into a lid panel when a lid is requested. GetByType then returns only the panels of one type
' that are still active. Each call to GenerateFromGrid rebuilds the list, so filtering reflects
' only the latest grid.
Namespace BE_NUOC_3D
''' <summary>
''' Dữ liệu từng tấm sàn (theo từng modul)
''' </summary>
Public Class SlabBeCollection
    Public Property Panels As New List(Of SlabBePanel)
    Public Sub GenerateFromGrid(
    ByVal axesX As List(Of WallAxis),
    ByVal axesY As List(Of WallAxis),
    ByVal baseThickness As Double,
    ByVal lidThickness As Double,
    ByVal hasLid As Boolean)

        ' Clearing first makes regeneration replace panels rather than append duplicates, and any
        ' IsActive flags changed since the last call are lost.
        Panels.Clear()

        ' Each axis i is paired with i+1, so 3 X axes and 4 Y axes give 2 × 3 = 6 cells: 6 base
        ' panels, plus 6 lid panels if hasLid. Fewer than two axes on either side yields no
        ' panels.
        For i = 0 To axesX.Count - 2
            For j = 0 To axesY.Count - 2

                ' ===== BASE PANEL =====
                Panels.Add(New SlabBePanel With {
                    .Id = "BASE_" & axesX(i).Id & "_" & axesX(i + 1).Id & "_" & axesY(j).Id & "_" & axesY(j + 1).Id,
                    .SlabType = SlabBeType.Base,
                    .AxisX1 = axesX(i).Id,
                    .AxisX2 = axesX(i + 1).Id,
                    .AxisY1 = axesY(j).Id,
                    .AxisY2 = axesY(j + 1).Id,
                    .Thickness = baseThickness,
                    .IsActive = True
                })

                ' ===== LID PANEL =====
                If hasLid Then
                    ' A lid panel uses the same four axis ids as the base panel in its cell, so
                    ' only the Id prefix and SlabType tell the two apart.
                    Panels.Add(New SlabBePanel With {
                        .Id = "LID_" & axesX(i).Id & "_" & axesX(i + 1).Id & "_" & axesY(j).Id & "_" & axesY(j + 1).Id,
                        .SlabType = SlabBeType.Lid,
                        .AxisX1 = axesX(i).Id,
                        .AxisX2 = axesX(i + 1).Id,
                        .AxisY1 = axesY(j).Id,
                        .AxisY2 = axesY(j + 1).Id,
                        .Thickness = lidThickness,
                        .IsActive = True
                    })
                End If

            Next
        Next

    End Sub

    Public Function GetByType(ByVal t As SlabBeType) As List(Of SlabBePanel)
        ' Returns a new list, so adding to or removing from it leaves Panels unchanged, but the
        ' panel objects in it are the same instances.
        Return Panels.Where(Function(p) p.SlabType = t AndAlso p.IsActive).ToList()
    End Function

End Class

''' <summary>
''' Model Thép riêng cho SÀN (dùng layout chung, giá trị riêng)
''' </summary>
Public Class SlabSteelData

    ' ===== PHẦN DƯỚI =====
    Public Property DK_X As Decimal = 12D
    Public Property a_X As Decimal = 200D

    Public Property DK_Y As Decimal = 12D
    Public Property a_Y As Decimal = 200D

    ' ===== PHẦN TRÊN =====
    Public Property cLOP_TREN As Boolean = False
    Public Property DK_X_TREN As Decimal = 12D
    Public Property a_X_TREN As Decimal = 200D

    Public Property DK_Y_TREN As Decimal = 12D
    Public Property a_Y_TREN As Decimal = 200D

    ' ===== CHUNG =====
    Public Property chonLoaiThep As Integer = 2

    ' ===== THÉP KẾ =====
    Public Property cKHOANG_RAI As Boolean = False
    Public Property cTHEP_KE As Boolean = True
    Public Property DK_KE As Decimal = 12D
    Public Property a_KE As Decimal = 500D
    Public Property L1_KE As Decimal = 100D
    Public Property L2_KE As Decimal = 150D
    Public Property L3_KE As Decimal = 50D

    ''' <summary>
    ''' Every property is a value type and is copied here, so the clone can be edited independently;
    ''' a newly added property must also be copied here or the clone keeps its default.
    ''' </summary>
    Public Function Clone() As SlabSteelData
        Return New SlabSteelData With {
        .DK_X = Me.DK_X,
        .a_X = Me.a_X,
        .DK_Y = Me.DK_Y,
        .a_Y = Me.a_Y,
        .chonLoaiThep = Me.chonLoaiThep,
        .cLOP_TREN = Me.cLOP_TREN,
        .DK_X_TREN = Me.DK_X_TREN,
        .a_X_TREN = Me.a_X_TREN,
        .DK_Y_TREN = Me.DK_Y_TREN,
        .a_Y_TREN = Me.a_Y_TREN,
        .cKHOANG_RAI = Me.cKHOANG_RAI,
        .cTHEP_KE = Me.cTHEP_KE,
        .DK_KE = Me.DK_KE,
        .a_KE = Me.a_KE,
        .L1_KE = Me.L1_KE,
        .L2_KE = Me.L2_KE,
        .L3_KE = Me.L3_KE
    }
    End Function

End Class

End Namespace
