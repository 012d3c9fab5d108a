Imports System.Net
Imports System.Reflection
Imports System.Windows.Forms
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports AcStandIn
Imports Newtonsoft.Json
Imports vallavan

' The drawing tools of the vallavan plug-in, run on the AutoCAD stand-in's drawing as
' The runner runs them: prompts are answered from Host's answer list.
<Collection("vallavan")>
Public Class ToolsTests
    Inherits DrawingTests


    ' BRU_VALLAVAN: the block becomes its own lines, and each visible attribute a plain text.
    <Fact>
    Public Sub BRU_explodes_blocks_and_keeps_attribute_values_as_text()
        Draw("block KHUNG 0,0", "line 0,0 100,0", "attdef SO 10,10 2.5 X", "endblock", "insert KHUNG 50,50 SO=A-01")
        Host.AddAnswers({"all"})
        Call New BRU_VALLAVAN_Command().BruVallavan()
        Assert.Empty(Ents(Of BlockReference)())
        Dim ln = Assert.Single(Ents(Of Line)())
        Assert.Equal(New Point3d(150, 50, 0), ln.EndPoint)
        Assert.Equal("A-01", Assert.Single(Ents(Of DBText)()).TextString)
    End Sub

    ' VVI_SXCAD marks a print window with a diagonal line on layer LA.IN.
    <Fact>
    Public Sub VVI_marks_a_print_window()
        Host.AddAnswers({"0,0", "420,297"})
        Call New Class_IN().Ve_Vung_In()
        Host.TakeQueued()
        Dim ln = Assert.Single(Ents(Of Line)())
        Assert.Equal("LA.IN", ln.Layer)
        Assert.Equal(New Point3d(420, 297, 0), ln.EndPoint)
    End Sub

    ' PLA_SXCAD_CU finds its windows from the LA.IN diagonals (straight lines and other layers
    ' mark nothing) and plots them row by row from the top, left to right in a row.
    <Fact>
    Public Sub PLA_windows_come_from_marks_in_reading_order()
        Draw("line 500,10 920,300 layer=LA.IN", "line 420,297 0,0 layer=LA.IN", "line 0,-400 420,-103 layer=LA.IN",
             "line 0,500 420,500 layer=LA.IN", "line 0,600 420,900")
        Dim found As Boolean
        Dim list = mdl_In.Get_Window_List(found)
        Assert.True(found)
        mdl_In.Sap_Xep_Window_List(list)
        Dim corners = list.Cast(Of mdl_In.WINDOW_INFO)().Select(Function(w) w.A_P1).ToList()
        Assert.Equal({New Point2d(0, 0), New Point2d(500, 10), New Point2d(0, -400)}, corners)
    End Sub

    ' GHK_VALLAVAN cuts a long drawing into pieces 97 % as long as the two picked points are apart
    ' (3000 plus a 20 margin each side: four pieces of 970) and stacks them from the first point down,
    ' 1.2 margined heights (240) apart, one block reference per piece.
    <Fact>
    Public Sub GHK_cuts_a_drawing_into_stacked_pieces()
        Draw("line 0,0 3000,0", "line 0,200 3000,200")
        Host.AddAnswers({"all", "0,-1000", "1000,-1000"})
        cls_dua_vao_khung.TaoGhepKhung()
        Dim refs = Ents(Of BlockReference)()
        Assert.Equal({"35,-1100", "-935,-1388", "-1905,-1676", "-2875,-1964"},
                     refs.Select(Function(r) Math.Round(r.Position.X, 6) & "," & Math.Round(r.Position.Y, 6)))
    End Sub

    ' GHK_VALLAVAN's Over keyword: Enter at its distance prompt keeps the overlap shown, and the
    ' command goes on to the two points.
    <Fact>
    Public Sub GHK_keeps_the_overlap_on_enter()
        Draw("line 0,0 3000,0", "line 0,200 3000,200")
        Host.AddAnswers({"all", "Over", "enter", "0,-1000", "1000,-1000"})
        cls_dua_vao_khung.TaoGhepKhung()
        Assert.Equal(4, Ents(Of BlockReference)().Count())
    End Sub

    ' 4T_VALLAVAN: one aligned dimension per line and one arc dimension per arc or arc segment, about its
    ' centre, measuring the arc itself, also past a half circle: a bulge of 2 (253.74° of radius 625,
    ' 2767.87) and an arc of 270° of radius 500 (2356.19).
    <Fact>
    Public Sub Dim_4T_dimensions_lines_and_arcs()
        Draw("line 0,0 1000,0", "pline 2000,0:2 3000,0", "arc 5000,0 500 0 270")
        Host.AddAnswers({"all"})
        Call New Cmd2_DimDoanThang_Cung().Cmd4T()
        Assert.Equal(1000, Assert.Single(Ents(Of AlignedDimension)()).Measurement, 6)
        Assert.Equal({Math.Round(2500 * Math.Atan(2), 6), Math.Round(750 * Math.PI, 6)}, Ents(Of ArcDimension)().Select(Function(d) Math.Round(d.Measurement, 6)))
    End Sub

    ' 4T_VALLAVAN's keywords at its selection prompt: D switches to the full mode, K takes the offset (300),
    ' and the same prompt goes on: each side of the polyline is dimensioned 300 out, away from the middle.
    <Fact>
    Public Sub Dim_4T_keywords_set_mode_and_offset_and_the_selection_goes_on()
        Draw("pline 0,0 1000,0 1000,500")
        Host.AddAnswers({"D", "K", "300", "all"})
        Try
            Call New Cmd2_DimDoanThang_Cung().Cmd4T()
            Dim dims = Ents(Of AlignedDimension)()
            Assert.Equal({New Point3d(500, -300, 0), New Point3d(1300, 250, 0)}, dims.Select(Function(d) d.DimLinePoint))
            Assert.All(dims, Sub(d) Assert.False(d.Dimse1))
        Finally
            Host.AddAnswers({"D", "K", "200", "esc"})   ' the mode and offset carry over: back to text only, 200
            Call New Cmd2_DimDoanThang_Cung().Cmd4T()
        End Try
    End Sub

    ' R1_VALLAVAN writes "<>\X<count>%%c<diameter>a<spacing>" on each dimension; R2_VALLAVAN sums
    ' the counts per diameter into one text.
    <Fact>
    Public Sub R1_counts_bars_and_R2_totals_them()
        Add(New AlignedDimension(New Point3d(0, 0, 0), New Point3d(1000, 0, 0), New Point3d(0, 100, 0), "", Db().Dimstyle))
        Add(New AlignedDimension(New Point3d(0, 500, 0), New Point3d(2100, 500, 0), New Point3d(0, 600, 0), "", Db().Dimstyle))
        Host.AddAnswers({"8", "200", "all"})
        Call New Cmd1_TinhSoLuongDai_Dim().R1()
        Dim texts = Ents(Of AlignedDimension)().Select(Function(d) d.DimensionText).ToList()
        Assert.Equal({"<>\X5%%c8a200", "<>\X11%%c8a200"}, texts)

        Host.AddAnswers({"all", "0,-1000"})
        Call New Cmd1_TinhSoLuongDai_Dim().R2()
        Assert.Equal("16Ø8   ", Assert.Single(Ents(Of DBText)()).TextString)
    End Sub

    ' TLL_VALLAVAN's layer rows: picking a layer shows its colour on the row's button and its role
    ' in the drawing settings on the row's label.
    <Fact>
    Public Sub TLL_layer_row_shows_colour_and_role()
        Host.AddDrawingLine(Db(), "layer " & mdl_setup_sxcad.LA_TRUC())
        Host.AddDrawingLine(Db(), "layer OTHER")
        Using tr = Db().TransactionManager.StartTransaction()
            Dim lt = CType(tr.GetObject(Db().LayerTableId, OpenMode.ForRead), LayerTable)
            CType(tr.GetObject(lt(mdl_setup_sxcad.LA_TRUC()), OpenMode.ForWrite), LayerTableRecord).Color = Autodesk.AutoCAD.Colors.Color.FromColorIndex(Autodesk.AutoCAD.Colors.ColorMethod.ByAci, 1)
            tr.Commit()
        End Using
        Using f As New frm_lay_text_dim()
            f.Add_ten_layer_cob()
            f.cob_lay1.SelectedItem = mdl_setup_sxcad.LA_TRUC()
            Assert.Equal(System.Drawing.Color.FromArgb(255, 0, 0).ToArgb(), f.Button1.BackColor.ToArgb())
            Assert.Equal("- Layer tim trục:", f.Label5.Text)
            f.cob_lay1.SelectedItem = "OTHER"
            Assert.Equal("- Layer Chưa biết", f.Label5.Text)
        End Using
    End Sub

    ' TLL_VALLAVAN's dim-style change moves the rotated dimensions of the old style to the new one
    ' and removes the old style, which nothing uses any more.
    <Fact>
    Public Sub TLL_dim_style_change_moves_the_dimensions_and_removes_the_old_style()
        Draw("dimstyle OLD", "dimstyle NEW")
        Dim old As ObjectId
        Using tr = Db().TransactionManager.StartTransaction()
            old = CType(tr.GetObject(Db().DimStyleTableId, OpenMode.ForRead), DimStyleTable)("OLD")
        End Using
        Add(New RotatedDimension(0, New Point3d(0, 0, 0), New Point3d(1000, 0, 0), New Point3d(0, 300, 0), "", old))
        Using f As New frm_lay_text_dim()
            f.Add_ten_layer_cob()
            f.cbxDimStyle0.SelectedItem = "OLD"
            f.cbxDimStyle1.SelectedItem = "NEW"
            Ui.Answer("OK")
            Ui.Click(f.btnChuyenDim)
        End Using

        Assert.Equal("NEW", Ents(Of RotatedDimension)().Single().DimensionStyleName)
        Using tr = Db().TransactionManager.StartTransaction()
            Assert.False(CType(tr.GetObject(Db().DimStyleTableId, OpenMode.ForRead), DimStyleTable).Has("OLD"))
        End Using
    End Sub

    ' TLL_VALLAVAN's font change with a text height box that holds no number tells of the error and
    ' leaves the texts as they were.
    <Fact>
    Public Sub TLL_font_change_without_a_number_for_the_height_tells_of_the_error()
        Draw("text 0,0 2.5 abc")
        Dim said As New List(Of String)
        Using f As New frm_lay_text_dim()
            f.Add_ten_layer_cob()
            f.cbxTextStyle0Font.SelectedItem = "Standard"
            f.txtTextHeight.Text = "x"
            Ui.Answer("OK", said)
            Ui.Click(f.btnChuyenFont)
        End Using
        Assert.StartsWith("Lỗi!", Assert.Single(said))
        Assert.Equal(2.5, Ents(Of DBText)().Single().Height)
    End Sub

    ' SF_VALLAVAN frames the objects a text's field reads (its _ObjId references); a text without a
    ' field has none.
    <Fact>
    Public Sub SF_finds_the_sources_of_a_field()
        Draw("line 0,0 100,0", "text 0,10 2.5 plain")
        Dim txt As New DBText With {.Position = New Point3d(0, 20, 0), .Height = 2.5}
        Add(txt)
        Using tr = Db().TransactionManager.StartTransaction()
            Dim src = Ents(Of Line)().Single().ObjectId.OldId
            CType(tr.GetObject(txt.ObjectId, OpenMode.ForWrite), DBText).SetField("TEXTSTRING", New Field("%<\AcObjProp Object(%<\_ObjId " & src & ">%).Length>%"))
            tr.Commit()
        End Using
        Dim out As New StringWriter()
        Dim was = Console.Out
        Console.SetOut(out)
        Try
            Host.AddAnswers({"pick 3", ""})
            Call New Cmd_SF().Execute()
            Assert.DoesNotContain("Khong tim thay", out.ToString())
            Assert.Contains("Nhan Enter de thoat", out.ToString())
            Host.AddAnswers({"pick 2"})
            Call New Cmd_SF().Execute()
            Assert.Contains("Khong tim thay", out.ToString())
        Finally
            Console.SetOut(was)
        End Try
    End Sub

    ' TTBV's sheet list: a row holds the number, the name and the code of one sheet.
    <Fact>
    Public Sub TTBV_row_writes_number_name_and_code()
        mdl_so_ttbv.AddRow(0, 0, "1", "MẶT BẰNG MÓNG", "KC-01")
        Dim texts = Ents(Of DBText)()
        Assert.Equal({"1", "MẶT BẰNG MÓNG", "KC-01"}, texts.Select(Function(t) t.TextString).ToArray())
        Assert.Equal(New Point3d(5, -2.5, 0), texts(0).AlignmentPoint)
    End Sub

    ' The high score goes as JSON to the address of the ScoreSyncUrl setting (this machine).
    <Fact>
    Public Sub Bird_score_is_posted_to_the_configured_address()
        Dim proxy = WebRequest.DefaultWebProxy
        WebRequest.DefaultWebProxy = Nothing
        Using listener As New HttpListener()
            listener.Prefixes.Add("http://127.0.0.1:5678/webhook/")
            listener.Start()
            Dim got = listener.GetContextAsync()
            GoogleSheetSync.SyncData(New PlayerData With {.Name = "An", .HighScore = 7})
            Assert.True(got.Wait(10000))
            Dim body = New StreamReader(got.Result.Request.InputStream).ReadToEnd()
            got.Result.Response.Close()
            Assert.Equal("/webhook/score", got.Result.Request.Url.AbsolutePath)
            Assert.Equal(7, CInt(Linq.JObject.Parse(body)("score")))
        End Using
        WebRequest.DefaultWebProxy = proxy
    End Sub

    ' Answers one post to the webhook address of the WebhookBaseUrl setting (this machine) with
    ' {"answer": answer}; the task gives the hook's path and the posted JSON.
    Private Shared Function ServeOnce(answer As String, run As Action) As Tuple(Of String, Linq.JObject)
        Dim proxy = WebRequest.DefaultWebProxy
        WebRequest.DefaultWebProxy = Nothing
        Try
            Using listener As New HttpListener()
                listener.Prefixes.Add(vallavan.My.MySettings.Default.WebhookBaseUrl)
                listener.Start()
                Dim served = listener.GetContextAsync().ContinueWith(
                    Function(t)
                        Dim asked = Linq.JObject.Parse(New StreamReader(t.Result.Request.InputStream).ReadToEnd())
                        Dim reply = Text.Encoding.UTF8.GetBytes(New Linq.JObject From {{"answer", answer}}.ToString())
                        t.Result.Response.OutputStream.Write(reply, 0, reply.Length)
                        t.Result.Response.Close()
                        Return Tuple.Create(t.Result.Request.Url.AbsolutePath, asked)
                    End Function)
                run()
                Assert.True(served.Wait(10000))
                Return served.Result
            End Using
        Finally
            WebRequest.DefaultWebProxy = proxy
        End Try
    End Function

    ' DICHE: each picked text is sent to the translation hook and replaced by its answer; while the
    ' hook can't be reached, the text stays.
    <Fact>
    Public Sub DICHE_replaces_texts_by_the_translation_and_keeps_them_when_offline()
        Draw("text 0,0 250 ""Dầm chính""")
        Host.AddAnswers({"all"})
        Host.RunCommand(AddressOf New cls_chatbot().TranslateTextWithAI_E)
        Assert.Equal("Dầm chính", Ents(Of DBText)().Single().TextString)
        Host.AddAnswers({"all"})
        Dim got = ServeOnce("Main beam", Sub() Host.RunCommand(AddressOf New cls_chatbot().TranslateTextWithAI_E))
        Assert.EndsWith(": Dầm chính", CStr(got.Item2("name")))
        Assert.Equal("Main beam", Ents(Of DBText)().Single().TextString)
    End Sub

    ' The chat window's question goes to the hook of the chosen topic (standards before norms); the
    ' answer's lines come back with Windows line ends.
    <Fact>
    Public Sub Chat_question_goes_to_the_topic_hook()
        Dim said As String = Nothing
        Dim got = ServeOnce("Bê tông B25" & vbLf & "Thép CB400", Sub() said = mdl_webhook_chatbot.CallN8N("Mác bê tông?", True, True))
        Assert.EndsWith("/YOUR_STANDARDS_WEBHOOK_ID", got.Item1)
        Assert.Equal("Mác bê tông?", CStr(got.Item2("name")))
        Assert.Equal("Bê tông B25" & vbCrLf & "Thép CB400", said)
    End Sub

    ' The quantity chat: its save button totals the drawing's tagged elements by kind and size into
    ' the project file, which each question then carries to the project hook.
    <Fact>
    Public Sub Quantity_chat_sends_the_saved_project_totals()
        Draw("layer LA.TC")
        For Each p In {"500,500", "3000,500"}
            Host.AddAnswers({p})
            Call New cmd_Khoi3D().ve_khoi3d_test()
        Next
        Host.AddAnswers({"all"})
        mdl_webhook_chatbot.ReadAndExport3DBlocks(molFunc.Return_App_Path() & "Data\VALLAVAN_Project.json")
        Dim got = ServeOnce("2 móng", Sub() mdl_webhook_chatbot.CallN8N_FromFile("Bao nhiêu móng?", "Nhà A"))
        Assert.Equal({"Bao nhiêu móng?", "Nhà A"}, {CStr(got.Item2("user_question")), CStr(got.Item2("DuAn"))})
        Dim group = CType(got.Item2("data"), Linq.JObject).Properties().Single().Value.Single()
        Assert.Equal(2, CInt(group("TongSoLuong")))
    End Sub

    ' PLL: the 3000 x 500 outline goes on LA.TC at the pick, carrying a column bar (TH.2, 18 mm, 10 bars).
    <Fact>
    Public Sub PLL_draws_a_tagged_outline_at_the_pick()
        Draw("layer LA.TC")
        Host.AddAnswers({"500,500"})
        Using frm As New frm_test_PL()
            GetType(frm_test_PL).GetMethod("btn_ve_PLL_Click", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(frm, {Nothing, EventArgs.Empty})
        End Using
        Dim pl = Ents(Of Polyline)().Single()
        Assert.Equal("LA.TC", pl.Layer)
        Assert.Equal({New Point3d(500, 500, 0), New Point3d(500, 1000, 0), New Point3d(3500, 1000, 0), New Point3d(3500, 500, 0)},
                     Enumerable.Range(0, 4).Select(Function(i) pl.GetPoint3dAt(i)))
        Dim bar = pl.GetXDataForApplication(Tao_Thep.SteelInfor.XName).AsArray()
        Assert.Equal({"COT", "TH.2", "18", "10"}, {1, 4, 6, 7}.Select(Function(i) CStr(bar(i).Value)))
    End Sub
End Class
