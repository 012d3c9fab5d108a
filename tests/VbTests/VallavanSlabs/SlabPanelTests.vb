Imports System.Reflection
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Imports AcStandIn
Imports vallavan

' The slab palette (ctrMain) of area slabs: its buttons queue commands by name, which run as the runner runs a queued string.
<Collection("vallavan")>
Public Class SlabPanelTests
    Inherits DrawingTests

    ' The command that the palette's button queues, as the runner finds it: the method whose CommandMethod carries the
    ' name (types naming WPF don't load under Mono).
    Private Shared Function QueuedCommand(button As String) As MethodInfo
        GetType(ctrMain).GetMethod(button & "_Click", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(New ctrMain(), {Nothing, EventArgs.Empty})
        Dim name = Host.TakeQueued().Single().Trim()
        Dim types As Type()
        Try
            types = GetType(ctrMain).Assembly.GetTypes()
        Catch ex As ReflectionTypeLoadException
            types = ex.Types.Where(Function(t) t IsNot Nothing).ToArray()
        End Try
        Dim cmd As MethodInfo = Nothing
        For Each t In types
            Try
                cmd = If(cmd, t.GetMethods().FirstOrDefault(Function(m) m.GetCustomAttributes(Of CommandMethodAttribute)().
                    Any(Function(a) String.Equals(a.GlobalName, name, StringComparison.OrdinalIgnoreCase))))
            Catch ex As System.Exception
            End Try
        Next
        Assert.NotNull(cmd)
        Return cmd
    End Function

    ' Clicks the palette's button and runs the command it queues.
    Friend Shared Sub RunButton(button As String)
        Dim cmd = QueuedCommand(button)
        cmd.Invoke(Activator.CreateInstance(cmd.DeclaringType), Nothing)
    End Sub

    ' The "align bar marks" button queues a command the plug-in registers; run on the marks in the window, it lines the
    ' circles up on the picked point's Y (no text gives the direction, so along Y).
    <Fact>
    Public Sub Align_button_queues_CLT_which_lines_up_the_bar_marks()
        Draw("layer LA.TEXT 7", "circle 100,300 50 layer=LA.TEXT", "circle 900,-200 50 layer=LA.TEXT")
        Host.AddAnswers({"window -1000,-1000 2000,1000", "0,1000"})
        RunButton("Button6")
        Assert.All(Ents(Of Circle)(), Sub(c) Assert.Equal(1000, c.Center.Y))
        Assert.Equal({100.0, 900.0}, Ents(Of Circle)().Select(Function(c) c.Center.X).OrderBy(Function(x) x))
    End Sub

    ' The "slab section" button queues the slab section command MCS_SXCAD (the schedule button's TKS1_SXCAD runs in
    ' SlabSteelTests).
    <Fact>
    Public Sub Section_button_queues_the_slab_section_command()
        Assert.Equal(NameOf(myCommandsan.Ve_Mat_Cat_San), QueuedCommand("Button3").Name)
    End Sub
End Class
