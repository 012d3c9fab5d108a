' Creates, recolors and renames layers in the active drawing, with no command methods of its own
' in this module. SetLayerColor reads ten layer names and ten comma-separated RGB strings from the
' registry key held in DUONG_DAN_REGEDIT and pairs them by array index. It then adds each missing
' layer or recolors each existing one inside a single transaction. LayerRename renames matching
' layer records in its own transaction and passes any error back to its caller. Both methods need
' an open drawing, because they work on MdiActiveDocument.
Imports Autodesk.AutoCAD.ApplicationServices

Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Module mdl_Edit_Layer
    ''' <summary>
    ''' Registry key that SetLayerColor reads for every NAME_ and RGB_ value. Registry.GetValue
    ''' needs a full path that starts with the hive name, as this one does.
    ''' </summary>
    Public DUONG_DAN_REGEDIT As String = "HKEY_CURRENT_USER\Software\WjnRAR"
    ''' <summary>
    ''' Walks every record in the layer table and renames each one whose name equals OldName. If no
    ''' layer matches, the transaction still commits and nothing changes.
    ''' </summary>
    Sub LayerRename(ByVal OldName As String, ByVal NewName As String)
        ' Any error disposes the transaction without committing it and is passed on to the
        ' caller, so a failed rename changes nothing.
        On Error GoTo RenameFailed
        Dim dwg As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim acLayerTbl As LayerTable
        Dim acLayerTblRec As LayerTableRecord
        Dim acTrans As Transaction
        Dim acCurDb As TransactionManager = dwg.TransactionManager
        ' start a new transaction
        acTrans = acCurDb.StartTransaction()
        ' ObjectId.GetObject opens objects through the transaction that is active, so this call
        ' has to come after StartTransaction above.
        acLayerTbl = dwg.Database.LayerTableId.GetObject(OpenMode.ForRead)

        For Each acObjId As ObjectId In acLayerTbl
            acLayerTblRec = acObjId.GetObject(OpenMode.ForRead)
            If acLayerTblRec.Name = OldName Then
                ' The record is opened for write only when its name matches, so layers that don't
                ' match stay read-only.
                acLayerTblRec.UpgradeOpen()
                acLayerTblRec.Name = NewName
            End If
        Next
        acTrans.Commit()
        acTrans.Dispose()
        acCurDb.Dispose()
        Exit Sub
