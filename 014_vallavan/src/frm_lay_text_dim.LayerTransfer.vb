' Handlers on a Windows form that edit the active AutoCAD drawing in bulk. They rename layers and
' move entities between layers, retarget text to another text style, and retarget dimensions to
' another dimension style. Each editing handler locks the document, opens a transaction, and
' changes objects opened for read only after upgrading them. It commits, regenerates the view, and
' reports success or the AutoCAD error in a message box. A second pair of handlers saves and loads
' the ten source and ten target layer names as a 20-line text file. The form's fields and the
' drawing are the only shared state.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Colors
Imports System.IO
Partial Public Class frm_lay_text_dim
    Inherits System.Windows.Forms.Form

#Region "chuyển lớp"

    ''' <summary>
    ''' Applies up to ten rows, each row being a source combo, a target combo, a colour button and a
    ''' check box. It runs in two passes inside one transaction: first it renames existing layers,
    ''' then it walks every block table record (model space, layouts and block definitions) and
    ''' moves entities to the target names. The lock lets the form write to the drawing outside a
    ''' command, and nothing is saved unless Commit is reached.
    ''' </summary>
    Private Sub btn_Chuyen_Click(sender As Object, e As EventArgs) Handles btn_Chuyen.Click
        Dim acDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database
        Try
            Using acDocLock As DocumentLock = acDoc.LockDocument()
                Using trans As Transaction = acCurDb.TransactionManager.StartTransaction()
                    Dim acLyrTbl As LayerTable = DirectCast(trans.GetObject(acCurDb.LayerTableId, OpenMode.ForRead), LayerTable)
                    ' A row renames its source layer only when the source exists, no layer already
                    ' has the target name, the row is checked, and the source is not layer "0",
                    ' which AutoCAD does not allow to be renamed. Example: source "A", target "B",
                    ' with "B" absent, renames "A" to "B". If "B" already exists, the rename is
                    ' skipped and only the entity pass below acts.
                    If acLyrTbl.Has(cob_lay1.Text) = True AndAlso acLyrTbl.Has(cbx1.Text) = False AndAlso CheckBox1.Checked = True AndAlso cob_lay1.Text <> "0" Then
                        Dim acLyrTblRec1 As LayerTableRecord = DirectCast(trans.GetObject(acLyrTbl(cob_lay1.Text), OpenMode.ForWrite), LayerTableRecord)
                        acLyrTblRec1.Name = cbx1.Text
                        ' The colour button's System.Drawing back colour becomes the layer's
                        ' AutoCAD true colour.
                        acLyrTblRec1.Color = Color.FromColor(btnColor1.BackColor)
                        ' Returns the record to read mode so that later rows can read it through
                        ' the same transaction.
                        acLyrTblRec1.DowngradeOpen()
                    End If
                    If acLyrTbl.Has(cob_lay2.Text) = True AndAlso acLyrTbl.Has(cbx2.Text) = False AndAlso CheckBox2.Checked = True AndAlso cob_lay2.Text <> "0" Then
                        Dim acLyrTblRec2 As LayerTableRecord = DirectCast(trans.GetObject(acLyrTbl(cob_lay2.Text), OpenMode.ForWrite), LayerTableRecord)
                        acLyrTblRec2.Name = cbx2.Text
                        acLyrTblRec2.Color = Color.FromColor(btnColor2.BackColor)
                        acLyrTblRec2.DowngradeOpen()
                    End If
                    If acLyrTbl.Has(cob_lay3.Text) = True AndAlso acLyrTbl.Has(cbx3.Text) = False AndAlso CheckBox3.Checked = True AndAlso cob_lay3.Text <> "0" Then
                        Dim acLyrTblRec3 As LayerTableRecord = DirectCast(trans.GetObject(acLyrTbl(cob_lay3.Text), OpenMode.ForWrite), LayerTableRecord)
                        acLyrTblRec3.Name = cbx3.Text
                        acLyrTblRec3.Color = Color.FromColor(btnColor3.BackColor)
                        acLyrTblRec3.DowngradeOpen()
                    End If
                    If acLyrTbl.Has(cob_lay4.Text) = True AndAlso acLyrTbl.Has(cbx4.Text) = False AndAlso CheckBox4.Checked = True AndAlso cob_lay4.Text <> "0" Then
                        Dim acLyrTblRec4 As LayerTableRecord = DirectCast(trans.GetObject(acLyrTbl(cob_lay4.Text), OpenMode.ForWrite), LayerTableRecord)
                        acLyrTblRec4.Name = cbx4.Text
                        acLyrTblRec4.Color = Color.FromColor(btnColor4.BackColor)
                        acLyrTblRec4.DowngradeOpen()
                    End If
                    If acLyrTbl.Has(cob_lay5.Text) = True AndAlso acLyrTbl.Has(cbx5.Text) = False AndAlso CheckBox5.Checked = True AndAlso cob_lay5.Text <> "0" Then
                        Dim acLyrTblRec5 As LayerTableRecord = DirectCast(trans.GetObject(acLyrTbl(cob_lay5.Text), OpenMode.ForWrite), LayerTableRecord)
                        acLyrTblRec5.Name = cbx5.Text
                        acLyrTblRec5.Color = Color.FromColor(btnColor5.BackColor)
                        acLyrTblRec5.DowngradeOpen()
                    End If
                    If acLyrTbl.Has(cob_lay6.Text) = True AndAlso acLyrTbl.Has(cbx6.Text) = False AndAlso CheckBox6.Checked = True AndAlso cob_lay6.Text <> "0" Then
                        Dim acLyrTblRec6 As LayerTableRecord = DirectCast(trans.GetObject(acLyrTbl(cob_lay6.Text), OpenMode.ForWrite), LayerTableRecord)
                        acLyrTblRec6.Name = cbx6.Text
                        acLyrTblRec6.Color = Color.FromColor(btnColor6.BackColor)
                        acLyrTblRec6.DowngradeOpen()
                    End If
                    If acLyrTbl.Has(cob_lay7.Text) = True AndAlso acLyrTbl.Has(cbx7.Text) = False AndAlso CheckBox7.Checked = True AndAlso cob_lay7.Text <> "0" Then
                        Dim acLyrTblRec7 As LayerTableRecord = DirectCast(trans.GetObject(acLyrTbl(cob_lay7.Text), OpenMode.ForWrite), LayerTableRecord)
                        acLyrTblRec7.Name = cbx7.Text
                        acLyrTblRec7.Color = Color.FromColor(btnColor7.BackColor)
                        acLyrTblRec7.DowngradeOpen()
                    End If
                    If acLyrTbl.Has(cob_lay8.Text) = True AndAlso acLyrTbl.Has(cbx8.Text) = False AndAlso CheckBox8.Checked = True AndAlso cob_lay8.Text <> "0" Then
                        Dim acLyrTblRec8 As LayerTableRecord = DirectCast(trans.GetObject(acLyrTbl(cob_lay8.Text), OpenMode.ForWrite), LayerTableRecord)
                        acLyrTblRec8.Name = cbx8.Text
                        acLyrTblRec8.Color = Color.FromColor(btnColor8.BackColor)
                        acLyrTblRec8.DowngradeOpen()
                    End If
                    If acLyrTbl.Has(cob_lay9.Text) = True AndAlso acLyrTbl.Has(cbx9.Text) = False AndAlso CheckBox9.Checked = True AndAlso cob_lay9.Text <> "0" Then
                        Dim acLyrTblRec9 As LayerTableRecord = DirectCast(trans.GetObject(acLyrTbl(cob_lay9.Text), OpenMode.ForWrite), LayerTableRecord)
                        acLyrTblRec9.Name = cbx9.Text
                        acLyrTblRec9.Color = Color.FromColor(btnColor9.BackColor)
                        acLyrTblRec9.DowngradeOpen()
                    End If
                    If acLyrTbl.Has(cob_lay10.Text) = True AndAlso acLyrTbl.Has(cbx10.Text) = False AndAlso CheckBox10.Checked = True AndAlso cob_lay10.Text <> "0" Then
                        Dim acLyrTblRec10 As LayerTableRecord = DirectCast(trans.GetObject(acLyrTbl(cob_lay10.Text), OpenMode.ForWrite), LayerTableRecord)
                        acLyrTblRec10.Name = cbx10.Text
                        acLyrTblRec10.Color = Color.FromColor(btnColor10.BackColor)
                        acLyrTblRec10.DowngradeOpen()
                    End If
                    ' Entity pass. The layer name is compared by text, so entities on a layer that
                    ' was just renamed already report the new name and no longer match their row's
                    ' source. This pass therefore moves entities mainly when the rename was
                    ' skipped because the target existed. Layer "0" is not excluded here, and
                    ' every object in a block table record is cast to Entity.
                    Dim acBlkTbl As BlockTable = DirectCast(trans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead), BlockTable)
                    For Each acObjId As ObjectId In acBlkTbl
                        Dim acBlkTblRec As BlockTableRecord = DirectCast(trans.GetObject(acObjId, OpenMode.ForRead), BlockTableRecord)
                        For Each acObjIdR As ObjectId In acBlkTblRec
                            Dim acEnt As Entity = DirectCast(trans.GetObject(acObjIdR, OpenMode.ForRead), Entity)
                            ' The rows are tested in order against the entity's current layer, so
                            ' one entity can move more than once. Example: row 1 maps "A" to "B"
                            ' and row 2 maps "B" to "C", so an entity on "A" ends on "C".
                            If acEnt.Layer = cob_lay1.Text AndAlso CheckBox1.Checked = True Then
                                ' The entity was opened for read, so it must be upgraded before
                                ' Layer can be written, and it is downgraded again so that the
                                ' next row's test works the same way.
                                acEnt.UpgradeOpen()
                                acEnt.Layer = cbx1.Text
                                acEnt.DowngradeOpen()
                            End If
                            If acEnt.Layer = cob_lay2.Text AndAlso CheckBox2.Checked = True Then
                                acEnt.UpgradeOpen()
                                acEnt.Layer = cbx2.Text
                                acEnt.DowngradeOpen()
                            End If
                            If acEnt.Layer = cob_lay3.Text AndAlso CheckBox3.Checked = True Then
                                acEnt.UpgradeOpen()
                                acEnt.Layer = cbx3.Text
                                acEnt.DowngradeOpen()
                            End If
                            If acEnt.Layer = cob_lay4.Text AndAlso CheckBox4.Checked = True Then
                                acEnt.UpgradeOpen()
                                acEnt.Layer = cbx4.Text
                                acEnt.DowngradeOpen()
                            End If
                            If acEnt.Layer = cob_lay5.Text AndAlso CheckBox5.Checked = True Then
                                acEnt.UpgradeOpen()
                                acEnt.Layer = cbx5.Text
                                acEnt.DowngradeOpen()
                            End If
                            If acEnt.Layer = cob_lay6.Text AndAlso CheckBox6.Checked = True Then
                                acEnt.UpgradeOpen()
                                acEnt.Layer = cbx6.Text
                                acEnt.DowngradeOpen()
                            End If
                            If acEnt.Layer = cob_lay7.Text AndAlso CheckBox7.Checked = True Then
                                acEnt.UpgradeOpen()
                                acEnt.Layer = cbx7.Text
                                acEnt.DowngradeOpen()
                            End If
                            If acEnt.Layer = cob_lay8.Text AndAlso CheckBox8.Checked = True Then
                                acEnt.UpgradeOpen()
                                acEnt.Layer = cbx8.Text
                                acEnt.DowngradeOpen()
                            End If
                            If acEnt.Layer = cob_lay9.Text AndAlso CheckBox9.Checked = True Then
                                acEnt.UpgradeOpen()
                                acEnt.Layer = cbx9.Text
                                acEnt.DowngradeOpen()
                            End If
                            If acEnt.Layer = cob_lay10.Text AndAlso CheckBox10.Checked = True Then
                                acEnt.UpgradeOpen()
                                acEnt.Layer = cbx10.Text
                                acEnt.DowngradeOpen()
                            End If
                        Next
                    Next
                    ' Commits both the renames and the moves together. An AutoCAD exception thrown
                    ' earlier skips this line, and disposing the transaction then discards every
                    ' change.
                    trans.Commit()
                End Using
            End Using
            ' Regen runs after the transaction has closed, so the display shows the committed
            ' layer state.
            acDoc.Editor.Regen()
            MsgBox("Chuyển thành công", vbInformation + vbOKOnly, "Thông báo")
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            ' Only AutoCAD runtime exceptions are caught and shown; other exception types
            ' propagate out of the handler.
            MsgBox("Lỗi!" & vbLf & ex.Message)
        End Try
    End Sub
    Private Sub btn_Save_Click(sender As Object, e As EventArgs) Handles btn_Save.Click
        Save_Layer_txt()
    End Sub
    Sub Save_Layer_txt()
        Dim save As New SaveFileDialog()
        save.Title = "Save file"
        save.FileName = "Layer"
        save.Filter = "Layer File|*.lay"
        If save.ShowDialog = Windows.Forms.DialogResult.OK Then
            ' The writer is closed explicitly after writing, so the file stays open if a write
            ' throws before Close.
            Dim w As New StreamWriter(save.FileName)
            w.WriteLine(cob_lay1.Text & vbCrLf & cob_lay2.Text & vbCrLf & cob_lay3.Text & vbCrLf & cob_lay4.Text & vbCrLf & cob_lay5.Text & vbCrLf & cob_lay6.Text & vbCrLf & cob_lay7.Text & vbCrLf & cob_lay8.Text & vbCrLf & cob_lay9.Text & vbCrLf & cob_lay10.Text)
            w.WriteLine(cbx1.Text & vbCrLf & cbx2.Text & vbCrLf & cbx3.Text & vbCrLf & cbx4.Text & vbCrLf & cbx5.Text & vbCrLf & cbx6.Text & vbCrLf & cbx7.Text & vbCrLf & cbx8.Text & vbCrLf & cbx9.Text & vbCrLf & cbx10.Text)
            w.Close()
        End If
    End Sub
    Sub Open_Layer_txt()
        Dim open As New OpenFileDialog()
        open.Title = "Open file"
        open.FileName = ""
        open.Filter = "Layer File|*.lay"
        If open.ShowDialog = Windows.Forms.DialogResult.OK Then
            ' A name containing a line break shifts every later field. A file with fewer than 20
            ' lines makes the indexing throw after the earlier fields have already been set.
            Dim r As String() = File.ReadAllLines(open.FileName)
            cob_lay1.Text = r(0)
            cob_lay2.Text = r(1)
            cob_lay3.Text = r(2)
            cob_lay4.Text = r(3)
            cob_lay5.Text = r(4)
            cob_lay6.Text = r(5)
            cob_lay7.Text = r(6)
            cob_lay8.Text = r(7)
            cob_lay9.Text = r(8)
            cob_lay10.Text = r(9)
            cbx1.Text = r(10)
            cbx2.Text = r(11)
            cbx3.Text = r(12)
            cbx4.Text = r(13)
            cbx5.Text = r(14)
            cbx6.Text = r(15)
            cbx7.Text = r(16)
            cbx8.Text = r(17)
            cbx9.Text = r(18)
            cbx10.Text = r(19)
        End If
    End Sub
    Private Sub btn_Open_Click(sender As Object, e As EventArgs) Handles btn_Open.Click
        Open_Layer_txt()
    End Sub
#End Region

    ''' <summary>
    ''' Retargets single-line and multiline text from the style named in cbxTextStyle0 to the one in
    ''' cbxTextStyle1. Only entities directly in the current space are visited, so text inside block
    ''' definitions or other layouts is left as it is.
    ''' </summary>
    Private Sub btnChuyenText_Click(sender As Object, e As EventArgs) Handles btnChuyenText.Click
        Dim acDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database
        Using acDocLock As DocumentLock = acDoc.LockDocument()
            Try
                Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
                    Dim ts As TextStyleTable = DirectCast(acTrans.GetObject(acCurDb.TextStyleTableId, OpenMode.ForRead), TextStyleTable)
                    Dim acBlkTblRec As BlockTableRecord = DirectCast(acTrans.GetObject(acCurDb.CurrentSpaceId, OpenMode.ForRead), BlockTableRecord)
                    For Each acObjId As ObjectId In acBlkTblRec
                        ' Comparing ObjectClass before opening avoids opening non-text objects.
                        ' The match is exact, so subclasses of DBText such as attribute
                        ' definitions are not picked up.
                        If acObjId.ObjectClass = RXObject.GetClass(GetType(DBText)) Then
                            Dim dbTxt As DBText = DirectCast(acTrans.GetObject(acObjId, OpenMode.ForRead), DBText)
                            If dbTxt.TextStyleName = cbxTextStyle0.Text Then
                                dbTxt.UpgradeOpen()
                                ' The style table's indexer needs the target name to exist. If it
                                ' is missing, the call throws before Commit, so no text in this
                                ' run is changed.
                                dbTxt.TextStyleId = ts(cbxTextStyle1.Text)
                            End If
                        End If
                        If acObjId.ObjectClass = RXObject.GetClass(GetType(MText)) Then
                            Dim mTxt As MText = DirectCast(acTrans.GetObject(acObjId, OpenMode.ForRead), MText)
                            If mTxt.TextStyleName = cbxTextStyle0.Text Then
                                mTxt.UpgradeOpen()
                                mTxt.TextStyleId = ts(cbxTextStyle1.Text)
                            End If
                        End If
                    Next
                    ' Regen and the success message follow only after this commit has succeeded.
                    acTrans.Commit()
                End Using
                acDoc.Editor.Regen()
                MsgBox("Chuyển thành công", vbInformation + vbOKOnly, "Thông báo")
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                MsgBox("Lỗi!" & vbLf & ex.Message)
            End Try
        End Using
    End Sub


    ''' <summary>
    ''' Retargets rotated and aligned dimensions in every block table record from style cbxDimStyle0
    ''' to cbxDimStyle1, then tries to remove the source style. Other dimension types keep their
    ''' style.
    ''' </summary>
    Private Sub btnChuyenDim_Click(sender As Object, e As EventArgs) Handles btnChuyenDim.Click
        Dim acDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database
        Using acDocLock As DocumentLock = acDoc.LockDocument()
            Try
                Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
                    Dim ds As DimStyleTable = DirectCast(acTrans.GetObject(acCurDb.DimStyleTableId, OpenMode.ForRead), DimStyleTable)
                    Dim acBlkTbl As BlockTable = DirectCast(acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead), BlockTable)
                    For Each bltID As ObjectId In acBlkTbl
                        Dim acBlkTblRec As BlockTableRecord = DirectCast(acTrans.GetObject(bltID, OpenMode.ForRead), BlockTableRecord)
                        For Each acObjId As ObjectId In acBlkTblRec
                            ' Matching is by exact runtime class, checked on the ObjectId so that
                            ' only dimensions are opened.
                            If acObjId.ObjectClass = RXObject.GetClass(GetType(RotatedDimension)) Then
                                Dim rDimension As RotatedDimension = DirectCast(acTrans.GetObject(acObjId, OpenMode.ForRead), RotatedDimension)
                                If rDimension.DimensionStyleName = cbxDimStyle0.Text Then
                                    rDimension.UpgradeOpen()
                                    rDimension.DimensionStyle = ds(cbxDimStyle1.Text)
                                End If
                            End If
                            If acObjId.ObjectClass = RXObject.GetClass(GetType(AlignedDimension)) Then
                                Dim aDimension As AlignedDimension = DirectCast(acTrans.GetObject(acObjId, OpenMode.ForRead), AlignedDimension)
                                If aDimension.DimensionStyleName = cbxDimStyle0.Text Then
                                    aDimension.UpgradeOpen()
                                    aDimension.DimensionStyle = ds(cbxDimStyle1.Text)
                                End If
                            End If
                        Next
                    Next
                    ' This commit must come first so that the reassigned dimensions no longer
                    ' reference the source style when the purge below checks its references.
                    acTrans.Commit()
                End Using
                ' In a second transaction, Purge removes from the collection any id that is still
                ' referenced. The style is erased only if its id survives, meaning nothing uses it
                ' anymore. A missing source name makes the lookup throw here, after the dimension
                ' changes are already committed.
                Using acTran As Transaction = acCurDb.TransactionManager.StartTransaction()
                    Dim acDims As DimStyleTable = DirectCast(acTran.GetObject(acCurDb.DimStyleTableId, OpenMode.ForRead), DimStyleTable)
                    Dim acDimsRec As DimStyleTableRecord = DirectCast(acTran.GetObject(acDims(cbxDimStyle0.Text), OpenMode.ForWrite), DimStyleTableRecord)
                    Dim idsCol As New ObjectIdCollection()
                    idsCol.Add(acDims(cbxDimStyle0.Text))
                    ' Purge only filters the collection and does not erase anything, which is why
                    ' Erase is called separately on the record opened for write above.
                    acCurDb.Purge(idsCol)
                    If idsCol.Contains(acDimsRec.ObjectId) Then
                        acDimsRec.Erase()
                    End If
                    acTran.Commit()
                End Using
                acDoc.Editor.Regen()
                MsgBox("Chuyển thành công", vbInformation + vbOKOnly, "Thông báo")
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                MsgBox("Lỗi!" & vbLf & ex.Message)
            End Try
        End Using
    End Sub

End Class
