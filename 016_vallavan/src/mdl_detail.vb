' Draws detailing geometry into model space of the active drawing: plain lines on a layer, lines
' tagged with seven reinforcement values as extended data, rotated dimensions, and a tally block
' whose attributes carry a bar's dimensions, length and weight. Each drawing routine opens its own
' transaction and commits only after the entity is appended, so an exception before that leaves
' nothing drawn. Add_TK_Type15_Ex_Thep_dai_tron computes one bar's figures, corrects the length
' through Hieu_Chinh_Chieu_Dai and hands them to Add_TK_Ex_tron, which fills the block. Extended
' data names must first be registered through AddRegAppTableRecord_dt.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.DatabaseServices.TransactionManager
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Module mdl_detail
    Public Structure THONG_KE_INFO_DT
        Dim SoLuong_DT As Decimal
        Dim Dai_Thep1 As Decimal
        Dim Dai_Thep2 As Decimal
        Dim Dai_Thep3 As Decimal
        Dim SH_Thep As Decimal
        Dim SL_Thep As Decimal
        Dim DK_Thep As Decimal
        Dim Loai_Thep As Decimal
    End Structure
    Public Thong_Ke_List_dt(1000) As THONG_KE_INFO_DT
    Public Thong_Ke_Num_dt As Decimal
    Public XData_dtApp1 As String = "detail1"
    Public XData_dtApp2 As String = "detail2"
    Public XData_dtApp3 As String = "detail3"
    Public XData_dtApp4 As String = "detail4"
    Public XData_dtApp5 As String = "detail5"
    Public XData_dtApp6 As String = "detail6"
    Public XData_dtApp7 As String = "detail7"
    ''' <summary>
    ''' Registers an application name so extended data can be attached under it. The transaction
    ''' commits only when a record is added; if the name already exists, it is disposed uncommitted
    ''' and the table is untouched.
    ''' </summary>
    Public Sub AddRegAppTableRecord_dt(ByVal regAppName As String)
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager. _
        MdiActiveDocument
        Dim ed As Editor = doc.Editor
        Dim db As Database = doc.Database
        Dim tr As Transaction = doc.TransactionManager.StartTransaction
        Using tr
            Dim rat As RegAppTable = tr.GetObject(db.RegAppTableId, _
            OpenMode.ForRead, False)
            If rat.Has(regAppName) = False Then
                rat.UpgradeOpen()
                Dim ratr As New RegAppTableRecord
                ratr.Name = regAppName
                rat.Add(ratr)
                tr.AddNewlyCreatedDBObject(ratr, True)
                tr.Commit()
            End If
        End Using
    End Sub
    ''' <summary>
    ''' Offsets both endpoints by (X0, Y0), so (X1, Y1) = (10, 0) with X0 = 100 lands at (110, 0).
    ''' Zero-length lines are skipped before any transaction starts.
    ''' </summary>
    Public Sub Add_Line_With_XData_Detail(ByVal X1 As Decimal, ByVal Y1 As Decimal, ByVal X2 As Decimal, ByVal Y2 As Decimal, ByVal Dai_Thep1 As Decimal, ByVal Dai_Thep2 As Decimal, ByVal Dai_Thep3 As Decimal, ByVal SH_Thep As Decimal, ByVal SL_Thep As Decimal, ByVal DK_Thep As Decimal, ByVal Loai_Thep As Decimal, X0 As Decimal, Y0 As Decimal)
        If X1 = X2 And Y1 = Y2 Then Exit Sub
        Dim doc As Document = DocumentManager.MdiActiveDocument
       
        Dim db As Database = doc.Database

        Using ts As Transaction = db.TransactionManager.StartTransaction

            Dim bt As BlockTable = ts.GetObject(db.BlockTableId, OpenMode.ForRead)
            Dim btr As BlockTableRecord =
                ts.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            Dim ln As Line = New Line(New Point3d(CDbl(X1 + X0), CDbl(Y1 + Y0), 0),
            New Point3d(CDbl(X2 + X0), CDbl(Y2 + Y0), 0))

            ln.SetDatabaseDefaults()
            ' Each name is registered just before its buffer is assigned, because attaching data
            ' under an unregistered name fails. Each assignment uses a different application name,
            ' so it adds that name's entry rather than replacing earlier ones. The line ends up
            ' with seven entries, each holding one value under group code 1070.
            AddRegAppTableRecord_dt(XData_dtApp1)
            Dim rb1 As New ResultBuffer _
            (New TypedValue(1001, XData_dtApp1),
            New TypedValue(1070, Dai_Thep1))
            ln.XData = rb1
            AddRegAppTableRecord_dt(XData_dtApp2)
            Dim rb2 As New ResultBuffer _
            (New TypedValue(1001, XData_dtApp2),
            New TypedValue(1070, Dai_Thep2))
            ln.XData = rb2
            AddRegAppTableRecord_dt(XData_dtApp3)
            Dim rb3 As New ResultBuffer _
            (New TypedValue(1001, XData_dtApp3),
            New TypedValue(1070, Dai_Thep3))
            ln.XData = rb3
            AddRegAppTableRecord_dt(XData_dtApp4)
            Dim rb4 As New ResultBuffer _
            (New TypedValue(1001, XData_dtApp4),
            New TypedValue(1070, SH_Thep))
            ln.XData = rb4
            AddRegAppTableRecord_dt(XData_dtApp5)
            Dim rb5 As New ResultBuffer _
            (New TypedValue(1001, XData_dtApp5),
            New TypedValue(1070, SL_Thep))
            ln.XData = rb5
            AddRegAppTableRecord_dt(XData_dtApp6)
            Dim rb6 As New ResultBuffer _
            (New TypedValue(1001, XData_dtApp6),
            New TypedValue(1070, DK_Thep))
            ln.XData = rb6

            AddRegAppTableRecord_dt(XData_dtApp7)
            Dim rb7 As New ResultBuffer _
            (New TypedValue(1001, XData_dtApp7),
            New TypedValue(1070, Loai_Thep))
            ln.XData = rb7
            btr.AppendEntity(ln)
            ts.AddNewlyCreatedDBObject(ln, True)

            ts.Commit()

        End Using

    End Sub
    ''' <summary>
    ''' Draws one line on the named layer. Any exception, such as a missing layer, shows a message,
    ''' and since no commit is reached, nothing is added.
    ''' </summary>
    Public Sub Addline0(x1 As Integer, y1 As Integer, x2 As Integer, y2 As Integer, LayName As String)
        Try

            Dim doc As Document = DocumentManager.MdiActiveDocument
            Dim db As Database = doc.Database


            Using ts As Transaction = db.TransactionManager.StartTransaction

                Dim bt As BlockTable = ts.GetObject(db.BlockTableId, OpenMode.ForRead)
                Dim btr As BlockTableRecord =
                ts.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

                Dim ln As Line = New Line(New Point3d(CDbl(x1), CDbl(y1), 0), New Point3d(CDbl(x2), CDbl(y2), 0))

                ln.SetDatabaseDefaults()
                ln.Layer = LayName

                btr.AppendEntity(ln)
                ts.AddNewlyCreatedDBObject(ln, True)


                ts.Commit()

            End Using

        Catch ex As Exception
            MsgBox("Err Addline", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "Thông báo!")

        End Try
    End Sub
    ''' <summary>
    ''' Goc is in degrees and the factor is pi/180, so Goc = 90 gives a rotation of pi/2, a vertical
    ''' dimension. kcX and kcY place the dimension line.
    ''' </summary>
    Public Sub AddDimDetail_Fa(x1 As Integer, y1 As Integer, x2 As Integer, y2 As Integer, kcX As Integer, kcY As Integer, Goc As Integer)
        Try

            Dim doc As Document = DocumentManager.MdiActiveDocument
            Dim db As Database = doc.Database

            Using ts As Transaction = db.TransactionManager.StartTransaction

                Dim bt As BlockTable = ts.GetObject(db.BlockTableId, OpenMode.ForRead)
                Dim btr As BlockTableRecord =
                ts.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                Dim dst As DimStyleTable = ts.GetObject(db.DimStyleTableId, OpenMode.ForRead)

                Dim hd As New Autodesk.AutoCAD.DatabaseServices.RotatedDimension()
                hd.SetDatabaseDefaults()
                hd.XLine1Point = New Point3d(x1, y1, 0)
                hd.XLine2Point = New Point3d(x2, y2, 0)
                hd.DimLinePoint = New Point3d(kcX, kcY, 0)
                hd.Rotation = 0.017453292519943295 * Goc
                hd.DimensionStyle = db.Dimstyle
                ' Overrides the previous assignment with the SDIM25 style. If that style is
                ' absent, Item throws and the catch shows the error message.
                hd.DimensionStyle = dst.Item("SDIM25")
                hd.Layer = LA_DIM()
                btr.AppendEntity(hd)
                ts.AddNewlyCreatedDBObject(hd, True)


                ts.Commit()

            End Using

        Catch ex As Exception
            MsgBox("Err Dim", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "Thông báo!")

        End Try
    End Sub
    ''' <summary>
    ''' SLA is the per-member count times the member count; for example, SL1 = 4 and CK_Num = 3 give
    ''' 12.
    ''' </summary>
    Public Sub Add_TK_Type15_Ex_Thep_dai_tron(X As Object, Y As Object, SH As Object, D As Object, M As Object, DK As Object, SL1 As Object, CK_Num As Object)
        Dim SLA As Integer
        SLA = SL1 * CK_Num
        Dim L1, L2, L3, L4, L5, L6, L7, R As Integer
        Dim DAI, H As Integer
        ' Assigning to an Integer rounds the result. D = 200 and M = 100 give 628 + 200 = 828,
        ' which stays 828 after correction when DK is below 10.
        DAI = 3.14 * D + 2 * M
        DAI = Hieu_Chinh_Chieu_Dai(DAI, DK)
        Dim DT As Decimal
        ' DT is total length divided by 1000: 828 × 12 / 1000 = 9.936 in the example. TL grows
        ' with the square of DK and linearly with DT.
        DT = DAI * SLA / 1000
        Dim TL As Decimal
        TL = DK ^ 2 * 0.006165376 * DT

        ' Shape 15 selects block TH.16. The unset lengths, R and H, are passed as 0.
        Add_TK_Ex_tron(X, Y, 15, SH, L1, L2, L3, L4, L5, L6, L7, M, R, D, H, DK, DAI, SL1, SLA, DT, TL)
    End Sub
    ''' <summary>
    ''' Adds one overlap length per extra stock piece when a bar exceeds 11700. Bars up to 11700
    ''' with diameter under 10 return unchanged. Otherwise tCH is the overlap, and each full 11700 -
    ''' tCH of length beyond the first piece costs one more overlap.
    ''' </summary>
    Public Function Hieu_Chinh_Chieu_Dai(tL As Decimal, tD As Decimal)
        If tL <= 11700 And tD < 10 Then Return tL
        Dim tCH As Decimal
        tCH = molThongKe2.SYS_TK_Chieu_dai_noi_chong2 * tD
        Dim tBoi_so As Decimal
        ' With tCH = 600, tL = 25000 gives Int(24399 / 11100) = 2, so 1200 is added and 26200
        ' returned. tL = 11000 gives 0 and returns unchanged.
        tBoi_so = Int((tL - tCH - 1) / (11700 - tCH))
        ' Int floors downward, so tL = 100 with tCH = 600 would give -1. This clamp keeps the
        ' result from shrinking.
        If tBoi_so < 0 Then tBoi_so = 0
        Dim tPhan_du As Decimal
        tPhan_du = tCH * tBoi_so
        Return tL + tPhan_du
    End Function
    ''' <summary>
    ''' Inserts block TH.&lt;tkID+1&gt; at (X, Y), scaled evenly by SYS_TK_Scale_Factor. Nothing is
    ''' caught here, so a missing block name throws to the caller.
    ''' </summary>
    Public Sub Add_TK_Ex_tron(X As Object, Y As Object, tkID As Object, SH As Object, L1 As Object, L2 As Object, L3 As Object, L4 As Object, L5 As Object, L6 As Object, L7 As Object, M As Object, R As Object, D As Object, H As Object, DK As Object, DAI As Object, SL1 As Object, SLA As Object, DT As Object, TL As Object)
        Dim doc As Document = DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database

        Using ts As Transaction = db.TransactionManager.StartTransaction

            Dim bt As BlockTable = ts.GetObject(db.BlockTableId, OpenMode.ForRead)
            Dim btr As BlockTableRecord = ts.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

            Dim id As ObjectId = bt.Item("TH." + (tkID + 1).ToString.Trim)

            Dim ref As New BlockReference(New Point3d(X, Y, 0), id)
            btr.AppendEntity(ref)

            ref.ScaleFactors = New Scale3d(SYS_TK_Scale_Factor, SYS_TK_Scale_Factor, SYS_TK_Scale_Factor)

            Dim objBT As BlockTableRecord = ts.GetObject(ref.BlockTableRecord, OpenMode.ForWrite)
            ' A new block reference does not copy attributes by itself. Each attribute definition
            ' becomes a reference placed by the block transform and filled by tag; unlisted tags
            ' keep the definition's default text.
            For Each objID As ObjectId In objBT
                Dim ent As Entity = ts.GetObject(objID, OpenMode.ForWrite)
                If ent.GetType().Name = "AttributeDefinition" Then
                    Dim atd As AttributeDefinition = ent
                    Dim atr As New AttributeReference()
                    atr.SetAttributeFromBlock(atd, ref.BlockTransform)
                    If atr.Tag = "SH" Then atr.TextString = SH
                    If atr.Tag = "L1" Then atr.TextString = L1
                    If atr.Tag = "L2" Then atr.TextString = L2
                    If atr.Tag = "L3" Then atr.TextString = L3
                    If atr.Tag = "L4" Then atr.TextString = L4
                    If atr.Tag = "L5" Then atr.TextString = L5
                    If atr.Tag = "L6" Then atr.TextString = L6
                    If atr.Tag = "L7" Then atr.TextString = L7
                    If atr.Tag = "M" Then atr.TextString = M
                    If atr.Tag = "R" Then atr.TextString = R
                    If atr.Tag = "D" Then atr.TextString = D
                    If atr.Tag = "H" Then atr.TextString = H
                    If atr.Tag = "DK" Then atr.TextString = DK
                    If atr.Tag = "DAI" Then atr.TextString = DAI
                    If atr.Tag = "SL1" Then atr.TextString = SL1
                    If atr.Tag = "SLA" Then atr.TextString = SLA
                    ' DT and TL are rounded to one decimal for display, so 9.936 shows as 9.9.
                    If atr.Tag = "DT" Then atr.TextString = Math.Round(DT, 1)
                    If atr.Tag = "TL" Then atr.TextString = Math.Round(TL, 1)
                    ref.AttributeCollection.AppendAttribute(atr)
                    ts.AddNewlyCreatedDBObject(atr, True)
                End If
            Next

            ref.Layer = LA_TEXT()
            ts.AddNewlyCreatedDBObject(ref, True)
            ts.Commit()
        End Using

    End Sub
End Module
