' Inserts pile reinforcement schedule rows into the active drawing as attributed block references.
' Each of the six public entry points in the BTCT region multiplies its two count inputs and
' stretches the input length with Hieu_Chinh_Chieu_Dai. It then derives a total and a weight from
' those results and passes everything to its paired insert routine. Each insert routine places its
' own named block at (X, Y, 0) in model space, writes the values into the attributes whose tags
' match, and commits, all inside one transaction. The block definitions and the layer named by
' vallavan.LA_TEXT must already be in the drawing. The length adjustment also reads
' SYS_TK_Chieu_dai_noi_chong2, which is set outside this module.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports CadApp = Autodesk.AutoCAD.ApplicationServices.Core.Application


''' <summary>
''' The six wrappers each feed exactly one insert routine in the last region, and the six insert
''' routines differ only in the block name they look up.
''' </summary>
Module mdl_coc_ep
#Region "BTCT"
    ''' <summary>
    ''' Parameters are untyped, so they arrive as Object and are converted late wherever they are
    ''' used. With no error handler here, a bad input or a missing block definition raises an error
    ''' to the caller. Example: SL1 4 and CK_Num 10 give SLA 40, and L2 12500 is then adjusted for
    ''' laps before being used.
    ''' </summary>
    Public Sub Add_TK_LUOI_COC(X, Y, SH, L2, DK, SL1, CK_Num)
        ' The late-bound product is converted to Int32, which rounds half to even, so a fractional
        ' product such as 2.5 becomes 2.
        Dim SLA As Int32 = (SL1 * CK_Num)
        Dim L1 As Int32
        Dim L3 As Int32
        Dim L4 As Int32
        Dim L5 As Int32
        Dim L6 As Int32
        Dim L7 As Int32
        Dim M As Int32
        Dim R As Int32
        Dim D As Int32
        Dim H As Int32

        ' Only DAI is adjusted; L2 is still passed on untouched, so the block shows both the
        ' entered length and the adjusted one.
        Dim DAI As Int32 = L2
        ' Hieu_Chinh_Chieu_Dai returns Object holding a Decimal, and storing it back in the Int32
        ' DAI rounds away any fraction that the lap factor may introduce.
        DAI = Hieu_Chinh_Chieu_Dai(DAI, DK)
        ' VB's / always yields a Double before the Decimal store. Example: DAI 12500 times SLA 40
        ' divided by 1000 gives 500.
        Dim DT As Decimal = DAI * SLA / 1000
        ' The ^ operator also yields Double. Example: DK 10 and DT 500 give 100 × 0.006165376 ×
        ' 500 = 308.2688, which the block later shows rounded to 308.3.
        Dim TL As Decimal = DK ^ 2 * 0.006165376 * DT

        ' Arguments are positional and untyped, so two of them swapped would still compile and
        ' would only show up as the wrong text in the wrong attribute.
        Add_TK_LUOI_COC1(X, Y, SH, L1, L2, L3, L4, L5, L6, L7, M, R, D, H, DK, DAI, SL1, SLA, DT, TL)

    End Sub
    ''' <summary>
    ''' Same derivation as Add_TK_LUOI_COC, ending in the TK_MOCCAU_COC block. It also has no
    ''' handler, so failures reach the caller.
    ''' </summary>
    Public Sub Add_TK_MOCCAU_COC(X, Y, SH, L2, DK, SL1, CK_Num)
        Dim SLA As Int32 = (SL1 * CK_Num)
        Dim L1 As Int32
        Dim L3 As Int32
        Dim L4 As Int32
        Dim L5 As Int32
        Dim L6 As Int32
        Dim L7 As Int32
        Dim M As Int32
        Dim R As Int32
        Dim D As Int32
        Dim H As Int32

        Dim DAI As Int32 = L2
        DAI = Hieu_Chinh_Chieu_Dai(DAI, DK)
        Dim DT As Decimal = DAI * SLA / 1000
        Dim TL As Decimal = DK ^ 2 * 0.006165376 * DT

        Add_TK_MOCCAU_COC1(X, Y, SH, L1, L2, L3, L4, L5, L6, L7, M, R, D, H, DK, DAI, SL1, SLA, DT, TL)

    End Sub
    ''' <summary>
    ''' Same derivation as Add_TK_LUOI_COC, ending in the TK_BANMA_COC block, but failures are
    ''' absorbed here rather than raised.
    ''' </summary>
    Public Sub Add_TK_BANMA_COC(X, Y, SH, L2, DK, SL1, CK_Num)
        ' Under Resume Next, a failure in the length adjustment leaves DAI at the plain L2 value
        ' and drawing still goes ahead. An exception inside Add_TK_BANMA_COC1 ends that call, and
        ' its Using block disposes the uncommitted transaction. Control then resumes after the
        ' call, so nothing is drawn and no message appears.
        On Error Resume Next
        Dim SLA As Int32 = (SL1 * CK_Num)
        Dim L1 As Int32
        Dim L3 As Int32
        Dim L4 As Int32
        Dim L5 As Int32
        Dim L6 As Int32
        Dim L7 As Int32
        Dim M As Int32
        Dim R As Int32
        Dim D As Int32
        Dim H As Int32

        Dim DAI As Int32 = L2
        DAI = Hieu_Chinh_Chieu_Dai(DAI, DK)
        Dim DT As Decimal = DAI * SLA / 1000
        Dim TL As Decimal = DK ^ 2 * 0.006165376 * DT

        Add_TK_BANMA_COC1(X, Y, SH, L1, L2, L3, L4, L5, L6, L7, M, R, D, H, DK, DAI, SL1, SLA, DT, TL)

    End Sub
    ''' <summary>
    ''' Same derivation as Add_TK_LUOI_COC, ending in the TK_THEPMUI_COC block. It has no error
    ''' handler.
    ''' </summary>
    Public Sub TK_THEPMUI_COC(X, Y, SH, L2, DK, SL1, CK_Num)
        Dim SLA As Int32 = (SL1 * CK_Num)
        Dim L1 As Int32
        Dim L3 As Int32
        Dim L4 As Int32
        Dim L5 As Int32
        Dim L6 As Int32
        Dim L7 As Int32
        Dim M As Int32
        Dim R As Int32
        Dim D As Int32
        Dim H As Int32

        Dim DAI As Int32 = L2
        DAI = Hieu_Chinh_Chieu_Dai(DAI, DK)
        Dim DT As Decimal = DAI * SLA / 1000
        Dim TL As Decimal = DK ^ 2 * 0.006165376 * DT

        TK_THEPMUI_COC1(X, Y, SH, L1, L2, L3, L4, L5, L6, L7, M, R, D, H, DK, DAI, SL1, SLA, DT, TL)

    End Sub
    ''' <summary>
    ''' Same derivation as Add_TK_LUOI_COC, ending in the TK_BANNOI_COC block.
    ''' </summary>
    Public Sub TK_BANNOI_COC(X, Y, SH, L2, DK, SL1, CK_Num)
        ' Errors here behave as in Add_TK_BANMA_COC: a failed step is skipped, and a failure
        ' inside the insert routine rolls back its transaction and ends this call silently.
        On Error Resume Next
        Dim SLA As Int32 = (SL1 * CK_Num)
        Dim L1 As Int32
        Dim L3 As Int32
        Dim L4 As Int32
        Dim L5 As Int32
        Dim L6 As Int32
        Dim L7 As Int32
        Dim M As Int32
        Dim R As Int32
        Dim D As Int32
        Dim H As Int32

        Dim DAI As Int32 = L2
        DAI = Hieu_Chinh_Chieu_Dai(DAI, DK)
        Dim DT As Decimal = DAI * SLA / 1000
        Dim TL As Decimal = DK ^ 2 * 0.006165376 * DT

        TK_BANNOI_COC1(X, Y, SH, L1, L2, L3, L4, L5, L6, L7, M, R, D, H, DK, DAI, SL1, SLA, DT, TL)

    End Sub
    ''' <summary>
    ''' Same derivation as Add_TK_LUOI_COC, ending in the TK_XOAN_COC block. It has no error
    ''' handler.
    ''' </summary>
    Public Sub TK_XOAN_COC(X, Y, SH, L2, DK, SL1, CK_Num)
        Dim SLA As Int32 = (SL1 * CK_Num)
        Dim L1 As Int32
        Dim L3 As Int32
        Dim L4 As Int32
        Dim L5 As Int32
        Dim L6 As Int32
        Dim L7 As Int32
        Dim M As Int32
        Dim R As Int32
        Dim D As Int32
        Dim H As Int32

        Dim DAI As Int32 = L2
        DAI = Hieu_Chinh_Chieu_Dai(DAI, DK)
        Dim DT As Decimal = DAI * SLA / 1000
        Dim TL As Decimal = DK ^ 2 * 0.006165376 * DT

        TK_XOAN_COC1(X, Y, SH, L1, L2, L3, L4, L5, L6, L7, M, R, D, H, DK, DAI, SL1, SLA, DT, TL)

    End Sub
#End Region
#Region "Hieu_Chinh_Chieu_Dai"
    ''' <summary>
    ''' Returns the input length plus one lap allowance, mDai, for each extra 11700-long piece the
    ''' length needs. With no declared return type the result is an Object wrapping a Decimal.
    ''' </summary>
    Public Function Hieu_Chinh_Chieu_Dai(tL As Decimal, tD As Decimal)
        ' Both tests use And, which always evaluates both sides. Only a short length with a
        ' diameter under 10 returns here; every other combination goes on to the lap formula
        ' below.
        If tL <= 11700 And tD < 10 Then Return tL
        ' The lap allowance grows in proportion to the diameter. For example, a factor of 40 with
        ' tD 20 would give 800. The formula needs mDai below 11700: at exactly 11700 the Decimal
        ' divisor below is zero and the division throws.
        Dim mDai As Decimal = SYS_TK_Chieu_dai_noi_chong2 * tD
        ' The -1 stops an exact fit from counting one more lap. Example with mDai 800: tL 22600
        ' (11700 + 10900) gives Int(21799 / 10900) = 1 lap, while tL 22601 gives Int(21800 /
        ' 10900) = 2. For tL up to 11700 the count is 0, so the length comes back unchanged.
        Dim Sl As Decimal = Math.Max(0D, Int(((tL - mDai - 1)) / (11700 - mDai)))
        ' Example with mDai 800 and tL 30000: Int(29199 / 10900) = 2 laps, so 1600 is added and
        ' 31600 comes back.
        Dim mDai2 As Decimal = mDai * Sl

        Return tL + mDai2
    End Function

#End Region

#Region "Xu ly lenh TK COC"
    ''' <summary>
    ''' Inserts one TK_LUOI_COC block reference and fills its attributes. All values are written as
    ''' text, and only DT and TL are rounded.
    ''' </summary>
    Public Sub Add_TK_LUOI_COC1(X, Y, SH, L1, L2, L3, L4, L5, L6, L7, M, R, D, H, DK, DAI, SL1, SLA, DT, TL)
        ' The routine acts on whichever drawing is active. If no document is open,
        ' MdiActiveDocument is Nothing and the next line fails.
        Dim doc As Document = CadApp.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        ' Disposing a transaction that was never committed aborts it. So any exception before
        ' Commit leaves the drawing exactly as it was.
        Using trans As Autodesk.AutoCAD.DatabaseServices.Transaction = db.TransactionManager.StartTransaction
            Dim bt As BlockTable = trans.GetObject(db.BlockTableId, OpenMode.ForRead)
            ' Model space is opened for write because the new reference is appended to it.
            Dim btr As BlockTableRecord = trans.GetObject(bt(Autodesk.AutoCAD.DatabaseServices.BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            ' The BlockTable indexer looks the definition up by name. If the drawing has no
            ' TK_LUOI_COC block it fails here, before anything is added.
            Dim btrIdx As ObjectId = bt("TK_LUOI_COC")
            ' The reference starts with scale 1 and rotation 0, so the attribute layout matches
            ' the definition and is shifted to (X, Y).
            Dim btrRef As New Autodesk.AutoCAD.DatabaseServices.BlockReference(New Point3d(X, Y, 0), btrIdx)
            ' The layer name comes from a member of vallavan defined outside this file.
            btrRef.Layer = vallavan.LA_TEXT
            ' The reference is appended to model space before any attribute is added, because
            ' attributes can only be appended to a reference that is already in the database.
            btr.AppendEntity(btrRef)
            ' btrRef.BlockTableRecord points back to the definition looked up by name, so this
            ' loop walks the same TK_LUOI_COC definition.
            Dim btr2 As Autodesk.AutoCAD.DatabaseServices.BlockTableRecord = trans.GetObject(btrRef.BlockTableRecord, OpenMode.ForWrite)
            For Each objId As Autodesk.AutoCAD.DatabaseServices.ObjectId In btr2
                Dim ent As Autodesk.AutoCAD.DatabaseServices.Entity = trans.GetObject(objId, OpenMode.ForWrite)
                ' Only attribute definitions get a per-reference copy. Lines, text and other
                ' geometry in the definition are drawn through the reference itself and are
                ' skipped here.
                If ent.GetType().Name = "AttributeDefinition" Then
                    Dim attDef As Autodesk.AutoCAD.DatabaseServices.AttributeDefinition = CType(ent, Autodesk.AutoCAD.DatabaseServices.AttributeDefinition)
                    Dim attRef As New Autodesk.AutoCAD.DatabaseServices.AttributeReference()
                    ' Copies the tag, default text, style and position from the definition,
                    ' transformed by the reference's BlockTransform so the attribute sits relative
                    ' to the insertion point.
                    attRef.SetAttributeFromBlock(attDef, btrRef.BlockTransform)

                    ' Each tag is tested against every name in turn with plain string equality. A
                    ' tag matching none of them keeps the default text from its definition, and
                    ' each assigned value is converted to String by late binding.
                    If attRef.Tag = "SH" Then
                        attRef.TextString = SH
                    End If
                    If attRef.Tag = "L1" Then
                        attRef.TextString = L1
                    End If
                    If attRef.Tag = "L2" Then
                        attRef.TextString = L2
                    End If
                    If attRef.Tag = "L3" Then
                        attRef.TextString = L3
                    End If
                    If attRef.Tag = "L4" Then
                        attRef.TextString = L4
                    End If
                    If attRef.Tag = "L5" Then
                        attRef.TextString = L5
                    End If
                    If attRef.Tag = "L6" Then
                        attRef.TextString = L6
                    End If
                    If attRef.Tag = "L7" Then
                        attRef.TextString = L7
                    End If
                    If attRef.Tag = "M" Then
                        attRef.TextString = M
                    End If
                    If attRef.Tag = "R" Then
                        attRef.TextString = R
                    End If
                    If attRef.Tag = "D" Then
                        attRef.TextString = D
                    End If
                    If attRef.Tag = "H" Then
                        attRef.TextString = H
                    End If
                    If attRef.Tag = "DK" Then
                        attRef.TextString = DK
                    End If
                    If attRef.Tag = "DAI" Then
                        attRef.TextString = DAI
                    End If
                    If attRef.Tag = "SL1" Then
                        attRef.TextString = SL1
                    End If
                    If attRef.Tag = "SLA" Then
                        attRef.TextString = SLA
                    End If
                    If attRef.Tag = "DT" Then
                        ' Math.Round on a Decimal rounds half to even with one decimal: 308.2688
                        ' shows as 308.3, while 308.25 shows as 308.2.
                        attRef.TextString = Math.Round(DT, 1)
                    End If
                    If attRef.Tag = "TL" Then
                        attRef.TextString = Math.Round(TL, 1)
                    End If
                    ' Appending links the attribute to the reference. Registering it with the
                    ' transaction is also required so that the commit keeps the new object.
                    btrRef.AttributeCollection.AppendAttribute(attRef)
                    trans.AddNewlyCreatedDBObject(attRef, True)
                End If

            Next
            ' The reference is registered only after all its attributes are attached, and this
            ' must happen before Commit.
            trans.AddNewlyCreatedDBObject(btrRef, True)

            ' Only here do the insertion and its attributes become part of the drawing.
            trans.Commit()

        End Using

    End Sub
    ''' <summary>
    ''' Same steps as Add_TK_LUOI_COC1, applied to the TK_MOCCAU_COC block.
    ''' </summary>
    Public Sub Add_TK_MOCCAU_COC1(X, Y, SH, L1, L2, L3, L4, L5, L6, L7, M, R, D, H, DK, DAI, SL1, SLA, DT, TL)
        Dim doc As Document = CadApp.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Using trans As Autodesk.AutoCAD.DatabaseServices.Transaction = db.TransactionManager.StartTransaction
            Dim bt As BlockTable = trans.GetObject(db.BlockTableId, OpenMode.ForRead)
            Dim btr As BlockTableRecord = trans.GetObject(bt(Autodesk.AutoCAD.DatabaseServices.BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            ' The lookup fails when TK_MOCCAU_COC is not defined in the drawing. With no handler
            ' in this routine or its wrapper, the error reaches whoever called Add_TK_MOCCAU_COC.
            Dim btrIdx As ObjectId = bt("TK_MOCCAU_COC")
            Dim btrRef As New Autodesk.AutoCAD.DatabaseServices.BlockReference(New Point3d(X, Y, 0), btrIdx)
            btrRef.Layer = vallavan.LA_TEXT
            btr.AppendEntity(btrRef)
            Dim btr2 As Autodesk.AutoCAD.DatabaseServices.BlockTableRecord = trans.GetObject(btrRef.BlockTableRecord, OpenMode.ForWrite)
            For Each objId As Autodesk.AutoCAD.DatabaseServices.ObjectId In btr2
                Dim ent As Autodesk.AutoCAD.DatabaseServices.Entity = trans.GetObject(objId, OpenMode.ForWrite)
                If ent.GetType().Name = "AttributeDefinition" Then
                    Dim attDef As Autodesk.AutoCAD.DatabaseServices.AttributeDefinition = CType(ent, Autodesk.AutoCAD.DatabaseServices.AttributeDefinition)
                    Dim attRef As New Autodesk.AutoCAD.DatabaseServices.AttributeReference()
                    attRef.SetAttributeFromBlock(attDef, btrRef.BlockTransform)

                    If attRef.Tag = "SH" Then
                        attRef.TextString = SH
                    End If
                    If attRef.Tag = "L1" Then
                        attRef.TextString = L1
                    End If
                    If attRef.Tag = "L2" Then
                        attRef.TextString = L2
                    End If
                    If attRef.Tag = "L3" Then
                        attRef.TextString = L3
                    End If
                    If attRef.Tag = "L4" Then
                        attRef.TextString = L4
                    End If
                    If attRef.Tag = "L5" Then
                        attRef.TextString = L5
                    End If
                    If attRef.Tag = "L6" Then
                        attRef.TextString = L6
                    End If
                    If attRef.Tag = "L7" Then
                        attRef.TextString = L7
                    End If
                    If attRef.Tag = "M" Then
                        attRef.TextString = M
                    End If
                    If attRef.Tag = "R" Then
                        attRef.TextString = R
                    End If
                    If attRef.Tag = "D" Then
                        attRef.TextString = D
                    End If
                    If attRef.Tag = "H" Then
                        attRef.TextString = H
                    End If
                    If attRef.Tag = "DK" Then
                        attRef.TextString = DK
                    End If
                    If attRef.Tag = "DAI" Then
                        attRef.TextString = DAI
                    End If
                    If attRef.Tag = "SL1" Then
                        attRef.TextString = SL1
                    End If
                    If attRef.Tag = "SLA" Then
                        attRef.TextString = SLA
                    End If
                    If attRef.Tag = "DT" Then
                        attRef.TextString = Math.Round(DT, 1)
                    End If
                    If attRef.Tag = "TL" Then
                        attRef.TextString = Math.Round(TL, 1)
                    End If
                    ' The attribute must be both appended and registered, in this order, for it to
                    ' survive the commit.
                    btrRef.AttributeCollection.AppendAttribute(attRef)
                    trans.AddNewlyCreatedDBObject(attRef, True)
                End If
            Next
            trans.AddNewlyCreatedDBObject(btrRef, True)

            trans.Commit()

        End Using
    End Sub
    ''' <summary>
    ''' Same steps as Add_TK_LUOI_COC1, applied to the TK_BANMA_COC block.
    ''' </summary>
    Public Sub Add_TK_BANMA_COC1(X, Y, SH, L1, L2, L3, L4, L5, L6, L7, M, R, D, H, DK, DAI, SL1, SLA, DT, TL)
        Dim doc As Document = CadApp.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Using trans As Autodesk.AutoCAD.DatabaseServices.Transaction = db.TransactionManager.StartTransaction
            Dim bt As BlockTable = trans.GetObject(db.BlockTableId, OpenMode.ForRead)
            Dim btr As BlockTableRecord = trans.GetObject(bt(Autodesk.AutoCAD.DatabaseServices.BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            ' A missing TK_BANMA_COC definition fails here, but Add_TK_BANMA_COC's Resume Next
            ' swallows it after the transaction rolls back, so the user sees no block and no
            ' error.
            Dim btrIdx As ObjectId = bt("TK_BANMA_COC")
            Dim btrRef As New Autodesk.AutoCAD.DatabaseServices.BlockReference(New Point3d(X, Y, 0), btrIdx)
            btrRef.Layer = vallavan.LA_TEXT
            btr.AppendEntity(btrRef)
            Dim btr2 As Autodesk.AutoCAD.DatabaseServices.BlockTableRecord = trans.GetObject(btrRef.BlockTableRecord, OpenMode.ForWrite)
            For Each objId As Autodesk.AutoCAD.DatabaseServices.ObjectId In btr2
                Dim ent As Autodesk.AutoCAD.DatabaseServices.Entity = trans.GetObject(objId, OpenMode.ForWrite)
                If ent.GetType().Name = "AttributeDefinition" Then
                    Dim attDef As Autodesk.AutoCAD.DatabaseServices.AttributeDefinition = CType(ent, Autodesk.AutoCAD.DatabaseServices.AttributeDefinition)
                    Dim attRef As New Autodesk.AutoCAD.DatabaseServices.AttributeReference()
                    attRef.SetAttributeFromBlock(attDef, btrRef.BlockTransform)

                    If attRef.Tag = "SH" Then
                        attRef.TextString = SH
                    End If
                    If attRef.Tag = "L1" Then
                        attRef.TextString = L1
                    End If
                    If attRef.Tag = "L2" Then
                        attRef.TextString = L2
                    End If
                    If attRef.Tag = "L3" Then
                        attRef.TextString = L3
                    End If
                    If attRef.Tag = "L4" Then
                        attRef.TextString = L4
                    End If
                    If attRef.Tag = "L5" Then
                        attRef.TextString = L5
                    End If
                    If attRef.Tag = "L6" Then
                        attRef.TextString = L6
                    End If
                    If attRef.Tag = "L7" Then
                        attRef.TextString = L7
                    End If
                    If attRef.Tag = "M" Then
                        attRef.TextString = M
                    End If
                    If attRef.Tag = "R" Then
                        attRef.TextString = R
                    End If
                    If attRef.Tag = "D" Then
                        attRef.TextString = D
                    End If
                    If attRef.Tag = "H" Then
                        attRef.TextString = H
                    End If
                    If attRef.Tag = "DK" Then
                        attRef.TextString = DK
                    End If
                    If attRef.Tag = "DAI" Then
                        attRef.TextString = DAI
                    End If
                    If attRef.Tag = "SL1" Then
                        attRef.TextString = SL1
                    End If
                    If attRef.Tag = "SLA" Then
                        attRef.TextString = SLA
                    End If
                    If attRef.Tag = "DT" Then
                        attRef.TextString = Math.Round(DT, 1)
                    End If
                    If attRef.Tag = "TL" Then
                        attRef.TextString = Math.Round(TL, 1)
                    End If
                    btrRef.AttributeCollection.AppendAttribute(attRef)
                    trans.AddNewlyCreatedDBObject(attRef, True)
                End If
            Next
            ' The reference is registered after its attributes, as in the other insert routines,
            ' and before the commit.
            trans.AddNewlyCreatedDBObject(btrRef, True)

            trans.Commit()

        End Using
    End Sub
    ''' <summary>
    ''' Same steps as Add_TK_LUOI_COC1, applied to the TK_THEPMUI_COC block.
    ''' </summary>
    Public Sub TK_THEPMUI_COC1(X, Y, SH, L1, L2, L3, L4, L5, L6, L7, M, R, D, H, DK, DAI, SL1, SLA, DT, TL)
        Dim doc As Document = CadApp.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Using trans As Autodesk.AutoCAD.DatabaseServices.Transaction = db.TransactionManager.StartTransaction
            Dim bt As BlockTable = trans.GetObject(db.BlockTableId, OpenMode.ForRead)
            Dim btr As BlockTableRecord = trans.GetObject(bt(Autodesk.AutoCAD.DatabaseServices.BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            ' The TK_THEPMUI_COC definition must already exist. Its attribute tags decide which of
            ' the values below actually appear.
            Dim btrIdx As ObjectId = bt("TK_THEPMUI_COC")
            Dim btrRef As New Autodesk.AutoCAD.DatabaseServices.BlockReference(New Point3d(X, Y, 0), btrIdx)
            btrRef.Layer = vallavan.LA_TEXT
            btr.AppendEntity(btrRef)
            Dim btr2 As Autodesk.AutoCAD.DatabaseServices.BlockTableRecord = trans.GetObject(btrRef.BlockTableRecord, OpenMode.ForWrite)
            For Each objId As Autodesk.AutoCAD.DatabaseServices.ObjectId In btr2
                Dim ent As Autodesk.AutoCAD.DatabaseServices.Entity = trans.GetObject(objId, OpenMode.ForWrite)
                If ent.GetType().Name = "AttributeDefinition" Then
                    Dim attDef As Autodesk.AutoCAD.DatabaseServices.AttributeDefinition = CType(ent, Autodesk.AutoCAD.DatabaseServices.AttributeDefinition)
                    Dim attRef As New Autodesk.AutoCAD.DatabaseServices.AttributeReference()
                    attRef.SetAttributeFromBlock(attDef, btrRef.BlockTransform)

                    If attRef.Tag = "SH" Then
                        attRef.TextString = SH
                    End If
                    If attRef.Tag = "L1" Then
                        attRef.TextString = L1
                    End If
                    If attRef.Tag = "L2" Then
                        attRef.TextString = L2
                    End If
                    If attRef.Tag = "L3" Then
                        attRef.TextString = L3
                    End If
                    If attRef.Tag = "L4" Then
                        attRef.TextString = L4
                    End If
                    If attRef.Tag = "L5" Then
                        attRef.TextString = L5
                    End If
                    If attRef.Tag = "L6" Then
                        attRef.TextString = L6
                    End If
                    If attRef.Tag = "L7" Then
                        attRef.TextString = L7
                    End If
                    If attRef.Tag = "M" Then
                        attRef.TextString = M
                    End If
                    If attRef.Tag = "R" Then
                        attRef.TextString = R
                    End If
                    If attRef.Tag = "D" Then
                        attRef.TextString = D
                    End If
                    If attRef.Tag = "H" Then
                        attRef.TextString = H
                    End If
                    If attRef.Tag = "DK" Then
                        attRef.TextString = DK
                    End If
                    If attRef.Tag = "DAI" Then
                        attRef.TextString = DAI
                    End If
                    If attRef.Tag = "SL1" Then
                        attRef.TextString = SL1
                    End If
                    If attRef.Tag = "SLA" Then
                        attRef.TextString = SLA
                    End If
                    If attRef.Tag = "DT" Then
                        attRef.TextString = Math.Round(DT, 1)
                    End If
                    If attRef.Tag = "TL" Then
                        attRef.TextString = Math.Round(TL, 1)
                    End If
                    btrRef.AttributeCollection.AppendAttribute(attRef)
                    trans.AddNewlyCreatedDBObject(attRef, True)
                End If

            Next
            ' Registering the reference after the loop keeps it and its attributes together in one
            ' commit.
            trans.AddNewlyCreatedDBObject(btrRef, True)

            trans.Commit()

        End Using

    End Sub
    ''' <summary>
    ''' Same steps as Add_TK_LUOI_COC1, applied to the TK_BANNOI_COC block.
    ''' </summary>
    Public Sub TK_BANNOI_COC1(X, Y, SH, L1, L2, L3, L4, L5, L6, L7, M, R, D, H, DK, DAI, SL1, SLA, DT, TL)
        Dim doc As Document = CadApp.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Using trans As Autodesk.AutoCAD.DatabaseServices.Transaction = db.TransactionManager.StartTransaction
            Dim bt As BlockTable = trans.GetObject(db.BlockTableId, OpenMode.ForRead)
            Dim btr As BlockTableRecord = trans.GetObject(bt(Autodesk.AutoCAD.DatabaseServices.BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            ' As with TK_BANMA_COC, a missing definition here is absorbed by the wrapper's Resume
            ' Next after the rollback.
            Dim btrIdx As ObjectId = bt("TK_BANNOI_COC")
            Dim btrRef As New Autodesk.AutoCAD.DatabaseServices.BlockReference(New Point3d(X, Y, 0), btrIdx)
            btrRef.Layer = vallavan.LA_TEXT
            btr.AppendEntity(btrRef)
            Dim btr2 As Autodesk.AutoCAD.DatabaseServices.BlockTableRecord = trans.GetObject(btrRef.BlockTableRecord, OpenMode.ForWrite)
            For Each objId As Autodesk.AutoCAD.DatabaseServices.ObjectId In btr2
                Dim ent As Autodesk.AutoCAD.DatabaseServices.Entity = trans.GetObject(objId, OpenMode.ForWrite)
                If ent.GetType().Name = "AttributeDefinition" Then
                    Dim attDef As Autodesk.AutoCAD.DatabaseServices.AttributeDefinition = CType(ent, Autodesk.AutoCAD.DatabaseServices.AttributeDefinition)
                    Dim attRef As New Autodesk.AutoCAD.DatabaseServices.AttributeReference()
                    attRef.SetAttributeFromBlock(attDef, btrRef.BlockTransform)

                    If attRef.Tag = "SH" Then
                        attRef.TextString = SH
                    End If
                    If attRef.Tag = "L1" Then
                        attRef.TextString = L1
                    End If
                    If attRef.Tag = "L2" Then
                        attRef.TextString = L2
                    End If
                    If attRef.Tag = "L3" Then
                        attRef.TextString = L3
                    End If
                    If attRef.Tag = "L4" Then
                        attRef.TextString = L4
                    End If
                    If attRef.Tag = "L5" Then
                        attRef.TextString = L5
                    End If
                    If attRef.Tag = "L6" Then
                        attRef.TextString = L6
                    End If
                    If attRef.Tag = "L7" Then
                        attRef.TextString = L7
                    End If
                    If attRef.Tag = "M" Then
                        attRef.TextString = M
                    End If
                    If attRef.Tag = "R" Then
                        attRef.TextString = R
                    End If
                    If attRef.Tag = "D" Then
                        attRef.TextString = D
                    End If
                    If attRef.Tag = "H" Then
                        attRef.TextString = H
                    End If
                    If attRef.Tag = "DK" Then
                        attRef.TextString = DK
                    End If
                    If attRef.Tag = "DAI" Then
                        attRef.TextString = DAI
                    End If
                    If attRef.Tag = "SL1" Then
                        attRef.TextString = SL1
                    End If
                    If attRef.Tag = "SLA" Then
                        attRef.TextString = SLA
                    End If
                    If attRef.Tag = "DT" Then
                        attRef.TextString = Math.Round(DT, 1)
                    End If
                    If attRef.Tag = "TL" Then
                        attRef.TextString = Math.Round(TL, 1)
                    End If
                    btrRef.AttributeCollection.AppendAttribute(attRef)
                    trans.AddNewlyCreatedDBObject(attRef, True)
                End If
            Next
            ' Registration must come before the commit below, or the new reference is not kept.
            trans.AddNewlyCreatedDBObject(btrRef, True)

            trans.Commit()

        End Using
    End Sub
    ''' <summary>
    ''' Same steps as Add_TK_LUOI_COC1, applied to the TK_XOAN_COC block.
    ''' </summary>
    Public Sub TK_XOAN_COC1(X, Y, SH, L1, L2, L3, L4, L5, L6, L7, M, R, D, H, DK, DAI, SL1, SLA, DT, TL)
        Dim doc As Document = CadApp.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Using trans As Autodesk.AutoCAD.DatabaseServices.Transaction = db.TransactionManager.StartTransaction
            Dim bt As BlockTable = trans.GetObject(db.BlockTableId, OpenMode.ForRead)
            Dim btr As BlockTableRecord = trans.GetObject(bt(Autodesk.AutoCAD.DatabaseServices.BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            ' The TK_XOAN_COC definition must already exist. With no handler in this routine or
            ' TK_XOAN_COC, a failed lookup reaches the caller.
            Dim btrIdx As ObjectId = bt("TK_XOAN_COC")
            Dim btrRef As New Autodesk.AutoCAD.DatabaseServices.BlockReference(New Point3d(X, Y, 0), btrIdx)
            btrRef.Layer = vallavan.LA_TEXT
            btr.AppendEntity(btrRef)
            Dim btr2 As Autodesk.AutoCAD.DatabaseServices.BlockTableRecord = trans.GetObject(btrRef.BlockTableRecord, OpenMode.ForWrite)
            For Each objId As Autodesk.AutoCAD.DatabaseServices.ObjectId In btr2
                Dim ent As Autodesk.AutoCAD.DatabaseServices.Entity = trans.GetObject(objId, OpenMode.ForWrite)
                If ent.GetType().Name = "AttributeDefinition" Then
                    Dim attDef As Autodesk.AutoCAD.DatabaseServices.AttributeDefinition = CType(ent, Autodesk.AutoCAD.DatabaseServices.AttributeDefinition)
                    Dim attRef As New Autodesk.AutoCAD.DatabaseServices.AttributeReference()
                    attRef.SetAttributeFromBlock(attDef, btrRef.BlockTransform)

                    If attRef.Tag = "SH" Then
                        attRef.TextString = SH
                    End If
                    If attRef.Tag = "L1" Then
                        attRef.TextString = L1
                    End If
                    If attRef.Tag = "L2" Then
                        attRef.TextString = L2
                    End If
                    If attRef.Tag = "L3" Then
                        attRef.TextString = L3
                    End If
                    If attRef.Tag = "L4" Then
                        attRef.TextString = L4
                    End If
                    If attRef.Tag = "L5" Then
                        attRef.TextString = L5
                    End If
                    If attRef.Tag = "L6" Then
                        attRef.TextString = L6
                    End If
                    If attRef.Tag = "L7" Then
                        attRef.TextString = L7
                    End If
                    If attRef.Tag = "M" Then
                        attRef.TextString = M
                    End If
                    If attRef.Tag = "R" Then
                        attRef.TextString = R
                    End If
                    If attRef.Tag = "D" Then
                        attRef.TextString = D
                    End If
                    If attRef.Tag = "H" Then
                        attRef.TextString = H
                    End If
                    If attRef.Tag = "DK" Then
                        attRef.TextString = DK
                    End If
                    If attRef.Tag = "DAI" Then
                        attRef.TextString = DAI
                    End If
                    If attRef.Tag = "SL1" Then
                        attRef.TextString = SL1
                    End If
                    If attRef.Tag = "SLA" Then
                        attRef.TextString = SLA
                    End If
                    If attRef.Tag = "DT" Then
                        attRef.TextString = Math.Round(DT, 1)
                    End If
                    If attRef.Tag = "TL" Then
                        attRef.TextString = Math.Round(TL, 1)
                    End If
                    btrRef.AttributeCollection.AppendAttribute(attRef)
                    trans.AddNewlyCreatedDBObject(attRef, True)
                End If
            Next
            ' The reference joins the transaction only after every attribute has been copied and
            ' filled.
            trans.AddNewlyCreatedDBObject(btrRef, True)

            ' The commit ends the only transaction the routine opens, so one call always adds
            ' exactly one reference or nothing at all.
            trans.Commit()

        End Using
    End Sub
#End Region

End Module
