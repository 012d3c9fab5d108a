Imports System.Reflection
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Colors
Imports AcStandIn
Imports vallavan

' The core of the vallavan plug-in (start, LISP wrappers, support, setup, licence), run on the
' AutoCAD stand-in's drawing as the runner does. Requests go to a closed port of this machine.
<Collection("vallavan")>
Public Class CoreTests

    Public Sub New()
        Net.WebRequest.DefaultWebProxy = New Net.WebProxy("http://127.0.0.1:9")
        Host.TakeQueued()
    End Sub

    Private Shared ReadOnly Property PluginDir As String
        Get
            Return Path.GetDirectoryName(GetType(MyCAD).Assembly.Location)
        End Get
    End Property

    Private Shared Function Db() As Database
        Return Application.DocumentManager.MdiActiveDocument.Database
    End Function

    ' A LISP wrapper (DD_SXCAD) writes its program and queues a load of it plus the command it defines.
    <Fact>
    Public Sub Lisp_wrapper_writes_the_program_defining_the_queued_command()
        Directory.CreateDirectory(Path.Combine(PluginDir, "Data"))
        Call New Command_Lisp().DD_LSP()

        Dim queued = Host.TakeQueued().Single()
        Dim m = Text.RegularExpressions.Regex.Match(queued, "^\(Load ""([^""]+)""\) _(\w+) $")
        Assert.True(m.Success, queued)
        Dim file = m.Groups(1).Value
        Assert.EndsWith("/Data/Temp_lsp.sxc", file)
        Dim lisp = IO.File.ReadAllText(Path.Combine(PluginDir, "Data", "Temp_lsp.sxc"))
        Assert.Matches("(?i)\(DEFUN C:" & m.Groups(2).Value & "[\s(]", lisp)
        Assert.Equal(0, OpenParens(lisp))
    End Sub

    ' DD_SXCAD's program turns running snaps and command echo off while it moves the dimensions; it reads
    ' both settings first and sets them back before it ends.
    <Fact>
    Public Sub DD_program_puts_back_the_snaps_and_echo_it_turns_off()
        Directory.CreateDirectory(Path.Combine(PluginDir, "Data"))
        Call New Command_Lisp().DD_LSP()
        Host.TakeQueued()
        Dim lisp = IO.File.ReadAllText(Path.Combine(PluginDir, "Data", "Temp_lsp.sxc"))
        For Each name In {"OSMODE", "CMDECHO"}
            Dim saved = Text.RegularExpressions.Regex.Match(lisp, "\(SETQ (\w+) \(GETVAR """ & name & """\)\)")
            Assert.True(saved.Success, name)
            Assert.Contains("(SETVAR """ & name & """ " & saved.Groups(1).Value & ")", lisp)
        Next
    End Sub

    ' The parens a LISP text leaves open (strings and comments skipped), -1 once a ")" closes none.
    Private Shared Function OpenParens(lisp As String) As Integer
        Dim depth = 0, i = 0
        While i < lisp.Length
            Select Case lisp(i)
                Case """"c
                    i += 1
                    While lisp(i) <> """"c
                        i += If(lisp(i) = "\"c, 2, 1)
                    End While
                Case ";"c
                    While i < lisp.Length AndAlso lisp(i) <> vbLf
                        i += 1
                    End While
                Case "("c
                    depth += 1
                Case ")"c
                    depth -= 1
                    If depth < 0 Then Return -1
            End Select
            i += 1
        End While
        Return depth
    End Function

    ' SSETUP_SXCAD's shortcut tab: a new name replaces the old one in its defun, which keeps the
    ' command it calls, and the file is loaded again (here a copy of the shipped shortcut file).
    <Fact>
    Public Sub Setup_renames_a_shortcut_keeping_its_command()
        Dim lsp = Path.Combine(Path.GetTempPath(), "sxcad_shortcuts.lsp")
        IO.File.Copy(Path.Combine(PluginDir, "@sxCAD.lsp"), lsp, True)
        Ui.OnShown(Of Setup_sxcad_new)(
            Sub(f)
                f.pathlispFile = lsp
                f.TabControl1.SelectedIndex = 1
                f.lv_tenLenh.Items(0).Selected = True
                f.lv_tenLenh.Items(0).Focused = True
                f.lenhTat.Text = "ST2"
                Ui.Answer("OK")
                Ui.Click(f.bSuaLuu)
                f.Close()
            End Sub)
        Call New Setup_sxcad_new().sxCAD_SETUP_new()

        Assert.Contains("(defun c:ST2()(command ""SSETUP_SXCAD"")(princ))", IO.File.ReadAllLines(lsp))
        Assert.EndsWith("sxcad_shortcuts.lsp"") " & vbCr, Host.TakeQueued().Single())
    End Sub

    <Fact>
    Public Sub TTT_moves_entities_to_layer_0_keeping_their_layer_colour()
        Using tr = Db().TransactionManager.StartTransaction()
            Dim lt = CType(tr.GetObject(Db().LayerTableId, OpenMode.ForWrite), LayerTable)
            If Not lt.Has("VV_RED") Then
                Dim la As New LayerTableRecord With {.Name = "VV_RED", .Color = Color.FromColorIndex(ColorMethod.ByAci, 1)}
                lt.Add(la)
                tr.AddNewlyCreatedDBObject(la, True)
            End If
            tr.Commit()
        End Using
        Dim byLayer = DrawingTests.Add(New Line(Point3d.Origin, New Point3d(10, 0, 0)) With {.Layer = "VV_RED"})
        Dim own = DrawingTests.Add(New Line(Point3d.Origin, New Point3d(0, 10, 0)) With {.Layer = "VV_RED", .ColorIndex = 5})

        Call New test_Lenh_moi().ConvertAllToLayer0KeepColor()

        Using tr = Db().TransactionManager.StartTransaction()
            Dim a = CType(tr.GetObject(byLayer, OpenMode.ForRead), Entity)
            Dim b = CType(tr.GetObject(own, OpenMode.ForRead), Entity)
            Assert.Equal("0", a.Layer)
            Assert.Equal(1, a.ColorIndex)
            Assert.Equal("0", b.Layer)
            Assert.Equal(5, b.ColorIndex)
        End Using
    End Sub

    ' FLAT and TTT also change an entity whose layer is locked, as they change every other one.
    <Fact>
    Public Sub FLAT_and_TTT_change_an_entity_on_a_locked_layer()
        Host.AddDrawingLine(Db(), "layer VV_LOCKED")
        Dim pt = DrawingTests.Add(New DBPoint(New Point3d(1, 2, 30)) With {.Layer = "VV_LOCKED"})
        Using tr = Db().TransactionManager.StartTransaction()
            Dim lt = CType(tr.GetObject(Db().LayerTableId, OpenMode.ForRead), LayerTable)
            CType(tr.GetObject(lt("VV_LOCKED"), OpenMode.ForWrite), LayerTableRecord).IsLocked = True
            tr.Commit()
        End Using
        Host.AddAnswers({"last"})

        Call New test_Lenh_moi().FlattenToZero()
        Call New test_Lenh_moi().ConvertAllToLayer0KeepColor()

        Using tr = Db().TransactionManager.StartTransaction()
            Dim p = CType(tr.GetObject(pt, OpenMode.ForRead), DBPoint)
            Assert.Equal(New Point3d(1, 2, 0), p.Position)
            Assert.Equal("0", p.Layer)
        End Using
    End Sub

    <Fact>
    Public Sub FLAT_sets_Z_of_points_only()
        Dim pt = DrawingTests.Add(New DBPoint(New Point3d(1, 2, 30)))
        Dim ln = DrawingTests.Add(New Line(New Point3d(0, 0, 5), New Point3d(1, 1, 5)))
        Host.AddAnswers({"pick " & Host.SpaceEntities(Db()).Count() - 1 & " " & Host.SpaceEntities(Db()).Count()})
        Host.TakeQueued()

        Call New test_Lenh_moi().FlattenToZero()

        Using tr = Db().TransactionManager.StartTransaction()
            Assert.Equal(New Point3d(1, 2, 0), CType(tr.GetObject(pt, OpenMode.ForRead), DBPoint).Position)
            Assert.Equal(5.0, CType(tr.GetObject(ln, OpenMode.ForRead), Line).StartPoint.Z)
        End Using
    End Sub

    ' The concrete pad's rectangle pick (Ve_TamDan) takes a rectangle drawn from the origin, its
    ' corners bottom-left, top-left, top-right, bottom-right.
    <Fact>
    Public Sub Rectangle_pick_takes_a_rectangle_with_a_corner_at_the_origin()
        DrawingTests.Add(SlabBarTests.Rect(0, 0, 800, 1200))
        Host.AddAnswers({"last"})
        Assert.Equal({New Point3d(0, 0, 0), New Point3d(0, 1200, 0), New Point3d(800, 1200, 0), New Point3d(800, 0, 0)}, mdl_vallavan.GetRectanglePoints())
    End Sub

    ' VERSION_SXCAD asks for Update.exe only when the server's version is newer than the local one.
    <Theory>
    <InlineData("1.9", "1.10", 1)>
    <InlineData("1.2", "1.2.0", 0)>
    <InlineData("3.1", "3.0.9", -1)>
    Public Sub Version_compare_counts_parts_as_numbers(local As String, remote As String, expected As Integer)
        Dim compare = GetType(Command).GetMethod("CompareVersions", BindingFlags.NonPublic Or BindingFlags.Instance)
        Assert.Equal(expected, CInt(compare.Invoke(New Command(), {local, remote})))
    End Sub

    <Fact>
    Public Sub VERSION_SXCAD_says_so_when_the_update_server_is_unreachable()
        Dim said As New List(Of String)
        Ui.Answer("OK", said)
        Call New Command().Update_moi()
        Assert.Equal({"Không thể kết nối đến máy chủ cập nhật."}, said)
    End Sub

    ' DANGKY_SXCAD copies the help pictures to the fixed folder C:\sxCAD once the registration dialog
    ' is closed; a folder that cannot be made there (here a file holds its name) leaves the command to end.
    <Fact>
    Public Sub DANGKY_SXCAD_ends_when_the_help_folder_cannot_be_made()
        Dim cwd = Environment.CurrentDirectory
        Dim dir = IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), IO.Path.GetRandomFileName())).FullName
        Try
            Environment.CurrentDirectory = dir
            IO.File.WriteAllText("blocker", "")
            IO.File.Move("blocker", "C:\sxCAD")
            Ui.OnShown(Of Active_main)(Sub(a) a.Close())
            Call New Command().Dang_Ky()
        Finally
            Environment.CurrentDirectory = cwd
            IO.Directory.Delete(dir, True)
        End Try
    End Sub

    ' The licence stays in force: no guard DLL, no key and no server here.
    <Fact>
    Public Sub Licence_check_refuses()
        Assert.False(New Active_main().Kiem_Tra_Ban_Quyen99())
        Assert.False(VallavanGuardWrapper.KiemTraBanQuyen())
        Assert.False(VallavanGuardWrapper.KiemTraUSB())
        Assert.False(VallavanGuardWrapper.KiemTraHDD())
    End Sub

    ' Setup makes the plug-in's layers, named and coloured from its settings, in the working drawing.
    <Fact>
    Public Sub Setup_creates_the_configured_layers()
        mdl_setup_sxcad.Khoi_Tao_layer()

        Using tr = Db().TransactionManager.StartTransaction()
            Dim lt = CType(tr.GetObject(Db().LayerTableId, OpenMode.ForRead), LayerTable)
            Assert.True(lt.Has(mdl_setup_sxcad.LA_TRUC()))
            Dim la = CType(tr.GetObject(lt(mdl_setup_sxcad.LA_TRUC()), OpenMode.ForRead), LayerTableRecord)
            Assert.Equal(CShort(mdl_setup_sxcad.LA_COLOR_TRUC()), la.Color.ColorIndex)
        End Using
    End Sub

    ' SDAM_VALLAVAN: the bottom anchorage and lap lengths typed in the beam setup come back from
    ' Data\cbd5.arx in a new session, each into its own setting; with no file the defaults are those
    ' of the setup's Mặc định button (bottom anchorage 30, bottom lap 20).
    <Fact>
    Public Sub Beam_setup_lengths_are_stored_and_read_back()
        Dim file = Path.Combine(PluginDir, "Data", "cbd5.arx")
        Ui.OnShown(Of frmConfig_san)(Sub(f)
                                         f.txtLov_Bottom.Text = "35"
                                         f.txtLod_bottom.Text = "25"
                                         f.butOK.PerformClick()
                                     End Sub)
        Call New myCommand().rcb_config()
        SYS_Bar_Lov_Bottom = 20 : SYS_Bar_Lod_Bottom = 20
        Load_Config_Info()
        Assert.Equal({35, 25}, {SYS_Bar_Lov_Bottom, SYS_Bar_Lod_Bottom})
        IO.File.Delete(file)
        Load_Config_Info()
        Assert.Equal({30, 20}, {SYS_Bar_Lov_Bottom, SYS_Bar_Lod_Bottom})
    End Sub

    ' FromHatch (the region TrimByRegion cuts a hatch with): an island of the hatch is left out of
    ' the region, so a 100 x 100 hatch around a 20 x 20 island gives 9600.
    <Fact>
    Public Sub Hatch_region_leaves_out_the_islands()
        Dim square = Function(a As Double, b As Double) New Point2dCollection({New Point2d(a, a), New Point2d(b, a), New Point2d(b, b), New Point2d(a, b)})
        Dim h As New Hatch()
        h.AppendLoop(HatchLoopTypes.External, square(0, 100), Nothing)
        h.AppendLoop(HatchLoopTypes.Default, square(40, 60), Nothing)
        Assert.Equal(9600.0, RegionExts.FromHatch(h).Area, 6)
    End Sub
End Class
