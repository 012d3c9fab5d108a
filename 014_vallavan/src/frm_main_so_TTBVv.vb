' Renumbers drawing sheets and builds a sheet-list table in the active AutoCAD drawing. It works
' on single-line texts or on title-block attributes, depending on rdBlock. btnSelect_Click writes
' prefix, zero-padded counter and suffix into the picked texts or attributes, in position order.
' btnThongKe_Click reads sheet names and numbers, pairs them by their sorted order, and draws a
' bordered table at a picked point through AddLine_STT, AddTitle and AddRow. Both handlers use the
' same ordering rule from rdLeftToRight, and both fill frm_block_khung_ten with the tags of one
' sample block so the user can choose attributes.
Imports System
Imports System.Collections.Generic
Imports System.Data
Imports System.Windows.Forms
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports sxcad.mdl_so_ttbv
Imports sxcad.mdl_new_open_save

Public Class frm_main_so_TTBVv
    ''' <summary>
    ''' Passed to SaveFormSertting when the form closes, along with the form itself.
    ''' </summary>
    Public KYHIEU As String = "SO_TTBV"
   

    ''' <summary>
    ''' Renumbers the chosen objects. In text mode, one sample DTEXT fixes the layer, and every TEXT
    ''' picked on that layer is rewritten. In block mode, one sample block supplies the tag list,
    ''' and the tag chosen in cbxAttSBV is rewritten in each picked block. Either way the objects
    ''' are sorted first, so the counter follows their placement on the sheet.
    ''' </summary>
    Private Sub btnSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelect.Click

        ' Passes the AutoCAD main window handle to SetFocus before any editor prompt, so the picks
        ' below happen in the drawing rather than on this form.
        vallavan.mdl_so_ttbv.SetFocus(Autodesk.AutoCAD.ApplicationServices.Core.Application.MainWindow.Handle)

        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Dim ed As Editor = doc.Editor

        ' The lock is held across the whole handler because the transactions below open entities
        ' for write from a form event, not from a command.
        Using doc.LockDocument()
            If rdBlock.Checked = False Then '------------------------- text
                Dim rs1 As PromptEntityResult = ed.GetEntity(vbLf & "Chọn text ký hiệu bản vẽ: ")
                If rs1.Status <> PromptStatus.OK Then Return
                Dim id As ObjectId = rs1.ObjectId
                Dim layer As String

                ' Checking the object class before GetObject keeps a picked line or block from
                ' reaching the DBText assignment.
                If id.ObjectClass <> RXObject.GetClass(GetType(DBText)) Then
                    ed.WriteMessage(vbLf & "Chọn đối tượng là DTEXT!")
                    Exit Sub
                Else
                    Dim dText As DBText

                    Using tr1 As Transaction = db.TransactionManager.StartTransaction()
                        dText = tr1.GetObject(id, OpenMode.ForRead)
                        If dText IsNot Nothing Then
                            layer = dText.Layer
                        Else
                            ed.WriteMessage(vbLf & "Lỗi!")
                            Exit Sub
                        End If
                        tr1.Commit()
                    End Using
                End If

                ' Only TEXT entities on the sample's layer pass the filter, so each id returned
                ' later can be opened as DBText.
                Dim filterlist = New TypedValue() {New TypedValue(DxfCode.Operator, "<and"), _
                                                   New TypedValue(DxfCode.Start, "TEXT"), _
                                                   New TypedValue(DxfCode.LayerName, layer), _
                                                   New TypedValue(DxfCode.Operator, "and>")}
                Dim filter = New SelectionFilter(filterlist)
                Dim opts As New PromptSelectionOptions()
                opts.MessageForAdding = vbLf & "Chọn các đối tượng : "
                Dim rs As PromptSelectionResult = ed.GetSelection(opts, filter)

                If rs.Status <> PromptStatus.OK Then Return

                Dim ids() As ObjectId = rs.Value.GetObjectIds()

                'add to list
                Dim dBtexts As New List(Of DBText)
                ' All picked texts stay open for write in this one transaction, and nothing is
                ' saved until the Commit below. An exception in between disposes the transaction
                ' without committing, so no text changes.
                Using tr2 As Transaction = db.TransactionManager.StartTransaction()
                    For Each i As ObjectId In ids
                        Dim _dText As DBText = tr2.GetObject(i, OpenMode.ForWrite)
                        If _dText IsNot Nothing Then
                            dBtexts.Add(_dText)
                        End If
                    Next

                    'dbtexts sort
                    Dim _rdLeftToRight As Boolean = rdLeftToRight.Checked
                    If _rdLeftToRight = False Then
                        ' LINQ sorts are stable, so the later OrderByDescending on Y becomes the
                        ' primary key and the earlier X order only breaks ties. The result runs
                        ' row by row, top row first, each row left to right.
                        dBtexts = dBtexts.OrderBy(Function(t As DBText) t.Position.X).OrderByDescending(Function(c As DBText) c.Position.Y).ToList 'tu trai sang phai, tren xuong duoi
                    Else 'lr = True
                        ' Here the final OrderBy on X is primary and Y descending only breaks
                        ' ties. The result runs column by column, leftmost column first, each
                        ' column top to bottom.
                        dBtexts = dBtexts.OrderByDescending(Function(c As DBText) c.Position.Y).OrderBy(Function(t As DBText) t.Position.X).ToList 'tu tren xuong, trai sang phai 
                    End If

                    'dbtexts change
                    Dim prefix_ As String = txtPrefix.Text
                    Dim suffix_ As String = txtSuffix.Text
                    ' The counter starts at numBegin and grows by numStep for each object in
                    ' sorted order.
                    Dim numB_ As Integer = numBegin.Value
                    Dim numSt_ As Integer = numStep.Value

                    For Each i As DBText In dBtexts
                        ' Counters below 10 get one leading zero. With numBegin 8, numStep 1,
                        ' prefix "A-" and an empty suffix, three texts become "A-08", "A-09" and
                        ' "A-10".
                        Dim num As String = numB_
                        If numB_ < 10 Then
                            num = "0" & num
                        End If
                        i.TextString = prefix_ & num & suffix_
                        numB_ += numSt_
                    Next

                    tr2.Commit()
                End Using

            Else '------------------------------------------------ block
                'chon block khung ten
                Dim rs1 As PromptEntityResult = ed.GetEntity(vbLf & "Chọn block khung tên: ")
                If rs1.Status <> PromptStatus.OK Then Return
                Dim id As ObjectId = rs1.ObjectId
                Dim layer As String
                ' Collects the attribute tags of the sample block, which become the choices in the
                ' picking dialog.
                Dim listAtt As New List(Of String) 'danh sach text att trong block

                ' Check to make sure a legal BlockReference was selected
                If id.ObjectClass <> RXObject.GetClass(GetType(BlockReference)) Then
                    ed.WriteMessage(vbLf & "Chọn đối tượng là BLOCK!")
                    Exit Sub
                Else
                    Dim blkRef As BlockReference
                    'lay text att
                    Using tr1 As Transaction = db.TransactionManager.StartTransaction()
                        blkRef = CType(tr1.GetObject(id, OpenMode.ForRead), BlockReference)

                        ' Check each of the attribute definitions
                        Dim atts As AttributeCollection
                        atts = blkRef.AttributeCollection
                        For Each attId As ObjectId In atts
                            Dim attRef As AttributeReference
                            attRef = tr1.GetObject(attId, OpenMode.ForRead)
                            listAtt.Add(attRef.Tag)
                        Next

                        tr1.Commit()
                    End Using

                    ' A block with no attributes has nothing to renumber. The check also keeps
                    ' SelectedIndex = 0 below from running on empty combo boxes.
                    If listAtt.Count = 0 Then
                        MsgBox("Không tìm thấy text ATT trong block đã chọn!")
                        Exit Sub
                    End If

                    'form chon text
                    Dim fChonText As New frm_block_khung_ten()
                    ' isChangeSBV is True here and False in btnThongKe_Click. Both combo boxes get
                    ' the same tag list, and the first tag is preselected in each.
                    fChonText.isChangeSBV = True
                    fChonText.cbxAttSBV.Items.Clear()
                    fChonText.cbxAttTBV.Items.Clear()
                    For Each att As String In listAtt
                        fChonText.cbxAttSBV.Items.Add(att)
                        fChonText.cbxAttTBV.Items.Add(att)
                    Next
                    fChonText.cbxAttSBV.SelectedIndex = 0
                    fChonText.cbxAttTBV.SelectedIndex = 0

                    If fChonText.ShowDialog = DialogResult.OK Then
                        'chon block
                        Dim filterlist = New TypedValue() {New TypedValue(DxfCode.Start, "INSERT")}
                        Dim filter = New SelectionFilter(filterlist)
                        Dim opts As New PromptSelectionOptions()
                        opts.MessageForAdding = vbLf & "Chọn các BLOCK khung tên: "
                        Dim rs As PromptSelectionResult = ed.GetSelection(opts, filter)

                        If rs.Status <> PromptStatus.OK Then Return

                        Dim ids() As ObjectId = rs.Value.GetObjectIds()

                        'add to list
                        Dim blockRefs As New List(Of BlockReference)
                        Using tr2 As Transaction = db.TransactionManager.StartTransaction()
                            For Each i As ObjectId In ids
                                Dim _blkRef As BlockReference = tr2.GetObject(i, OpenMode.ForWrite)

                                If _blkRef IsNot Nothing Then
                                    blockRefs.Add(_blkRef)
                                End If
                            Next

                            'blockRefs sort
                            Dim _rdLeftToRight As Boolean = rdLeftToRight.Checked
                            ' Same stable two-key ordering as the text branch: row by row when
                            ' rdLeftToRight is unchecked, column by column when it is checked.
                            If _rdLeftToRight = False Then
                                blockRefs = blockRefs.OrderBy(Function(t As BlockReference) t.Position.X).OrderByDescending(Function(c As BlockReference) c.Position.Y).ToList 'tu trai sang phai, tren xuong duoi
                            Else 'lr = True
                                blockRefs = blockRefs.OrderByDescending(Function(c As BlockReference) c.Position.Y).OrderBy(Function(t As BlockReference) t.Position.X).ToList 'tu tren xuong, trai sang phai 
                            End If

                            'att change
                            Dim prefix_ As String = txtPrefix.Text
                            Dim suffix_ As String = txtSuffix.Text
                            Dim numB_ As Integer = numBegin.Value
                            Dim numSt_ As Integer = numStep.Value
                            ' Only attSBV is used in the loop below. Any attribute whose tag
                            ' equals it gets the new number.
                            Dim attTBV As String = fChonText.cbxAttTBV.SelectedItem
                            Dim attSBV As String = fChonText.cbxAttSBV.SelectedItem


                            For Each i As BlockReference In blockRefs
                                Dim num As String = numB_
                                If numB_ < 10 Then
                                    num = "0" & num
                                End If

                                'change text in block
                                Dim atts As AttributeCollection
                                atts = i.AttributeCollection
                                ' Each attribute is opened for read, and only the one with the
                                ' matching tag is upgraded to write, so unmatched attributes are
                                ' never opened for write.
                                For Each attId As ObjectId In atts
                                    Dim attRef As AttributeReference
                                    attRef = tr2.GetObject(attId, OpenMode.ForRead)

                                    If attRef.Tag = attSBV Then
                                        attRef.UpgradeOpen()
                                        attRef.TextString = prefix_ & num & suffix_
                                    End If
                                Next

                                ' The counter advances once per block, even when no tag matched,
                                ' so each number stays tied to that block's place in the order.
                                numB_ += numSt_
                            Next

                            tr2.Commit()
                        End Using
                    Else
                        Exit Sub
                    End If
                End If
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Opens frm_chen_text as a modal dialog and waits until it closes.
    ''' </summary>
    Private Sub btnInsert_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnInsert.Click
        Dim fInsert As New frm_chen_text
        fInsert.ShowDialog()
    End Sub

    ''' <summary>
    ''' Builds the sheet-list table. It gathers sheet names into DBTexts_STT and sheet numbers into
    ''' dBtexts_DR, either from texts on two sample layers or from two attributes of one block type.
    ''' It then asks for an insertion point and draws one table row per entry in dBtexts_DR.
    ''' </summary>
    Private Sub btnThongKe_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnThongKe.Click
        vallavan.mdl_so_ttbv.SetFocus(Autodesk.AutoCAD.ApplicationServices.Core.Application.MainWindow.Handle)

        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Dim ed As Editor = doc.Editor
        ' These lists are filled by either branch and read by the drawing code after the branches.
        ' They hold detached DBText objects that are never added to the database.
        Dim DBTexts_STT As New List(Of DBText)
        Dim dBtexts_DR As New List(Of DBText)
        Dim blockRefs As New List(Of BlockReference)

        Using doc.LockDocument()
            If rdBlock.Checked = False Then '--------------- text
                'chon text
                Dim octId_stt As ObjectId 'id text stt
                ' The first pick fixes the layer of the sheet names, the second the layer of the
                ' sheet numbers.
                Dim prSTT As PromptEntityResult = ed.GetEntity(vbLf & "Chọn text tên bản vẽ: ")
                If prSTT.Status <> PromptStatus.OK Then Return
                octId_stt = prSTT.ObjectId
                Dim octId_dr As ObjectId
                If octId_stt.ObjectClass <> RXObject.GetClass(GetType(DBText)) Then
                    ed.WriteMessage(vbLf & "Chọn đối tượng là DTEXT!")
                    Exit Sub
                End If

                Dim prDT As PromptEntityResult = ed.GetEntity(vbLf & "Chọn text số bản vẽ: ")
                If prDT.Status <> PromptStatus.OK Then Return
                octId_dr = prDT.ObjectId
                If octId_dr.ObjectClass <> RXObject.GetClass(GetType(DBText)) Then
                    ed.WriteMessage(vbLf & "Chọn đối tượng là DTEXT!")
                    Exit Sub
                End If

                'get layer stt va dr
                Dim layerSTT As String
                Dim layerDR As String
                Using tr1 As Transaction = db.TransactionManager.StartTransaction()
                    Dim dTextSTT As DBText = tr1.GetObject(octId_stt, OpenMode.ForRead)
                    Dim dTextDR As DBText = tr1.GetObject(octId_dr, OpenMode.ForRead)

                    If dTextSTT IsNot Nothing Then
                        layerSTT = dTextSTT.Layer
                    Else
                        ed.WriteMessage(vbLf & "Lỗi!")
                        Exit Sub
                    End If

                    If dTextDR IsNot Nothing Then
                        layerDR = dTextDR.Layer
                    Else
                        ed.WriteMessage(vbLf & "Lỗi!")
                        Exit Sub
                    End If
                    tr1.Commit()
                End Using

                'chon text
                Dim filterlist = New TypedValue() {New TypedValue(DxfCode.Operator, "<or"), _
                                                   New TypedValue(DxfCode.Operator, "<and"), _
                                                   New TypedValue(DxfCode.Start, "TEXT"), _
                                                   New TypedValue(DxfCode.LayerName, layerSTT), _
                                                   New TypedValue(DxfCode.Operator, "and>"), _
                                                   New TypedValue(DxfCode.Operator, "<and"), _
                                                   New TypedValue(DxfCode.Start, "TEXT"), _
                                                   New TypedValue(DxfCode.LayerName, layerDR), _
                                                   New TypedValue(DxfCode.Operator, "and>"), _
                                                   New TypedValue(DxfCode.Operator, "or>")}
                Dim filter = New SelectionFilter(filterlist)
                Dim opts As New PromptSelectionOptions()
                opts.MessageForAdding = vbLf & "Chọn các đối tượng: "
                Dim rs As PromptSelectionResult = ed.GetSelection(opts, filter)

                If rs.Status <> PromptStatus.OK Then Return

                Dim ids() As ObjectId = rs.Value.GetObjectIds()

                'add to list
                Using tr2 As Transaction = db.TransactionManager.StartTransaction()
                    For Each i As ObjectId In ids
                        Dim dText As DBText = tr2.GetObject(i, OpenMode.ForWrite)
                        ' Only text and position are copied into new in-memory DBTexts. That lets
                        ' the lists be sorted and read after tr2 has closed the drawing objects.
                        Dim textCopy As New DBText With {.TextString = dText.TextString, .Position = dText.Position}

                        ' Texts on the name layer go to DBTexts_STT and all others to dBtexts_DR.
                        ' If both sample texts share a layer, everything lands in DBTexts_STT and
                        ' the table gets no data rows.
                        If dText IsNot Nothing AndAlso dText.Layer = layerSTT Then
                            DBTexts_STT.Add(textCopy)
                        Else
                            dBtexts_DR.Add(textCopy)
                        End If
                    Next

                    tr2.Commit()
                End Using

                'dbtexts sort
                Dim _rdLeftToRight As Boolean = rdLeftToRight.Checked
                ' Both lists are sorted with the same stable two-key rule as in btnSelect_Click,
                ' so the i-th name pairs with the i-th number by position.
                If _rdLeftToRight = False Then
                    dBtexts_DR = dBtexts_DR.OrderBy(Function(t As DBText) t.Position.X).OrderByDescending(Function(c As DBText) c.Position.Y).ToList

                    DBTexts_STT = DBTexts_STT.OrderBy(Function(t As DBText) t.Position.X).OrderByDescending(Function(c As DBText) c.Position.Y).ToList
                Else
                    dBtexts_DR = dBtexts_DR.OrderByDescending(Function(c As DBText) c.Position.Y).OrderBy(Function(t As DBText) t.Position.X).ToList

                    DBTexts_STT = DBTexts_STT.OrderByDescending(Function(c As DBText) c.Position.Y).OrderBy(Function(t As DBText) t.Position.X).ToList
                End If

            Else '-------------------------------------block
                'chon block khung ten
                Dim filterlist = New TypedValue() {New TypedValue(DxfCode.Start, "INSERT")}
                Dim filter = New SelectionFilter(filterlist)
                Dim opts As New PromptSelectionOptions()
                opts.MessageForAdding = vbLf & "Chọn các BLOCK khung tên: "
                Dim rs As PromptSelectionResult = ed.GetSelection(opts, filter)

                If rs.Status <> PromptStatus.OK Then Return

                Dim ids() As ObjectId = rs.Value.GetObjectIds()
                Using tr As Transaction = db.TransactionManager.StartTransaction()
                    For Each i As ObjectId In ids
                        Dim _blkRef As BlockReference = tr.GetObject(i, OpenMode.ForWrite)

                        If _blkRef IsNot Nothing Then
                            blockRefs.Add(_blkRef)
                        End If
                    Next

                    ' Stops when the selection holds no block reference, before blockRefs(0) is
                    ' read.
                    If blockRefs.Count = 0 Then 'ko co block nao
                        MsgBox("Không có block nào được chọn!")
                        Exit Sub
                    End If

                    'kiem tra chi chon 1 loai block
                    Dim blockName As String = blockRefs(0).Name
                    For Each i As BlockReference In blockRefs
                        If i.Name <> blockName Then 'co 2 loai block
                            MsgBox("Vui lòng chỉ chọn 1 loại block!")
                            Exit Sub
                        End If
                    Next

                    'danh sach cac att trong block
                    Dim listAtt As New List(Of String)
                    Dim atts As AttributeCollection
                    atts = blockRefs(0).AttributeCollection
                    For Each attId As ObjectId In atts
                        Dim attRef As AttributeReference
                        attRef = tr.GetObject(attId, OpenMode.ForRead)
                        listAtt.Add(attRef.Tag)
                    Next

                    If listAtt.Count = 0 Then
                        MsgBox("Không tìm thấy text ATT trong block đã chọn!")
                        Exit Sub
                    End If

                    'chon block va text
                    Dim fChonText As New frm_block_khung_ten()
                    fChonText.isChangeSBV = False
                    fChonText.cbxAttSBV.Items.Clear()
                    fChonText.cbxAttTBV.Items.Clear()
                    For Each att As String In listAtt
                        fChonText.cbxAttSBV.Items.Add(att)
                        fChonText.cbxAttTBV.Items.Add(att)
                    Next
                    fChonText.cbxAttSBV.SelectedIndex = 0
                    fChonText.cbxAttTBV.SelectedIndex = 0

                    ' On cancel the dialog is disposed and nothing is drawn. The transaction is
                    ' disposed without a commit.
                    If fChonText.ShowDialog() <> Windows.Forms.DialogResult.OK Then
                        fChonText.Dispose()
                        Exit Sub
                    End If

                    'chon xong add vao dBtexts_DR va DBTexts_STT
                    Dim _STT As String = fChonText.cbxAttTBV.SelectedItem
                    Dim _DR As String = fChonText.cbxAttSBV.SelectedItem
                    fChonText.Dispose()

                    'blockRefs sort
                    Dim _rdLeftToRight As Boolean = rdLeftToRight.Checked
                    ' The blocks are sorted here because the copies made below carry no position.
                    ' Block order alone sets the row order, and the lists are not sorted again.
                    If _rdLeftToRight = False Then
                        blockRefs = blockRefs.OrderBy(Function(t As BlockReference) t.Position.X).OrderByDescending(Function(c As BlockReference) c.Position.Y).ToList  'tu trai sang phai, tren xuong duoi
                    Else 'lr = True
                        blockRefs = blockRefs.OrderByDescending(Function(c As BlockReference) c.Position.Y).OrderBy(Function(t As BlockReference) t.Position.X).ToList 'tu tren xuong, trai sang phai 
                    End If

                    For Each i As BlockReference In blockRefs
                        'add att vao list        
                        Dim atts2 As AttributeCollection
                        atts2 = i.AttributeCollection
                        For Each attId As ObjectId In atts2
                            Dim attRef As AttributeReference
                            attRef = tr.GetObject(attId, OpenMode.ForRead)

                            ' A block whose attributes lack one of the tags adds nothing to that
                            ' list, so the two lists can differ in length.
                            If attRef.Tag = _STT Then
                                DBTexts_STT.Add(New DBText With {.TextString = attRef.TextString})
                            End If

                            If attRef.Tag = _DR Then
                                dBtexts_DR.Add(New DBText With {.TextString = attRef.TextString})
                            End If
                        Next
                    Next

                    tr.Commit()
                End Using
            End If

            'chon diem chen
            Dim rs3 As PromptPointResult = ed.GetPoint(vbLf & "Chọn điểm chèn: ")
            If rs3.Status <> PromptStatus.OK Then Return
            Dim pnt_tk As Point3d = rs3.Value
            Dim pntx_tk As Double = pnt_tk.X
            Dim pnty_tk As Double = pnt_tk.Y

            've khung thong ke
            AddLine_STT(pntx_tk, pnty_tk, pntx_tk, pnty_tk - (dBtexts_DR.Count + 1) * SYS_Row_Heigth, SYS_Line_Layer)
            AddLine_STT(pntx_tk + 10, pnty_tk, pntx_tk + 10, pnty_tk - (dBtexts_DR.Count + 1) * SYS_Row_Heigth, SYS_Line_Layer)
            AddLine_STT(pntx_tk + 10 + 80, pnty_tk, pntx_tk + 10 + 80, pnty_tk - (dBtexts_DR.Count + 1) * SYS_Row_Heigth, SYS_Line_Layer)
            AddLine_STT(pntx_tk + 10 + 80 + 30, pnty_tk, pntx_tk + 10 + 80 + 30, pnty_tk - (dBtexts_DR.Count + 1) * SYS_Row_Heigth, SYS_Line_Layer)

            ' The top border spans the full 120 width. AddTitle receives the same corner for the
            ' header row.
            AddLine_STT(pntx_tk, pnty_tk, pntx_tk + 120, pnty_tk, SYS_Line_Layer) '----------------------- ngang 1
            AddTitle(pntx_tk, pnty_tk)

            ' Row i+1 has its top edge at y minus (i+1) row heights, so the first data row starts
            ' one row below the header. A separator line is drawn at each row's top.
            For i As Integer = 0 To dBtexts_DR.Count - 1
                AddLine_STT(pntx_tk, pnty_tk - (i + 1) * SYS_Row_Heigth, pntx_tk + 120, pnty_tk - (i + 1) * SYS_Row_Heigth, SYS_Line_Layer)

                'them ndung
                AddRow(pntx_tk, pnty_tk - (i + 1) * SYS_Row_Heigth, i + 1, If(i < DBTexts_STT.Count, DBTexts_STT(i).TextString, ""), dBtexts_DR(i).TextString)
            Next
            ' The bottom border closes the table at (count + 1) row heights below the corner.
            AddLine_STT(pntx_tk, pnty_tk - (dBtexts_DR.Count + 1) * SYS_Row_Heigth, pntx_tk + 120, pnty_tk - (dBtexts_DR.Count + 1) * SYS_Row_Heigth, SYS_Line_Layer)

        End Using
    End Sub

    Private Sub frm_main_so_TTBVv_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Restores the saved settings of this form when it loads, mirrored by the save call on
        ' closing.
        RestoreFormSetting(Me)
    End Sub

    Private Sub frm_main_so_TTBVv_FormClosing(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.FormClosing
        ' Saves this form's settings under KYHIEU, so the next Load can restore them.
        SaveFormSertting(Me, KYHIEU)
    End Sub

    Private Sub LinkLabel111_LinkClicked(sender As System.Object, e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel111.LinkClicked
        ' Marks the link visited and hands the address to Process.Start, which opens it with the
        ' system's default handler.
        LinkLabel111.LinkVisited = True
        System.Diagnostics.Process.Start("https://videos.cadtools.example/huong-dan-so-ttbv")
    End Sub
End Class