RenameFailed:
        If acTrans IsNot Nothing Then acTrans.Dispose()
        Throw Err.GetException()
    End Sub

    ''' <summary>
    ''' For each of the ten names, adds a new layer with its color if the layer is missing, or sets
    ''' the color of the existing layer. For example, RGB_BT = "255,0,0" becomes Color.FromRgb(255,
    ''' 0, 0) for the layer named by NAME_BT.
    ''' </summary>
    Sub SetLayerColor()
        Dim dwg As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = dwg.Database
        Using acTrans As Transaction = db.TransactionManager.StartTransaction
            Dim acLayerTable As LayerTable
            acLayerTable = DirectCast(acTrans.GetObject(db.LayerTableId, OpenMode.ForRead), LayerTable)

            ' Ten slots, indexed 0 to 9. The name at index i always takes the color at aryRGB(i),
            ' so the NAME_ and RGB_ reads must stay in the same order.
            Dim aryLayerName(9) As String

            aryLayerName(0) = My.Computer.Registry.GetValue(DUONG_DAN_REGEDIT, "NAME_BT", Nothing)
            aryLayerName(1) = My.Computer.Registry.GetValue(DUONG_DAN_REGEDIT, "NAME_DIM", Nothing)
            aryLayerName(2) = My.Computer.Registry.GetValue(DUONG_DAN_REGEDIT, "NAME_DUT", Nothing)
            aryLayerName(3) = My.Computer.Registry.GetValue(DUONG_DAN_REGEDIT, "NAME_KHAC", Nothing)
            aryLayerName(4) = My.Computer.Registry.GetValue(DUONG_DAN_REGEDIT, "NAME_MC", Nothing)
            aryLayerName(5) = My.Computer.Registry.GetValue(DUONG_DAN_REGEDIT, "NAME_TC", Nothing)
            aryLayerName(6) = My.Computer.Registry.GetValue(DUONG_DAN_REGEDIT, "NAME_TD", Nothing)
            aryLayerName(7) = My.Computer.Registry.GetValue(DUONG_DAN_REGEDIT, "NAME_TEXT", Nothing)
            aryLayerName(8) = My.Computer.Registry.GetValue(DUONG_DAN_REGEDIT, "NAME_TEXT_MC", Nothing)
            aryLayerName(9) = My.Computer.Registry.GetValue(DUONG_DAN_REGEDIT, "NAME_TRUC", Nothing)

            Dim aryRGB(9) As Autodesk.AutoCAD.Colors.Color
            Dim strSeparator As String = ","
            Dim strRGBs As String
            Dim aryRGBs() As String
            ' Each RGB value must hold at least three comma-separated whole numbers from 0 to 255.
            ' A missing value, a short list or an out-of-range number makes CByte or the index
            ' throw, and the Using block then discards the transaction without committing it.
            strRGBs = My.Computer.Registry.GetValue(DUONG_DAN_REGEDIT, "RGB_BT", Nothing)
            aryRGBs = Split(strRGBs, strSeparator)
            ' Only the first three parts of the split value are used; any further parts are
            ' ignored.
            aryRGB(0) = Autodesk.AutoCAD.Colors.Color.FromRgb(CByte(aryRGBs(0).ToString), CByte(aryRGBs(1).ToString), CByte(aryRGBs(2).ToString))
            Dim strRGBd As String
            Dim aryRGBd() As String
            strRGBd = My.Computer.Registry.GetValue(DUONG_DAN_REGEDIT, "RGB_DIM", Nothing)
            aryRGBd = Split(strRGBd, strSeparator)
            aryRGB(1) = Autodesk.AutoCAD.Colors.Color.FromRgb(CByte(aryRGBd(0).ToString), CByte(aryRGBd(1).ToString), CByte(aryRGBd(2).ToString))
            Dim strRGBdut As String
            Dim aryRGBdut() As String
            strRGBdut = My.Computer.Registry.GetValue(DUONG_DAN_REGEDIT, "RGB_DUT", Nothing)
            aryRGBdut = Split(strRGBdut, strSeparator)
            aryRGB(2) = Autodesk.AutoCAD.Colors.Color.FromRgb(CByte(aryRGBdut(0).ToString), CByte(aryRGBdut(1).ToString), CByte(aryRGBdut(2).ToString))
            Dim strRGBkhac As String
            Dim aryRGBkhac() As String
            strRGBkhac = My.Computer.Registry.GetValue(DUONG_DAN_REGEDIT, "RGB_KHAC", Nothing)
            aryRGBkhac = Split(strRGBkhac, strSeparator)
            aryRGB(3) = Autodesk.AutoCAD.Colors.Color.FromRgb(CByte(aryRGBkhac(0).ToString), CByte(aryRGBkhac(1).ToString), CByte(aryRGBkhac(2).ToString))
            Dim strRGBmc As String
            Dim aryRGBmc() As String
            strRGBmc = My.Computer.Registry.GetValue(DUONG_DAN_REGEDIT, "RGB_MC", Nothing)
            aryRGBmc = Split(strRGBmc, strSeparator)
            aryRGB(4) = Autodesk.AutoCAD.Colors.Color.FromRgb(CByte(aryRGBmc(0).ToString), CByte(aryRGBmc(1).ToString), CByte(aryRGBmc(2).ToString))
            Dim strRGBtc As String
            Dim aryRGBtc() As String
            strRGBtc = My.Computer.Registry.GetValue(DUONG_DAN_REGEDIT, "RGB_TC", Nothing)
            aryRGBtc = Split(strRGBtc, strSeparator)
            aryRGB(5) = Autodesk.AutoCAD.Colors.Color.FromRgb(CByte(aryRGBtc(0).ToString), CByte(aryRGBtc(1).ToString), CByte(aryRGBtc(2).ToString))
            Dim strRGBtd As String
            Dim aryRGBtd() As String
            strRGBtd = My.Computer.Registry.GetValue(DUONG_DAN_REGEDIT, "RGB_TD", Nothing)
            aryRGBtd = Split(strRGBtd, strSeparator)
            aryRGB(6) = Autodesk.AutoCAD.Colors.Color.FromRgb(CByte(aryRGBtd(0).ToString), CByte(aryRGBtd(1).ToString), CByte(aryRGBtd(2).ToString))
            Dim strRGBtxt As String
            Dim aryRGBtxt() As String
            strRGBtxt = My.Computer.Registry.GetValue(DUONG_DAN_REGEDIT, "RGB_TEXT", Nothing)
            aryRGBtxt = Split(strRGBtxt, strSeparator)
            aryRGB(7) = Autodesk.AutoCAD.Colors.Color.FromRgb(CByte(aryRGBtxt(0).ToString), CByte(aryRGBtxt(1).ToString), CByte(aryRGBtxt(2).ToString))
            Dim strRGBtxtmc As String
            Dim aryRGBtxtmc() As String
            strRGBtxtmc = My.Computer.Registry.GetValue(DUONG_DAN_REGEDIT, "RGB_TEXT_MC", Nothing)
            aryRGBtxtmc = Split(strRGBtxtmc, strSeparator)
            aryRGB(8) = Autodesk.AutoCAD.Colors.Color.FromRgb(CByte(aryRGBtxtmc(0).ToString), CByte(aryRGBtxtmc(1).ToString), CByte(aryRGBtxtmc(2).ToString))
            Dim strRGBtruc As String
            Dim aryRGBtruc() As String
            strRGBtruc = My.Computer.Registry.GetValue(DUONG_DAN_REGEDIT, "RGB_TRUC", Nothing)
            aryRGBtruc = Split(strRGBtruc, strSeparator)
            aryRGB(9) = Autodesk.AutoCAD.Colors.Color.FromRgb(CByte(aryRGBtruc(0).ToString), CByte(aryRGBtruc(1).ToString), CByte(aryRGBtruc(2).ToString))
            ' j advances in step with the For Each, so it always indexes the color that belongs to
            ' the current name.
            Dim j As Integer = 0
            For Each strLayer As String In aryLayerName
                ' If two registry names are the same, the first pass adds the layer and the second
                ' pass finds it and recolors it, so the later color wins.
                If Not acLayerTable.Has(strLayer) Then
                    Using acLayerTblRec As New LayerTableRecord
                        acLayerTblRec.Name = strLayer
                        acLayerTblRec.Color = aryRGB(j)
                        ' The table was opened for read. Calling GetObject again with ForWrite
                        ' upgrades that same open object, so this happens only the first time a
                        ' layer has to be added.
                        If Not acLayerTable.IsWriteEnabled Then
                            acTrans.GetObject(db.LayerTableId, OpenMode.ForWrite)
                        End If
                        acLayerTable.Add(acLayerTblRec)
                        acTrans.AddNewlyCreatedDBObject(acLayerTblRec, True)
                    End Using
                Else
                    Dim acLayerTblRec As LayerTableRecord = DirectCast(acTrans.GetObject(acLayerTable. _
                        Item(strLayer), OpenMode.ForWrite), LayerTableRecord)
                    acLayerTblRec.Color = aryRGB(j)
                End If
                j = j + 1
            Next
            ' A single commit after the loop means that all ten layers change together, or none of
            ' them change if anything above throws.
            acTrans.Commit()
        End Using
    End Sub
End Module
