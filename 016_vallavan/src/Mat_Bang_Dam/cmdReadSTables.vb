' Converts steel-bar schedule block references that use other naming schemes into this drawing's
' standard steel blocks, and reads the result as a SteelInfor. Before conversion, InitDics fills
' dics from the embedded btk resource and then from Data\btk.txt. GetSteelFormOther uses dics to
' pick the target block and to redirect attribute tags. It builds attributes for the target block
' with Initial and fills them from the source block through Attribute and SetAttribute, using name
' rules, the dicsDCE tag map and position rules for "dang" blocks. The other helpers read or write
' text entities, order attribute tags, and prompt for single picks through a DXF-code filter.
Imports System.IO
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Namespace Mat_Bang_Dam
Public Module cmdReadSTables
    ''' <summary>
    ''' Filled only by InitDics, as key/value line pairs. A key is either a source block name, whose
    ''' value is the target block name, or "blockname_TAG", whose value is the source tag to read
    ''' for that target tag.
    ''' </summary>
    Public dics As New Dictionary(Of String, String)(StringComparer.InvariantCultureIgnoreCase)

    ''' <summary>
    ''' Maps a source tag (key) to a target tag (value) for blocks matched by "TK". Lookups go from
    ''' value back to key, so a value shared by several keys (M, L2) resolves to whichever pair
    ''' FirstOrDefault meets first.
    ''' </summary>
    Public dicsDCE As New Dictionary(Of String, String)(StringComparer.InvariantCultureIgnoreCase) From {{"SH", "SH"},
                                                                                        {"KL", "TL"},
                                                                                        {"Lall", "DT"},
                                                                                        {"SL", "SL1"},
                                                                                        {"TSL", "SLA"},
                                                                                        {"sumL", "DAI"},
                                                                                        {"L", "L2"},
                                                                                        {"D", "D"},
                                                                                        {"DK", "DK"},
                                                                                        {"M", "M"},
                                                                                        {"M1", "M"},
                                                                                        {"M2", "M"},
                                                                                        {"L1", "L1"},
                                                                                        {"L2", "L2"},
                                                                                        {"L3", "L3"},
                                                                                        {"L4", "L4"},
                                                                                        {"L5", "L5"},
                                                                                        {"L6", "L6"},
                                                                                        {"X", "BUOC"}}

    ''' <summary>
    ''' Offsets from the last source attribute for "dang" blocks. Key 0 is the rightmost attribute
    ''' and -6 is seven places to its left. The "None" entry writes to a tag named None, so it
    ''' changes nothing unless the target block has that tag.
    ''' </summary>
    Public dicsKata As New Dictionary(Of Integer, String) From {{0, "TL"},
                                                                {-1, "DT"},
                                                                {-2, "SLA"},
                                                                {-3, "SL1"},
                                                                {-4, "None"},
                                                                {-5, "DAI"},
                                                                {-6, "DK"}}
    ''' <summary>
    ''' External override file in a Data folder beside the executing assembly. Because InitDics
    ''' loads this file after the embedded resource, its pairs win.
    ''' </summary>
    Public assemblypath = Path.Combine(Path.GetDirectoryName(Reflection.Assembly.GetExecutingAssembly.Location), "Data", "btk.txt")
    ''' <summary>
    ''' Order used by SortDstTags. A tag's position here is its sort key, so "SH" sorts first and
    ''' "TL" last among the known tags.
    ''' </summary>
    Private ReadOnly _tagOrderList As String() = {
            "SH",
            "L1", "L2", "L3", "L4", "L5", "L6", "L7", "D", "M", "R", "SV",
            "Buoc", "Bước", "DK", "DAI", "SL1", "SLA", "DT", "TL"
        }

    ''' <summary>
    ''' Returns the entity's own ObjectId, with no lookup of any owning block.
    ''' </summary>
    Public Function GetParrentNestedEntity(ent As Entity) As ObjectId
        Return ent.ObjectId
    End Function
    ''' <summary>
    ''' Returns Nothing when neither the mapped block nor TH.99 can be found in the block table,
    ''' even after Khoi_Tao_sxcad.
    ''' </summary>
    Public Function GetSteelFormOther(br As BlockReference, TenCK As String) As SteelInfor
        Dim realname = br.RealName
        ' A "th." or "TK_" block with no dics entry is taken as already standard. It is read
        ' directly, with the Block text renamed from "TK_" to "TH.".
        If realname.Any("th.", "TK_") AndAlso Not dics.ContainsKey(realname) Then
            Dim stel = New SteelInfor(br, TenCK)
            stel.Block = stel.Block.Replace("TK_", "TH.")
            Return stel
        End If
        ' TH.99 is the fallback target whenever dics has no entry for this block name.
        Dim nname As String = "TH.99"
        If dics.ContainsKey(realname) Then
            nname = dics(realname)
        End If
        Dim btr = Tbls.Search(HostApplicationServices.WorkingDatabase, nname, Tbls.TBType.Block)
        If btr = ObjectId.Null Then
            ' Khoi_Tao_sxcad is called and the block table is searched once more, so a block table
            ' without the target can still succeed.
            Khoi_Tao_sxcad()
            btr = Tbls.Search(HostApplicationServices.WorkingDatabase, nname, Tbls.TBType.Block)
        End If

        If btr = ObjectId.Null Then
            Dim nhom As String = "Block " & realname & " không phải là Block thép. Vui lòng chọn lại!"
            EDs.WriteLine(nhom, "")
            Return Nothing
        End If

        ' The new reference is only built in memory as a template for Initial and SteelInfor;
        ' nothing here adds it to the database.
        Dim brr = New BlockReference(Point3d.Origin, btr)
        Dim attrs As New List(Of AttributeReference)
        For Each ObjID As ObjectId In br.AttributeCollection
            Dim att = DirectCast(ObjID.Clone(), AttributeReference)
            If att IsNot Nothing Then
                attrs.Add(att)
            End If
        Next
        ' Sorted left to right by the X of each attribute's bounds, with unbounded ones last. The
        ' position-based "dang" rules below depend on this order.
        attrs = attrs.OrderBy(Function(x) If(x.Bounds.HasValue, x.Bounds.Value.MinPoint.X, Double.MaxValue)).ToList
        Dim atts = Initial(brr)
        If atts.Count > 0 Then
            ' The same-tag copy runs first. A "blockname_TAG" entry in dics then overrides it,
            ' even with an empty value, and skips the other rules for that tag.
            For Each ar In atts
                Dim tagName = ar.Tag
                Dim val = Attribute(attrs, tagName)
                If Not String.IsNullOrEmpty(val) Then
                    ar.TextString = val
                End If
                Dim tagi = realname & "_" & tagName

                If dics.ContainsKey(tagi) Then
                    ar.TextString = Attribute(attrs, dics(tagi))
                    Continue For
                Else

                    If realname.Any("dang") Then
                        Continue For
                    End If

                    If realname.Any("TK") Then
                        If dicsDCE.ContainsValue(tagName) Then
                            ' Finds the source tag whose dicsDCE value is this target tag. For
                            ' example, target "TL" reads source "KL".
                            Dim vals = Attribute(attrs, dicsDCE.FirstOrDefault(Function(x) x.Value = tagName).Key)
                            If Not String.IsNullOrEmpty(vals) Then
                                ar.TextString = vals
                            End If
                            If tagName.Any("DK") Then
                                ' DK values are passed through GetIncrement after copying, whether
                                ' or not a source value was found.
                                ar.TextString = ar.TextString.GetIncrement
                            End If
                        Else
                            Continue For
                        End If
                        Continue For
                    End If
                End If
            Next
            If realname.Any("dang") Then
                ' The position rules run only when the source has no non-empty "SHT" attribute.
                If String.IsNullOrEmpty(cmdReadSTables.Attribute(attrs, "SHT")) Then

                    ' Only cls.Count is used below, and it always equals attrs.Count because every
                    ' source attribute yields one entry.
                    Dim cls = (From x1 In attrs Select Maths.CInt(x1.Tag, 0)).ToList
                    ' du is the form number Maths.CInt gets from the name after Rem strips "dang"
                    ' and "a", with 0 as the fallback argument. It picks index-based or
                    ' tag-name-based reading below.
                    Dim du = Maths.CInt(realname.[Rem]("dang", "a"), 0)
                    ' The leftmost source attribute becomes SH. The casts to DBText hold because
                    ' AttributeReference derives from DBText.
                    SetAttribute(atts, "SH", CType(attrs(0), DBText).TextString)
                    ' Requiring more than 8 attributes keeps every index below in range. With 9
                    ' attributes the lowest dicsKata index is -6 + 9 - 1 = 2.
                    If attrs.Count > 8 Then
                        If realname.Eq("dang01") Then
                            Dim lc As String = Attribute(attrs, "00000000")
                            If String.IsNullOrEmpty(lc) Then
                                lc = CType(attrs(1), DBText).TextString
                            End If
                            SetAttribute(atts, "L2", lc)
                        ElseIf realname.Eq("dang02") Then
                            SetAttribute(atts, "M", CType(attrs(1), DBText).TextString)
                            SetAttribute(atts, "L2", CType(attrs(2), DBText).TextString)
                        ElseIf realname.Eq("dang02a") Then
                            SetAttribute(atts, "M", CType(attrs(1), DBText).TextString)
                            SetAttribute(atts, "L1", CType(attrs(2), DBText).TextString)
                            SetAttribute(atts, "L2", CType(attrs(3), DBText).TextString)
                        ElseIf realname.Eq("dang03") Then
                            SetAttribute(atts, "L1", CType(attrs(1), DBText).TextString)
                            SetAttribute(atts, "L2", CType(attrs(2), DBText).TextString)
                        ElseIf realname.Eq("dang04") Then
                            SetAttribute(atts, "L1", CType(attrs(1), DBText).TextString)
                            SetAttribute(atts, "L2", CType(attrs(2), DBText).TextString)
                            SetAttribute(atts, "L3", CType(attrs(3), DBText).TextString)
                        ElseIf realname.Eq("dang05") Then
                            SetAttribute(atts, "M", CType(attrs(1), DBText).TextString)
                            SetAttribute(atts, "L1", CType(attrs(3), DBText).TextString)
                            SetAttribute(atts, "L2", CType(attrs(2), DBText).TextString)
                        ElseIf realname.Eq("dang06") Then
                            SetAttribute(atts, "L1", CType(attrs(1), DBText).TextString)
                            SetAttribute(atts, "L2", 0)
                            SetAttribute(atts, "L3", CType(attrs(2), DBText).TextString)
                            SetAttribute(atts, "L2", CType(attrs(3), DBText).TextString)
                        End If

                        If du < 7 Then
                            For Each ka In dicsKata
                                ' Reads by position from the right end. With 12 attributes, TL
                                ' comes from attrs(11), DT from attrs(10) and DK from attrs(5).
                                SetAttribute(atts, ka.Value, CType(attrs(ka.Key + cls.Count - 1), DBText).TextString)
                            Next
                        Else
                            If Not String.IsNullOrEmpty(Attribute(attrs, "001")) Then
                                SetAttribute(atts, "SH", Attribute(attrs, "001"))
                            End If
                            For Each ka In dicsKata
                                ' Reads by tag name formed from the count. With 12 attributes, TL
                                ' comes from tag "012", DT from "011" and DK from "006".
                                SetAttribute(atts, ka.Value, Attribute(attrs, (ka.Key + cls.Count).ToString("000")))
                            Next
                        End If
                    End If
                End If
            End If
        End If

        Dim nstel As New SteelInfor(brr, TenCK)
        With nstel
            ' STT is used as a fallback when the target block has no SH value.
            .SH = If(Attribute(atts, "SH") = "", Attribute(atts, "STT"), Attribute(atts, "SH"))
            .DK = Attribute(atts, "DK")
            .SL1 = Attribute(atts, "SL1")
            .SLA = Attribute(atts, "SLA")
            .DAI = Attribute(atts, "DAI")
            .DT = Attribute(atts, "DT")
            .L1 = Attribute(atts, "L1")
            .L2 = Attribute(atts, "L2")
            .L3 = Attribute(atts, "L3")
            .L4 = Attribute(atts, "L4")
            .L5 = Attribute(atts, "L5")
            .L6 = Attribute(atts, "L6")
            .Buoc = Attribute(atts, "Buoc")
            .D = Attribute(atts, "D")
            .H = Attribute(atts, "H")
            .R = Attribute(atts, "R")
            .M = Attribute(atts, "M")
            .SV = Attribute(atts, "SV")
        End With
        Return nstel
    End Function

    ''' <summary>
    ''' Builds one in-memory AttributeReference per non-constant attribute definition of the block's
    ''' definition, placed through the reference's BlockTransform. Constant definitions and other
    ''' entities are skipped.
    ''' </summary>
    Public Function Initial(br As BlockReference) As List(Of AttributeReference)
        Dim atts As New List(Of AttributeReference)
        Using acTrans As Transaction = Curs.Start(Nothing)
            Dim btr As BlockTableRecord = TryCast(acTrans.GetObject(br.BlockTableRecord, OpenMode.ForRead), BlockTableRecord)
            If btr IsNot Nothing Then
                For Each objID As ObjectId In btr

                    Dim dbobj As DBObject = objID.GetObject(OpenMode.ForRead)
                    Dim attdef As AttributeDefinition = TryCast(dbobj, AttributeDefinition)
                    If attdef Is Nothing OrElse attdef.Constant Then
                        Continue For
                    End If

                    Dim attref As New AttributeReference
                    attref.SetAttributeFromBlock(attdef, br.BlockTransform)
                    ' Field codes that use the "?BlockRefId" placeholder are bound to this
                    ' reference's ObjectId, so fields such as object properties point at br.
                    attref.TextString = attref.getTextWithFieldCodes.Replace("?BlockRefId",
                                                                             "%<\_ObjId " + br.ObjectId.OldIdPtr.ToString + ">%")
                    atts.Add(attref)
                Next
            End If
        End Using
        Return atts
    End Function

    ''' <summary>
    ''' Case-insensitive lookup that returns the first matching tag's text. It returns "" for a null
    ''' or empty list or a missing tag, so callers cannot tell "absent" from "empty".
    ''' </summary>
    Public Function Attribute(atrs As List(Of AttributeReference), tag As String) As String
        If atrs Is Nothing OrElse atrs.Count = 0 Then
            Return ""
        End If
        Dim attr = atrs.FirstOrDefault(Function(x) x.Tag.Equals(tag, StringComparison.InvariantCultureIgnoreCase))
        If attr IsNot Nothing Then
            Return attr.TextString
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' Sets only the first attribute whose tag matches case-insensitively. A missing tag or an
    ''' empty list is silently ignored.
    ''' </summary>
    Public Sub SetAttribute(atrs As List(Of AttributeReference), tag As String, val As String)
        If atrs Is Nothing OrElse atrs.Count = 0 Then
            Exit Sub
        End If

        Dim attr = atrs.FirstOrDefault(Function(x) x.Tag.Equals(tag, StringComparison.InvariantCultureIgnoreCase))
        If attr IsNot Nothing Then
            attr.TextString = val
        End If
    End Sub

    ''' <summary>
    ''' Known tags follow _tagOrderList case-insensitively, and unknown tags go last in their input
    ''' order because OrderBy is stable. For example, {"TL","X","L1"} becomes {"L1","TL","X"}, with
    ''' keys 1, 19 and MaxValue.
    ''' </summary>
    Public Function SortDstTags(tags As List(Of String)) As List(Of String)
        Return tags.
            OrderBy(Function(t)
                        Dim idx = Array.FindIndex(_tagOrderList,
                          Function(s) s.Equals(t, StringComparison.InvariantCultureIgnoreCase))
                        Return If(idx >= 0, idx, Integer.MaxValue)
                    End Function).
            ToList()
    End Function
    ''' <summary>
    ''' Creates Data\btk.txt from the embedded resource when it is missing, which needs the Data
    ''' folder to exist. It then rebuilds dics from the resource and the file, so repeated calls do
    ''' not keep stale keys.
    ''' </summary>
    Public Sub InitDics()
        If Not File.Exists(assemblypath) Then
            File.WriteAllText(assemblypath, My.Resources.btk)
        End If
        dics = New Dictionary(Of String, String)(StringComparer.InvariantCultureIgnoreCase)

        'nạp dữ liệu Embed
        LoadPairsIntoDics(My.Resources.btk.Split({vbCrLf}, StringSplitOptions.None))
        If File.Exists(assemblypath) Then
            'nạp dữ liệu ngoài
            LoadPairsIntoDics(File.ReadAllLines(assemblypath))
        End If
    End Sub

    ''' <summary>
    ''' Blank lines are dropped before pairing, so each pair is two consecutive non-blank lines and
    ''' one missing line shifts every later pair. An odd last line is ignored, and a repeated key
    ''' keeps its last value.
    ''' </summary>
    Private Sub LoadPairsIntoDics(strs As String())
        Dim pairs As String() = strs.Where(Function(s) Not String.IsNullOrWhiteSpace(s)).Select(Function(s) s.Trim()).ToArray()

        For idx = 0 To pairs.Length - 2 Step 2
            dics(pairs(idx)) = pairs(idx + 1)
        Next
    End Sub

    ''' <summary>
    ''' Prompts for one DBText, with the reject message in Vietnamese when vie is True. It returns
    ''' "" when the prompt is cancelled or fails.
    ''' </summary>
    Public Function GetText(ByVal ed As Autodesk.AutoCAD.EditorInput.Editor, ByVal msg As String, Optional vie As Boolean = True) As String
        Dim opts As New PromptEntityOptions(msg)
        opts.SetRejectMessage(If(vie, "Chỉ sử dụng Text", "Using Text only"))
        opts.AddAllowedClass(GetType(DBText), False)
        Dim result As PromptEntityResult = ed.GetEntity(opts)
        If result.Status = PromptStatus.OK Then
            Return GetText(result.ObjectId)
        End If
        Return ""
    End Function

    ''' <summary>
    ''' Accepts any entity picked inside a block. The text is read by Textstring, so an entity that
    ''' is not a text type gives "".
    ''' </summary>
    Public Function GetNText(ByVal ed As Autodesk.AutoCAD.EditorInput.Editor, ByVal msg As String, Optional vie As Boolean = True) As String
        Dim opts As New PromptNestedEntityOptions(msg)
        Dim result As PromptNestedEntityResult = ed.GetNestedEntity(opts)
        If result.Status = PromptStatus.OK Then
            Return GetText(result.ObjectId)
        End If
        Return ""
    End Function

    Public Function GetText(id As ObjectId) As String
        Return Textstring(id)
    End Function

    ''' <summary>
    ''' With str Nothing it reads the text and leaves before Commit. Otherwise it writes str and
    ''' commits. Apart from a read, it returns "".
    ''' </summary>
    Public Function Textstring(id As ObjectId, Optional str As String = Nothing) As String

        Using tr = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction
            Dim ent = TryCast(tr.GetObject(id, OpenMode.ForRead), Entity)
            If str Is Nothing Then
                Return cmdReadSTables.Textstring(ent)
            Else
                cmdReadSTables.Textstring(ent, str)
            End If
            tr.Commit()
        End Using
        Return ""
    End Function

    ''' <summary>
    ''' Reading checks attribute types before DBText because both attribute types derive from
    ''' DBText. An AttributeDefinition reports its Tag, MText its plain Text, and any other entity
    ''' "".
    ''' </summary>
    Public Function Textstring(ent As Entity, Optional str As String = Nothing) As String
        If str Is Nothing Then
            Dim attref = TryCast(ent, AttributeReference)
            If attref IsNot Nothing Then
                Return attref.TextString
            End If
            Dim attdef = TryCast(ent, AttributeDefinition)
            If attdef IsNot Nothing Then
                Return attdef.Tag
            End If
            Dim mtext = TryCast(ent, MText)
            If mtext IsNot Nothing Then
                Return mtext.Text
            End If
            Dim dbtext = TryCast(ent, DBText)
            If dbtext IsNot Nothing Then
                Return dbtext.TextString
            End If
        Else
            ' Any exception from UpgradeOpen is ignored, so writing continues on an entity that
            ' cannot be upgraded.
            Try
                ent.UpgradeOpen()
            Catch
            End Try
            Dim attref = TryCast(ent, AttributeReference)
            If attref IsNot Nothing Then
                attref.TextString = str
            End If
            Dim attdef = TryCast(ent, AttributeDefinition)
            If attdef IsNot Nothing Then
                attdef.Tag = str
            End If
            Dim mtext = TryCast(ent, MText)
            If mtext IsNot Nothing Then
                mtext.Contents = str
            End If
            ' Attributes also match this DBText branch. An AttributeReference gets the same text
            ' twice, and an AttributeDefinition gets both its Tag and its text set to str.
            Dim dbtext = TryCast(ent, DBText)
            If dbtext IsNot Nothing Then
                dbtext.TextString = str
            End If
        End If
        Return ""
    End Function

    ''' <summary>
    ''' pairs alternate a DXF group code and its value for the filter. The result is the first
    ''' selected ObjectId, or ObjectId.Null when the selection does not return OK.
    ''' </summary>
    Public Function SelectSingle(ed As Editor, ParamArray pairs() As Object) As ObjectId
        Dim opts As New Autodesk.AutoCAD.EditorInput.PromptSelectionOptions() With {
            .SingleOnly = True,
            .MessageForAdding = "Select a single object: "
        }
        Dim res As Autodesk.AutoCAD.EditorInput.PromptSelectionResult = ed.GetSelection(opts, ToSelectionFilter(pairs))
        Return If(res.Status = PromptStatus.OK, res.Value(0).ObjectId, ObjectId.Null)
    End Function

    Private Function ToSelectionFilter(pairs() As Object) As Autodesk.AutoCAD.EditorInput.SelectionFilter
        Dim flds As New List(Of TypedValue)
        ' The loop stops one element before the last. Code -3 carries no value, so idx -= 1 makes
        ' the next Step 2 land right after it. For example, {0,"TEXT",-3,1001,"APP"} gives
        ' (0,TEXT), (-3) and (1001,APP).
        For idx As Integer = 0 To pairs.Length - 1 - 1 Step 2
            If CInt(pairs(idx)) = -3 Then
                flds.Add(New TypedValue(CInt(pairs(idx))))
                idx -= 1
            Else
                flds.Add(New TypedValue(CInt(pairs(idx)), pairs(idx + 1)))
            End If
        Next
        Return New SelectionFilter(flds.ToArray())
    End Function
End Module
End Namespace
