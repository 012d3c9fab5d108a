' Lets the user remap up to ten layers in the active drawing, swap one text style for another,
' swap one dimension style for another, and save or load the ten-row layer mapping as a file. Each
' row pairs a source combo (cob_layN), a target box (cbxN), a CheckBox that enables it and a
' colour button. A layer remap first renames and recolours source layers, then walks every block
' table record and moves entities off source layer names. Each drawing action locks the document,
' works inside one transaction, commits, regenerates the editor and shows a message; Save and Open
' share a fixed 20-line file layout.
Imports System.IO
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.DatabaseServices.Filters
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports vallaVan.frm_lay_text_dim

Partial Public Class frm_lay_text_dim
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs every enabled layer row inside a single transaction, so an Autodesk runtime error
    ''' anywhere leaves the transaction uncommitted and rolls back all renames and entity moves made
    ''' by this click.
    ''' </summary>
    Private Sub btn_Chuyen_Click(sender As Object, e As EventArgs) Handles btn_Chuyen.Click
        Try
            Dim ads_Doc As Document = Core.Application.DocumentManager.MdiActiveDocument
            Dim dwg As Database = ads_Doc.Database
            ' The lock is needed because the drawing is changed from a modeless form event,
            ' outside a command context.
            Using ads_Doc.LockDocument
                Using trans As Transaction = dwg.TransactionManager.StartTransaction
                    Dim layTable As LayerTable = DirectCast(trans.GetObject(dwg.LayerTableId, OpenMode.ForRead), LayerTable)

                    Dim Layer_New_Old1 As LayerTableRecord
                    ' A layer is renamed only when the source name exists and the target name does
                    ' not, since two layer records cannot share a name. If the target already
                    ' exists, this step is skipped and only the entity loop below moves objects
                    ' onto the existing target layer, merging the two.
                    If layTable.Has(cob_lay1.Text) = True AndAlso layTable.Has(cbx1.Text) = False Then
                        If CheckBox1.Checked = True Then
                            ' Layer 0 is never renamed. Its entities can still be moved to another
                            ' layer by the entity loop below.
                            If Not cob_lay1.Text = "0" Then
                                Layer_New_Old1 = DirectCast(trans.GetObject(layTable.Item(cob_lay1.Text), OpenMode.ForWrite), LayerTableRecord)
                                Layer_New_Old1.Name = cbx1.Text
                                ' Color.FromColor turns the button's System.Drawing colour into an
                                ' AutoCAD true colour. The colour is applied only when the rename
                                ' happens, never to a target layer that already existed.
                                Layer_New_Old1.Color = Color.FromColor(btnColor1.BackColor)
                                ' Returns the record to read mode once its edits are done; the
                                ' transaction still owns it and writes the changes on commit.
                                Layer_New_Old1.DowngradeOpen()
                            End If


                        End If

                    End If

                    ' Rows 2 to 10 repeat row 1's rules with their own controls. Rows run in
                    ' order, so a later row whose source equals an earlier row's new name sees the
                    ' renamed layer.
                    Dim Layer_New_Old2 As LayerTableRecord
                    If layTable.Has(cob_lay2.Text) = True AndAlso layTable.Has(cbx2.Text) = False Then
                        If CheckBox2.Checked = True Then
                            If Not cob_lay2.Text = "0" Then
                                Layer_New_Old2 = DirectCast(trans.GetObject(layTable.Item(cob_lay2.Text), OpenMode.ForWrite), LayerTableRecord)
                                Layer_New_Old2.Name = cbx2.Text
                                Layer_New_Old2.Color = Color.FromColor(btnColor2.BackColor)
                                Layer_New_Old2.DowngradeOpen()
                            End If


                        End If

                    End If

                    Dim Layer_New_Old3 As LayerTableRecord
                    If layTable.Has(cob_lay3.Text) = True AndAlso layTable.Has(cbx3.Text) = False Then
                        If CheckBox3.Checked = True Then
                            If Not cob_lay3.Text = "0" Then
                                Layer_New_Old3 = DirectCast(trans.GetObject(layTable.Item(cob_lay3.Text), OpenMode.ForWrite), LayerTableRecord)
                                Layer_New_Old3.Name = cbx3.Text
                                Layer_New_Old3.Color = Color.FromColor(btnColor3.BackColor)
                                Layer_New_Old3.DowngradeOpen()
                            End If


                        End If

                    End If

                    Dim Layer_New_Old4 As LayerTableRecord
                    If layTable.Has(cob_lay4.Text) = True AndAlso layTable.Has(cbx4.Text) = False Then
                        If CheckBox4.Checked = True Then
                            If Not cob_lay4.Text = "0" Then
                                Layer_New_Old4 = DirectCast(trans.GetObject(layTable.Item(cob_lay4.Text), OpenMode.ForWrite), LayerTableRecord)
                                Layer_New_Old4.Name = cbx4.Text
                                Layer_New_Old4.Color = Color.FromColor(btnColor4.BackColor)
                                Layer_New_Old4.DowngradeOpen()
                            End If


                        End If

                    End If

                    Dim Layer_New_Old5 As LayerTableRecord
                    If layTable.Has(cob_lay5.Text) = True AndAlso layTable.Has(cbx5.Text) = False Then
                        If CheckBox5.Checked = True Then
                            If Not cob_lay5.Text = "0" Then
                                Layer_New_Old5 = DirectCast(trans.GetObject(layTable.Item(cob_lay5.Text), OpenMode.ForWrite), LayerTableRecord)
                                Layer_New_Old5.Name = cbx5.Text
                                Layer_New_Old5.Color = Color.FromColor(btnColor5.BackColor)
                                Layer_New_Old5.DowngradeOpen()
                            End If

                        End If

                    End If

                    Dim Layer_New_Old6 As LayerTableRecord
                    If layTable.Has(cob_lay6.Text) = True AndAlso layTable.Has(cbx6.Text) = False Then
                        If CheckBox6.Checked = True Then
                            If Not cob_lay6.Text = "0" Then
                                Layer_New_Old6 = DirectCast(trans.GetObject(layTable.Item(cob_lay6.Text), OpenMode.ForWrite), LayerTableRecord)
                                Layer_New_Old6.Name = cbx6.Text
                                Layer_New_Old6.Color = Color.FromColor(btnColor6.BackColor)
                                Layer_New_Old6.DowngradeOpen()
                            End If


                        End If

                    End If

                    Dim Layer_New_Old7 As LayerTableRecord
                    If layTable.Has(cob_lay7.Text) = True AndAlso layTable.Has(cbx7.Text) = False Then
                        If CheckBox7.Checked = True Then
                            If Not cob_lay7.Text = "0" Then
                                Layer_New_Old7 = DirectCast(trans.GetObject(layTable.Item(cob_lay7.Text), OpenMode.ForWrite), LayerTableRecord)
                                Layer_New_Old7.Name = cbx7.Text
                                Layer_New_Old7.Color = Color.FromColor(btnColor7.BackColor)
                                Layer_New_Old7.DowngradeOpen()
                            End If


                        End If

                    End If

                    Dim Layer_New_Old8 As LayerTableRecord
                    If layTable.Has(cob_lay8.Text) = True AndAlso layTable.Has(cbx8.Text) = False Then
                        If CheckBox8.Checked = True Then
                            If Not cob_lay8.Text = "0" Then
                                Layer_New_Old8 = DirectCast(trans.GetObject(layTable.Item(cob_lay8.Text), OpenMode.ForWrite), LayerTableRecord)
                                Layer_New_Old8.Name = cbx8.Text
                                Layer_New_Old8.Color = Color.FromColor(btnColor8.BackColor)
                                Layer_New_Old8.DowngradeOpen()
                            End If


                        End If

                    End If

                    Dim Layer_New_Old9 As LayerTableRecord
                    If layTable.Has(cob_lay9.Text) = True AndAlso layTable.Has(cbx9.Text) = False Then
                        If CheckBox9.Checked = True Then
                            If Not cob_lay9.Text = "0" Then
                                Layer_New_Old9 = DirectCast(trans.GetObject(layTable.Item(cob_lay9.Text), OpenMode.ForWrite), LayerTableRecord)
                                Layer_New_Old9.Name = cbx9.Text
                                Layer_New_Old9.Color = Color.FromColor(btnColor9.BackColor)
                                Layer_New_Old9.DowngradeOpen()
                            End If


                        End If

                    End If

                    Dim Layer_New_Old10 As LayerTableRecord
                    If layTable.Has(cob_lay10.Text) = True AndAlso layTable.Has(cbx10.Text) = False Then
                        If CheckBox10.Checked = True Then
                            If Not cob_lay10.Text = "0" Then
                                Layer_New_Old10 = DirectCast(trans.GetObject(layTable.Item(cob_lay10.Text), OpenMode.ForWrite), LayerTableRecord)
                                Layer_New_Old10.Name = cbx10.Text
                                Layer_New_Old10.Color = Color.FromColor(btnColor10.BackColor)
                                Layer_New_Old10.DowngradeOpen()
                            End If


                        End If

                    End If

                    ' Iterates every block table record (model space, paper space layouts and
                    ' block definitions), so entities nested in block definitions are moved as
                    ' well as visible ones.
                    Dim blockTable As BlockTable = DirectCast(trans.GetObject(dwg.BlockTableId, OpenMode.ForRead), BlockTable)

                    For Each blockId As ObjectId In blockTable
                        Dim blockRecord As BlockTableRecord = DirectCast(trans.GetObject(blockId, OpenMode.ForRead), BlockTableRecord)
                        For Each objId As ObjectId In blockRecord
                            ' Each entity is opened for read and upgraded only when a row matches,
                            ' which keeps untouched objects out of the undo record.
                            Dim acEnt As Entity = DirectCast(trans.GetObject(objId, OpenMode.ForRead), Entity)

                            ' Entity.Layer reflects the layer record's current name, so for a row
                            ' whose layer was renamed above, its entities already report the new
                            ' name and no longer match here. Assigning a target name that has no
                            ' layer record raises an error that aborts the whole transaction.
                            If acEnt.Layer = cob_lay1.Text Then
                                If CheckBox1.Checked = True Then
                                    ' UpgradeOpen/DowngradeOpen brackets the write because the
                                    ' entity was opened for read, and later rows must read Layer
                                    ' again.
                                    acEnt.UpgradeOpen()
                                    acEnt.Layer = cbx1.Text
                                    acEnt.DowngradeOpen()
                                End If

                            End If

                            ' These checks are sequential on the same entity, so moves chain.
                            ' Example: row 1 maps A to B and row 2 maps B to C (neither renamed);
                            ' an entity on A is moved to B by row 1, then to C by row 2.
                            If acEnt.Layer = cob_lay2.Text Then
                                If CheckBox2.Checked = True Then
                                    acEnt.UpgradeOpen()
                                    acEnt.Layer = cbx2.Text
                                    acEnt.DowngradeOpen()
                                End If

                            End If

                            If acEnt.Layer = cob_lay3.Text Then
                                If CheckBox3.Checked = True Then
                                    acEnt.UpgradeOpen()
                                    acEnt.Layer = cbx3.Text
                                    acEnt.DowngradeOpen()
                                End If

                            End If

                            If acEnt.Layer = cob_lay4.Text Then
                                If CheckBox4.Checked = True Then
                                    acEnt.UpgradeOpen()
                                    acEnt.Layer = cbx4.Text
                                    acEnt.DowngradeOpen()
                                End If

                            End If

                            If acEnt.Layer = cob_lay5.Text Then
                                If CheckBox5.Checked = True Then
                                    acEnt.UpgradeOpen()
                                    acEnt.Layer = cbx5.Text
                                    acEnt.DowngradeOpen()
                                End If

                            End If

                            If acEnt.Layer = cob_lay6.Text Then
                                If CheckBox6.Checked = True Then
                                    acEnt.UpgradeOpen()
                                    acEnt.Layer = cbx6.Text
                                    acEnt.DowngradeOpen()
                                End If

                            End If

                            If acEnt.Layer = cob_lay7.Text Then
                                If CheckBox7.Checked = True Then
                                    acEnt.UpgradeOpen()
                                    acEnt.Layer = cbx7.Text
                                    acEnt.DowngradeOpen()
                                End If

                            End If

                            If acEnt.Layer = cob_lay8.Text Then
                                If CheckBox8.Checked = True Then
                                    acEnt.UpgradeOpen()
                                    acEnt.Layer = cbx8.Text
                                    acEnt.DowngradeOpen()
                                End If

                            End If

                            If acEnt.Layer = cob_lay9.Text Then
                                If CheckBox9.Checked = True Then
                                    acEnt.UpgradeOpen()
                                    acEnt.Layer = cbx9.Text
                                    acEnt.DowngradeOpen()
                                End If

                            End If

                            If acEnt.Layer = cob_lay10.Text Then
                                If CheckBox10.Checked = True Then
                                    acEnt.UpgradeOpen()
                                    acEnt.Layer = cbx10.Text
                                    acEnt.DowngradeOpen()
                                End If

                            End If

                        Next

                    Next

                    ' Nothing reaches the database until this commit; leaving the Using without it
                    ' discards every change above.
                    trans.Commit()

                End Using

            End Using

            ' Regen redraws the drawing so renamed layers, new colours and moved entities show at
            ' once.
            ads_Doc.Editor.Regen()
            MsgBox("Chuyển thành công", MsgBoxStyle.Information, "Thông báo")
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            ' Only Autodesk runtime exceptions are shown here; other exception types propagate out
            ' of the click handler.
            MsgBox("Lỗi!" & vbLf & ex.Message)
        End Try

    End Sub

    Private Sub btn_Save_Click(sender As Object, e As EventArgs) Handles btn_Save.Click
        Save_Layer_txt()

    End Sub

    ''' <summary>
    ''' Writes the current ten source names and ten target names to a user-chosen .lay file.
    ''' Checkbox states and colours are not saved.
    ''' </summary>
    Sub Save_Layer_txt()
        Dim SaveFileDialog As New SaveFileDialog()
        SaveFileDialog.Title = "Save file"
        SaveFileDialog.FileName = "Layer"
        SaveFileDialog.Filter = "Layer File|*.lay"

        If SaveFileDialog.ShowDialog() = DialogResult.OK Then
            ' The file is written with a plain StreamWriter and closed explicitly; Open_Layer_txt
            ' reads it back line by line.
            Dim strm As New StreamWriter(SaveFileDialog.FileName)
            strm.WriteLine(cob_lay1.Text & vbCrLf & cob_lay2.Text & vbCrLf & cob_lay3.Text & vbCrLf & cob_lay4.Text & vbCrLf & cob_lay5.Text & vbCrLf & cob_lay6.Text & vbCrLf & cob_lay7.Text & vbCrLf & cob_lay8.Text & vbCrLf & cob_lay9.Text & vbCrLf & cob_lay10.Text)
            ' Target names follow directly after the sources, giving the fixed 20-line order that
            ' Open_Layer_txt indexes into.
            strm.WriteLine(cbx1.Text & vbCrLf & cbx2.Text & vbCrLf & cbx3.Text & vbCrLf & cbx4.Text & vbCrLf & cbx5.Text & vbCrLf & cbx6.Text & vbCrLf & cbx7.Text & vbCrLf & cbx8.Text & vbCrLf & cbx9.Text & vbCrLf & cbx10.Text)
            strm.Close()
        End If
    End Sub

    ''' <summary>
    ''' Loads a .lay file in the layout written by Save_Layer_txt: indexes 0–9 fill the source
    ''' combos and 10–19 fill the target boxes.
    ''' </summary>
    Sub Open_Layer_txt()

        Dim openFileDialog1 As New OpenFileDialog
        openFileDialog1.Title = "Open file"
        openFileDialog1.FileName = ""
        openFileDialog1.Filter = "Layer File|*.lay"
        If openFileDialog1.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            ' ReadAllLines splits on line breaks, so a file with fewer than 20 lines raises
            ' IndexOutOfRangeException at the first missing index, which nothing in this method
            ' catches. Fields assigned before that point keep their new values.
            Dim lineArray() As String = System.IO.File.ReadAllLines(openFileDialog1.FileName)
            ' Setting Text on a combo puts the name into it directly, even when it is not in the
            ' combo's item list; nothing here checks that the layer exists in the drawing.
            cob_lay1.Text = lineArray(0)
            cob_lay2.Text = lineArray(1)
            cob_lay3.Text = lineArray(2)
            cob_lay4.Text = lineArray(3)
            cob_lay5.Text = lineArray(4)
            cob_lay6.Text = lineArray(5)
            cob_lay7.Text = lineArray(6)
            cob_lay8.Text = lineArray(7)
            cob_lay9.Text = lineArray(8)
            cob_lay10.Text = lineArray(9)
            ' Index 10 is the first line of the second block written by Save_Layer_txt, the target
            ' name for row 1.
            cbx1.Text = lineArray(10)
            cbx2.Text = lineArray(11)
            cbx3.Text = lineArray(12)
            cbx4.Text = lineArray(13)
            cbx5.Text = lineArray(14)
            cbx6.Text = lineArray(15)
            cbx7.Text = lineArray(16)
            cbx8.Text = lineArray(17)
            cbx9.Text = lineArray(18)
            cbx10.Text = lineArray(19)
        End If
    End Sub

    Private Sub btn_Open_Click(sender As Object, e As EventArgs) Handles btn_Open.Click
        Open_Layer_txt()
    End Sub

    ''' <summary>
    ''' Reassigns every single-line and multiline text whose style name equals cbxTextStyle0 to the
    ''' style named in cbxTextStyle1. Only the current space is scanned, so text inside block
    ''' definitions or other layouts keeps its style.
    ''' </summary>
    Private Sub btnChuyenText_Click(sender As Object, e As EventArgs) Handles btnChuyenText.Click
        Dim ads_Doc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim dwg As Database = ads_Doc.Database
        ' Here the Try sits inside the lock, so the document is unlocked by the Using even when an
        ' Autodesk error is caught.
        Using ads_Doc.LockDocument
            Try
                Using trans As Transaction = dwg.TransactionManager.StartTransaction

                    Dim txtTable As TextStyleTable = DirectCast(trans.GetObject(dwg.TextStyleTableId, OpenMode.ForRead), TextStyleTable)
                    ' CurrentSpaceId is model space or the active layout, depending on which space
                    ' is current.
                    Dim blkTable As BlockTableRecord = DirectCast(trans.GetObject(dwg.CurrentSpaceId, OpenMode.ForRead), BlockTableRecord)
                    For Each objId As ObjectId In blkTable
                        ' Comparing ObjectClass on the ObjectId filters by type without opening
                        ' each object, so only DBText and MText are opened.
                        If objId.ObjectClass = RXObject.GetClass(GetType(DBText)) Then
                            Dim acText As DBText = DirectCast(trans.GetObject(objId, OpenMode.ForRead), DBText)
                            If acText.TextStyleName = cbxTextStyle0.Text Then
                                acText.UpgradeOpen()
                                ' TextStyleTable.Item raises an error when cbxTextStyle1 names no
                                ' style; the exception aborts the transaction and every text
                                ' already changed in this click is rolled back. The object stays
                                ' open for write until commit.
                                acText.TextStyleId = txtTable.Item(cbxTextStyle1.Text)
                            End If
                        End If
                        ' MText is a separate class from DBText, so it needs its own check; an
                        ' object matches at most one of the two.
                        If objId.ObjectClass = RXObject.GetClass(GetType(MText)) Then
                            Dim acText As MText = DirectCast(trans.GetObject(objId, OpenMode.ForRead), MText)
                            If acText.TextStyleName = cbxTextStyle0.Text Then
                                acText.UpgradeOpen()
                                acText.TextStyleId = txtTable.Item(cbxTextStyle1.Text)
                            End If
                        End If
                    Next
                    trans.Commit()
                End Using
                ads_Doc.Editor.Regen()
                MsgBox("Chuyển thành công", MsgBoxStyle.Information, "Thông báo")
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                MsgBox("Lỗi!" & vbLf & ex.Message)
            End Try

        End Using


    End Sub

    ''' <summary>
    ''' Moves rotated and aligned dimensions from the style in cbxDimStyle0 to the style in
    ''' cbxDimStyle1 across all block table records, then erases the old style if nothing still
    ''' references it. Other dimension kinds, such as radial or angular, are not reassigned and keep
    ''' the old style alive.
    ''' </summary>
    Private Sub btnChuyenDim_Click(sender As Object, e As EventArgs) Handles btnChuyenDim.Click
        Dim ads_Doc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim dwg As Database = ads_Doc.Database

        Using ads_Doc.LockDocument
            Try

                ' Reassignment is committed in its own transaction first, so the purge check in
                ' the second transaction sees dimensions that no longer reference the old style.
                Using trans As Transaction = dwg.TransactionManager.StartTransaction
                    Dim dimsTable As DimStyleTable = DirectCast(trans.GetObject(dwg.DimStyleTableId, OpenMode.ForRead), DimStyleTable)
                    Dim blockTable As BlockTable = DirectCast(trans.GetObject(dwg.BlockTableId, OpenMode.ForRead), BlockTable)
                    For Each blockId As ObjectId In blockTable
                        Dim blockRecord As BlockTableRecord = DirectCast(trans.GetObject(blockId, OpenMode.ForRead), BlockTableRecord)
                        For Each objId As ObjectId In blockRecord
                            If objId.ObjectClass = RXObject.GetClass(GetType(RotatedDimension)) Then
                                Dim acDimension = DirectCast(trans.GetObject(objId, OpenMode.ForRead), RotatedDimension)
                                If acDimension.DimensionStyleName = cbxDimStyle0.Text Then
                                    acDimension.UpgradeOpen()
                                    ' DimStyleTable.Item raises an error when cbxDimStyle1 names
                                    ' no style, which aborts this first transaction and skips the
                                    ' erase step.
                                    acDimension.DimensionStyle = dimsTable.Item(cbxDimStyle1.Text)
                                End If
                            End If
                            If objId.ObjectClass = RXObject.GetClass(GetType(AlignedDimension)) Then
                                Dim acDimension = DirectCast(trans.GetObject(objId, OpenMode.ForRead), AlignedDimension)
                                If acDimension.DimensionStyleName = cbxDimStyle0.Text Then
                                    acDimension.UpgradeOpen()
                                    acDimension.DimensionStyle = dimsTable.Item(cbxDimStyle1.Text)
                                End If
                            End If

                        Next
                    Next
                    ' After this commit the reassigned dimensions are kept even if the later erase
                    ' step fails.
                    trans.Commit()
                End Using

                Using trans As Transaction = dwg.TransactionManager.StartTransaction
                    Dim dimsTable As DimStyleTable = DirectCast(trans.GetObject(dwg.DimStyleTableId, OpenMode.ForRead), DimStyleTable)
                    ' The old style record is opened for write before the purge test so it can be
                    ' erased in the same transaction.
                    Dim dimsTableRecord As DimStyleTableRecord = DirectCast(trans.GetObject(dimsTable.Item(cbxDimStyle0.Text), OpenMode.ForWrite), DimStyleTableRecord)
                    Dim ids As New ObjectIdCollection
                    ids.Add(dimsTable.Item(cbxDimStyle0.Text))
                    ' Database.Purge removes from the collection every id that is still
                    ' referenced. Example: if an angular dimension still uses the old style, its
                    ' id is removed, Count becomes 0 and the style is kept.
                    dwg.Purge(ids)
                    ' The style is erased only when it survived the purge, meaning the database
                    ' found no remaining references to it.
                    If ids.Count > 0 Then dimsTableRecord.Erase()
                    trans.Commit()
                End Using

                ' Regen refreshes the display so dimensions draw with the new style's settings.
                ads_Doc.Editor.Regen()
                MsgBox("Chuyển thành công", MsgBoxStyle.Information, "Thông báo")
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                MsgBox("Lỗi!" & vbLf & ex.Message)
            End Try

        End Using

    End Sub


End Class
