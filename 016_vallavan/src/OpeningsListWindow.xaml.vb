' Lists the wall openings of every wall design and the lid openings of one TankGridSystem in two
' grids, and lets the user edit or delete the selected one. Each row wraps a reference to its
' opening. Edits therefore go through OpeningEditWindow straight into that object. Deletes remove
' it from the grid system's own collections. After any change LoadRows rebuilds both grids from
' the grid system.
Imports System.Windows
Imports vallavan.BE_NUOC_3D

Public Class OpeningsListWindow

    ''' <summary>
    ''' The numeric properties read from Opening on each access, so they show the opening's current
    ''' values; WallDictKey keeps the WallDesigns key needed to reach the owning list on delete.
    ''' </summary>
    Public Class WallOpeningRow
        Public Property TenTuong As String
        Public Property WallDictKey As String
        Public Property Opening As WallOpeningData
        Public ReadOnly Property PosAlongWall As Double
            Get
                Return Opening.PosAlongWall
            End Get
        End Property
        Public ReadOnly Property ZHeight As Double
            Get
                Return Opening.ZHeight
            End Get
        End Property
        Public ReadOnly Property Width As Double
            Get
                Return Opening.Width
            End Get
        End Property
        Public ReadOnly Property Height As Double
            Get
                Return Opening.Height
            End Get
        End Property
    End Class

    Public Class LidOpeningRow
        Public Property Opening As SlabOpeningData
        Public ReadOnly Property X As Double
            Get
                Return Opening.X
            End Get
        End Property
        Public ReadOnly Property Y As Double
            Get
                Return Opening.Y
            End Get
        End Property
        Public ReadOnly Property Width As Double
            Get
                Return Opening.Width
            End Get
        End Property
        Public ReadOnly Property Height As Double
            Get
                Return Opening.Height
            End Get
        End Property
    End Class


    ''' <summary>
    ''' Both grids are views over this model's WallDesigns and LidOpenings, and deletions change
    ''' those collections directly.
    ''' </summary>
    Private _grid As TankGridSystem

    Public Sub New(grid As TankGridSystem)
        InitializeComponent()
        _grid = grid
        LoadRows()
    End Sub

    Private Sub LoadRows()
        ' Trường hợp tường bể
        Dim wallRows As New List(Of WallOpeningRow)()
        ' A design with no openings adds no rows, and two openings on the same wall get the same
        ' TenTuong and WallDictKey.
        For Each kvp In _grid.WallDesigns
            Dim design = kvp.Value
            For Each opening In design.WallOpenings
                wallRows.Add(New WallOpeningRow With {
                .TenTuong = design.Ten_V,
                .WallDictKey = kvp.Key,
                .Opening = opening
            })
            Next
        Next
        ' New lists are assigned on every call, so the grid rebinds fully; a plain List(Of T)
        ' raises no change notifications.
        Me.dgWallOpenings.ItemsSource = wallRows

        ' Trường hợp nắp bể
        Dim lidRows As New List(Of LidOpeningRow)()
        For Each opening In _grid.LidOpenings
            lidRows.Add(New LidOpeningRow With {.Opening = opening})
        Next
        Me.dgLidOpenings.ItemsSource = lidRows
    End Sub

    ' ===== TƯỜNG BỂ =====

    Private Sub dgWallOpenings_SelectionChanged(sender As Object, e As Controls.SelectionChangedEventArgs)
        ' Edit and delete are enabled only while a row is selected; the click handlers still guard
        ' against Nothing.
        Dim sel = Me.dgWallOpenings.SelectedItem IsNot Nothing
        Me.btnEditWall.IsEnabled = sel
        Me.btnDeleteWall.IsEnabled = sel
    End Sub

    Private Sub btnEditWall_Click(sender As Object, e As RoutedEventArgs)
        Dim row = TryCast(Me.dgWallOpenings.SelectedItem, WallOpeningRow)
        If row Is Nothing Then Return

        Dim win As New OpeningEditWindow("Wall", wallData:=row.Opening)
        win.Owner = Me
        ' The dialog wrote into row.Opening itself, so a reload is all that is needed to show the
        ' new values; Cancel leaves the list as it was.
        If win.ShowDialog() = True AndAlso win.Saved Then
            LoadRows()
        End If
    End Sub

    Private Sub btnDeleteWall_Click(sender As Object, e As RoutedEventArgs)
        Dim row = TryCast(Me.dgWallOpenings.SelectedItem, WallOpeningRow)
        If row Is Nothing Then Return

        If MessageBox.Show($"Xóa ô thủng này khỏi {row.TenTuong}?", "Xác nhận",
                           MessageBoxButton.YesNo, MessageBoxImage.Question) <> MessageBoxResult.Yes Then Return
        ' Finds the owning design by the stored key and removes this opening from its list.
        Me._grid.WallDesigns(row.WallDictKey).WallOpenings.Remove(row.Opening)
        LoadRows()
    End Sub

    ' ===== NẮP BỂ =====
    Private Sub dgLidOpenings_SelectionChanged(sender As Object, e As Controls.SelectionChangedEventArgs)
        Dim sel = Me.dgLidOpenings.SelectedItem IsNot Nothing
        Me.btnEditLid.IsEnabled = sel
        Me.btnDeleteLid.IsEnabled = sel
    End Sub

    Private Sub btnEditLid_Click(sender As Object, e As RoutedEventArgs)
        Dim row = TryCast(Me.dgLidOpenings.SelectedItem, LidOpeningRow)
        If row Is Nothing Then Return

        Dim win As New OpeningEditWindow("Lid", lidData:=row.Opening)
        win.Owner = Me
        If win.ShowDialog() = True AndAlso win.Saved Then
            LoadRows()
        End If
    End Sub

    Private Sub btnDeleteLid_Click(sender As Object, e As RoutedEventArgs)
        Dim row = TryCast(Me.dgLidOpenings.SelectedItem, LidOpeningRow)
        If row Is Nothing Then Return

        If MessageBox.Show("Xóa ô thủng nắp bể này?", "Xác nhận",
                           MessageBoxButton.YesNo, MessageBoxImage.Question) <> MessageBoxResult.Yes Then Return
        ' Removes the selected opening from the grid system's lid list, then rebuilds both grids.
        Me._grid.LidOpenings.Remove(row.Opening)
        LoadRows()
    End Sub

    Private Sub btnClose_Click(sender As Object, e As RoutedEventArgs)
        Me.Close()
    End Sub

End Class
