' Holds one pile cap design as a flat, mutable record of dozens of numeric and flag settings, each
' defaulting from its property initializer, plus a list of PilePosition points and a list of
' ColumnData entries. CreateDefault builds a starting design tagged with a key, holding four piles
' and one column. CopyDesignFrom overwrites one design with another's values but keeps its own
' Label. It rebuilds both lists from new objects, so the two designs share no list or element
' afterwards.
Namespace KHUNG_BTCT_3D
    Public Class PilecapDesignData

        ''' <summary>
        ''' Label is the one property CopyDesignFrom leaves untouched, and CreateDefault sets it
        ''' from its key.
        ''' </summary>
        Public Property Label As String = ""

        Public Property SoCanh As Integer = 1
        Public Property PhuongVe As Integer = 4
        Public Property PhuongChinh As Integer = 2
        Public Property Lx As Integer = 1500
        Public Property Ly As Integer = 1500
        Public Property Lx1 As Integer = 400
        Public Property Ly1 As Integer = 400
        Public Property H As Integer = 800
        Public Property HCoCot As Integer = 1500
        Public Property PileShape As Integer = 1
        Public Property PileSize As Integer = 200
        Public Property IsXSection As Boolean = False
        Public Property IsLapAtBottom As Boolean = True
        Public Property LapLength As Integer = 30
        Public Property Ht As Integer = 4200
        ''' <summary>
        ''' El, TCaoDoNen and TCaoDoTN are Decimal while the other sizes are Integer, so they can
        ''' hold fractional values such as the -1.1 default here.
        ''' </summary>
        Public Property El As Decimal = -1.1D
        Public Property SlckDaiMong As Integer = 1
        Public Property TCaoDoNen As Decimal = -50
        Public Property TCaoDoTN As Decimal = -600

        ''' <summary>
        ''' All four flags start True; each pairs with the Beam X, B and H trio carrying the
        ''' matching suffix l, r, u or d.
        ''' </summary>
        Public Property IsHaveBeamLeft As Boolean = True
        Public Property IsHaveBeamRight As Boolean = True
        Public Property IsHaveBeamUp As Boolean = True
        Public Property IsHaveBeamDown As Boolean = True
        Public Property BeamXl As Integer = 0
        Public Property BeamBl As Integer = 220
        Public Property BeamHl As Integer = 500
        Public Property BeamXr As Integer = 0
        Public Property BeamBr As Integer = 220
        Public Property BeamHr As Integer = 550
        Public Property BeamXu As Integer = 0
        Public Property BeamBu As Integer = 220
        Public Property BeamHu As Integer = 500
        Public Property BeamXd As Integer = 0
        Public Property BeamBd As Integer = 220
        Public Property BeamHd As Integer = 500
        ''' <summary>
        ''' Both lists start empty and separate for each new instance, so CreateDefault can add to
        ''' them directly; CopyDesignFrom replaces them with new lists rather than filling these.
        ''' </summary>
        Public Property Piles As New List(Of PilePosition)
        Public Property Columns As New List(Of ColumnData)
        ''' <summary>
        ''' These share member names with each ColumnData in Columns, but nothing keeps the two in
        ''' step; CopyDesignFrom copies each set separately.
        ''' </summary>
        Public Property ColShape As Integer = 1
        Public Property ColCx As Integer = 300
        Public Property ColCy As Integer = 300
        Public Property ColX As Integer = 0
        Public Property ColY As Integer = 0
        Public Property ColNcx As Integer = 2
        Public Property ColNcy As Integer = 2
        Public Property ColIsSingle As Boolean = True
        Public Property ColF1 As Integer = 22
        Public Property ColSh1 As Integer = 9
        Public Property ColF2 As Integer = 22
        Public Property ColSh2 As Integer = 9
        Public Property ColF3 As Integer = 6
        Public Property ColA3 As Integer = 400
        Public Property ColSh3 As Integer = 10

        Public Property IsHaveTopBar As Boolean = False
        Public Property IsHaveMidBar As Boolean = False
        Public Property IsHaveTypicalBar As Boolean = False
        Public Property IsHaveBasementFloor As Boolean = False
        Public Property Fxb As Integer = 10
        Public Property Axb As Integer = 150
        Public Property Shxb As Integer = 1
        Public Property Fyb As Integer = 10
        Public Property Ayb As Integer = 200
        Public Property Shyb As Integer = 2
        Public Property Fxt As Integer = 14
        Public Property Axt As Integer = 150
        Public Property Shxt As Integer = 3
        Public Property Fyt As Integer = 14
        Public Property Ayt As Integer = 200
        Public Property Shyt As Integer = 4
        Public Property Fm As Integer = 12
        Public Property Am As Integer = 400
        Public Property Shm As Integer = 5
        Public Property Ft As Integer = 10
        Public Property At As Integer = 800
        Public Property Sht As Integer = 6
        Public Property Sht2 As Integer = 7
        Public Property Sht3 As Integer = 8
        Public Property Sht4 As Integer = 9
        Public Property BendLength As Integer = 200
        Public Property BasementFloorThick As Integer = 400

        ''' <summary>
        ''' Scalars are assigned straight from src. A Nothing src fails on the first read, before
        ''' anything changes. A Nothing src.Piles or src.Columns fails only after every scalar has
        ''' already been overwritten.
        ''' </summary>
        Public Sub CopyDesignFrom(src As PilecapDesignData)
            ' Label is saved first and written back last, so the design keeps its own name while
            ' everything else comes from src.
            Dim keepLabel = Label
            SoCanh = src.SoCanh
            PhuongVe = src.PhuongVe
            PhuongChinh = src.PhuongChinh
            Lx = src.Lx
            Ly = src.Ly
            Lx1 = src.Lx1
            Ly1 = src.Ly1
            H = src.H
            HCoCot = src.HCoCot
            PileShape = src.PileShape
            PileSize = src.PileSize
            IsXSection = src.IsXSection
            IsLapAtBottom = src.IsLapAtBottom
            LapLength = src.LapLength
            Ht = src.Ht
            El = src.El
            SlckDaiMong = src.SlckDaiMong
            TCaoDoNen = src.TCaoDoNen
            TCaoDoTN = src.TCaoDoTN
            IsHaveBeamLeft = src.IsHaveBeamLeft
            IsHaveBeamRight = src.IsHaveBeamRight
            IsHaveBeamUp = src.IsHaveBeamUp
            IsHaveBeamDown = src.IsHaveBeamDown
            BeamXl = src.BeamXl
            BeamBl = src.BeamBl
            BeamHl = src.BeamHl
            BeamXr = src.BeamXr
            BeamBr = src.BeamBr
            BeamHr = src.BeamHr
            BeamXu = src.BeamXu
            BeamBu = src.BeamBu
            BeamHu = src.BeamHu
            BeamXd = src.BeamXd
            BeamBd = src.BeamBd
            BeamHd = src.BeamHd
            ColShape = src.ColShape
            ColCx = src.ColCx
            ColCy = src.ColCy
            ColX = src.ColX
            ColY = src.ColY
            ColNcx = src.ColNcx
            ColNcy = src.ColNcy
            ColIsSingle = src.ColIsSingle
            ColF1 = src.ColF1
            ColSh1 = src.ColSh1
            ColF2 = src.ColF2
            ColSh2 = src.ColSh2
            ColF3 = src.ColF3
            ColA3 = src.ColA3
            ColSh3 = src.ColSh3

            IsHaveTopBar = src.IsHaveTopBar
            IsHaveMidBar = src.IsHaveMidBar
            IsHaveTypicalBar = src.IsHaveTypicalBar
            IsHaveBasementFloor = src.IsHaveBasementFloor
            Fxb = src.Fxb
            Axb = src.Axb
            Shxb = src.Shxb
            Fyb = src.Fyb
            Ayb = src.Ayb
            Shyb = src.Shyb
            Fxt = src.Fxt
            Axt = src.Axt
            Shxt = src.Shxt
            Fyt = src.Fyt
            Ayt = src.Ayt
            Shyt = src.Shyt
            Fm = src.Fm
            Am = src.Am
            Shm = src.Shm
            Ft = src.Ft
            At = src.At
            Sht = src.Sht
            Sht2 = src.Sht2
            Sht3 = src.Sht3
            Sht4 = src.Sht4
            BendLength = src.BendLength
            BasementFloorThick = src.BasementFloorThick

            ' Each pile becomes a new PilePosition from its X and Y, keeping order and count, so
            ' later edits to either design's piles never reach the other.
            Piles = src.Piles.Select(Function(p) New PilePosition(p.X, p.Y)).ToList()
            ' Columns are rebuilt the same way. Only the fifteen members named in this initializer
            ' are carried across; any other ColumnData member takes what a parameterless New gives
            ' it.
            Columns = src.Columns.Select(Function(c) New ColumnData With {
                .Shape = c.Shape,
                .Cx = c.Cx,
                .Cy = c.Cy,
                .X = c.X,
                .Y = c.Y,
                .Ncx = c.Ncx,
                .Ncy = c.Ncy,
                .IsSingle = c.IsSingle,
                .F1 = c.F1,
                .Sh1 = c.Sh1,
                .F2 = c.F2,
                .Sh2 = c.Sh2,
                .F3 = c.F3,
                .A3 = c.A3,
                .Sh3 = c.Sh3
            }).ToList()

            Label = keepLabel
        End Sub

        ''' <summary>
        ''' The returned design has colKey as its Label, stored as given, and every other scalar at
        ''' its property default.
        ''' </summary>
        Public Shared Function CreateDefault(colKey As String) As PilecapDesignData
            Dim d As New PilecapDesignData With {
                .Label = colKey
            }
            ' The four piles sit at the corners of a square centred on the origin, each offset 300
            ' in X and Y, so neighbours are 600 apart in both directions. Because the list starts
            ' empty, the result holds exactly these four.
            d.Piles.Add(New PilePosition(-300, -300))
            d.Piles.Add(New PilePosition(-300, 300))
            d.Piles.Add(New PilePosition(300, -300))
            d.Piles.Add(New PilePosition(300, 300))
            ' A single default ColumnData is added; it is not filled from the Col* properties of
            ' d.
            d.Columns.Add(New ColumnData())
            Return d
        End Function

    End Class

End Namespace
