Imports System.Reflection
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Imports AcStandIn
Imports vallavan

' The slab palette (ctrMain) of area slabs: its buttons queue commands by name, which run as the runner runs a queued string.
<Collection("vallavan")>
Public Class SlabPanelTests
    Inherits DrawingTests

    ' The "align bar marks" button queues a command the plug-in registers; run on the marks in the window, it lines the
    ' circles up on the picked point's Y (no text gives the direction, so along Y).
    <Fact>
    Public Sub Align_button_queues_CLT_which_lines_up_the_bar_marks()
        Draw("layer LA.TEXT 7", "circle 100,300 50 layer=LA.TEXT", "circle 900,-200 50 layer=LA.TEXT")
        GetType(ctrMain).GetMethod("Button6_Click", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(New ctrMain(), {Nothing, EventArgs.Empty})
        Dim name = Host.TakeQueued().Single().Trim()
        Dim types As Type()
        Try
            types = GetType(ctrMain).Assembly.GetTypes()
        Catch ex As ReflectionTypeLoadException
            types = ex.Types.Where(Function(t) t IsNot Nothing).ToArray()
        End Try
        ' As the runner finds it: the method whose CommandMethod carries the name (types naming WPF don't load under Mono).
        Dim cmd As MethodInfo = Nothing
        For Each t In types
            Try
                cmd = If(cmd, t.GetMethods().FirstOrDefault(Function(m) m.GetCustomAttributes(Of CommandMethodAttribute)().
                    Any(Function(a) String.Equals(a.GlobalName, name, StringComparison.OrdinalIgnoreCase))))
            Catch ex As System.Exception
            End Try
        Next
        Assert.NotNull(cmd)

        Host.AddAnswers({"window -1000,-1000 2000,1000", "0,1000"})
        cmd.Invoke(Activator.CreateInstance(cmd.DeclaringType), Nothing)
        Assert.All(Ents(Of Circle)(), Sub(c) Assert.Equal(1000, c.Center.Y))
        Assert.Equal({100.0, 900.0}, Ents(Of Circle)().Select(Function(c) c.Center.X).OrderBy(Function(x) x))
    End Sub
End Class
