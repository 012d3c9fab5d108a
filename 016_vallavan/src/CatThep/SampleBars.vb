' Builds AutoCAD entity collections that lay steel bars out as a strip along the X axis.
' ParseBarDetails turns a "count*[mark]" expression into BarDetailNumber entries, which the first
' DrawBar draws one group after another through BarDetailNumber.Draw. The second DrawBar draws the
' pieces stored in one bar's Cuts. Both start at X = 2000, move a running X position forward by
' each group's drawn length and mark the end with a circle. When stock is left over, both draw a
' red line out to maxLength1() * 1000 + 2000, labelled with the leftover in parentheses, and the
' text height never drops below 100.
Imports System.Text.RegularExpressions
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports CutSteelResultReporter
Imports vallavan.Mat_Bang_Dam

Namespace CatThep
    Public Module SampleBars
        ''' <summary>
        ''' Sample data in which two entries share mark "10", so a lookup by mark in ParseBarDetails
        ''' resolves to the later one.
        ''' </summary>
        Public Property BarDetails() As List(Of BarDetail) = New List(Of BarDetail) From {
            New BarDetail() With {.Mark = "9", .Length = 3500, .Diameter = 10, .MaxNum = 10, .TotalNum = 100, .CurrentNum = 0, .MinLength = 0, .Quantity = 5, .No = 0},
            New BarDetail() With {.Mark = "10", .Length = 2700, .Diameter = 10, .MaxNum = 10, .TotalNum = 100, .CurrentNum = 0, .MinLength = 0, .Quantity = 10, .No = 0},
            New BarDetail() With {.Mark = "10", .Length = 2700, .Diameter = 10, .MaxNum = 10, .TotalNum = 100, .CurrentNum = 0, .MinLength = 0, .Quantity = 10, .No = 0}
        }

        ''' <summary>
        ''' Tokens that have no positive count, or whose mark matches no bar, are dropped silently,
        ''' so the result can be shorter than the number of tokens or empty.
        ''' </summary>
        Public Function ParseBarDetails(input As String, barDetails As List(Of BarDetail)) As List(Of BarDetailNumber)
            Dim res As New List(Of BarDetailNumber)
            ' Each "+"-separated token describes one group, for example "1*[10]+2*[9]" gives the
            ' tokens "1*[10]" and "2*[9]".
            Dim tokens = input.Split("+"c)
            For Each token In tokens
                Dim number As Integer = 0
                Dim bd As String = ""
                Dim ss = token.SplitDefault(StringSplitOptions.RemoveEmptyEntries)
                ' When SplitDefault yields exactly two parts, the first is the count and the
                ' second is the mark with any square brackets removed; any other split falls back
                ' to the regex.
                If ss.Count = 2 Then
                    number = ss(0).CInt(0)
                    bd = ss(1).Replace("[", "").Replace("]", "")
                Else
                    ' Accepts only the "digits*[digits]" form, so "2*[9]" gives count 2 and mark
                    ' "9"; a token that does not match keeps count 0 and is skipped below.
                    Dim match = Regex.Match(token, "(\d+)\*\[(\d+)\]")
                    If match.Success Then
                        number = Integer.Parse(match.Groups(1).Value)
                        bd = match.Groups(2).Value
                    End If
                End If
                If number <= 0 Then
                    Continue For
                End If
                ' LastOrDefault makes the last bar with a duplicate mark win.
                Dim bdobj As BarDetail = barDetails.LastOrDefault(Function(b) Equals(b.Mark, bd))
                If bdobj Is Nothing Then
                    Continue For
                End If
                res.Add(New BarDetailNumber(bdobj, number))
            Next
            Return res
        End Function

        ''' <summary>
        ''' With the default expression and SampleBars.BarDetails, the groups are one bar of 2700
        ''' (the last mark "10") and two bars of 3500.
        ''' </summary>
        Public Function DrawBar(bars As IEnumerable(Of BarDetail), keypath As String, Optional str As String = "1*[10]+2*[9]") As DBObjectCollection
            Dim res As New DBObjectCollection
            ' Uses the TextHeight value stored under keypath, defaulting to 200, and raises
            ' anything below 100 to 100.
            Dim textsize = Math.Max(100, Regs.Get(keypath, "TextHeight", 200.0))
            Dim det = ParseBarDetails(str, bars)
            Dim from As New Point3d(0, 0, 0)
            Dim interval As Double = 2000
            For Each item In det
                ' Group widths in the drawing are Length * 1000, the same scale Draw uses, so each
                ' group starts exactly where the previous one ended.
                Dim len = item.Length * 1000
                Dim lst = item.Draw(interval, textsize)
                For Each obj In lst
                    res.Add(obj)
                Next
                interval += len
            Next
            ' Total bar length in unscaled units: for the default expression 1 * 2700 + 2 * 3500 =
            ' 9700.
            Dim rest As Double = det.Sum(Function(bdn) bdn.Bar.Length * bdn.Quantity)
            Dim circ As New Circle(New Point3d(interval, 0, 0), Vector3d.ZAxis, 50)
            res.Add(circ)
            ' Leftover stock in drawing units; for example, if maxLength1() were 11.7 and rest
            ' were 9.7, this would give 2000.
            Dim phansotudo = (CutBarExts.maxLength1() - rest) * 1000
            If phansotudo > 0 Then
                Dim caotxt1 As New MText With {.Location = from, .Attachment = AttachmentPoint.MiddleCenter, .Height = textsize, .TextHeight = textsize, .Contents = $"{phansotudo.ToString("0")}"}
                Dim line2 As New Line(New Point3d(interval, 0, 0), New Point3d(CutBarExts.maxLength1() * 1000 + 2000, 0, 0)) With {.ColorIndex = 1}
                res.Add(line2)

                ' The label sits 50 units above the strip, centred over the leftover span.
                caotxt1 = New MText With {.Location = New Point3d(interval + phansotudo / 2, 50, 0), .Attachment = AttachmentPoint.BottomCenter, .Height = textsize, .TextHeight = textsize, .Contents = $"({phansotudo.ToString("0")})"}
                res.Add(caotxt1)
                ' The closing circle marks the full stock length, offset by the same 2000 start as
                ' the bars.
                Dim mked As New Circle(New Point3d(CutBarExts.maxLength1() * 1000 + 2000, 0, 0), Vector3d.ZAxis, 50)
                res.Add(mked)
            End If
            Return res
        End Function

        ''' <summary>
        ''' Draws an already cut bar from Cuts. LK-type (stock) entries are not drawn as pieces; their
        ''' plankLength adds up to the remainder. Cut lengths are used unscaled here.
        ''' </summary>
        Public Function DrawBar(bar As BarDetail, keypath As String) As DBObjectCollection
            Dim res As New DBObjectCollection
            Dim textsize = Math.Max(100, Regs.Get(keypath, "TextHeight", 200.0))
            Dim from As New Point3d(0, 0, 0)
            Dim interval As Double = 2000
            ' LK entries are left out of the piece loop because they only count toward the
            ' remainder computed after it.
            For Each item In bar.Cuts.Where(Function(x) x.PlankType <> PlankType.LK)
                Dim len = item.realCount * item.plankLength
                Dim lst As New List(Of Entity)
                ' One circle is drawn at the start of each of the realCount pieces, each
                ' plankLength apart.
                For i As Double = 0 To item.realCount - 1
                    Dim cir As New Circle(New Point3d(interval + i * item.plankLength, 0, 0), Vector3d.ZAxis, 50)
                    lst.Add(cir)
                Next
                Dim line As New Line(New Point3d(interval, 0, 0), New Point3d(interval + item.realCount * item.plankLength, 0, 0))
                ' The layer is set before the colour, so a colour of 256 leaves the line to follow
                ' this layer's colour.
                Tbls.SetLayer(line, mdl_setup_sxcad.LA_TC)
                lst.Add(line)
                Try
                    ' 256 is ByLayer. W (waste) is 2 and F is 6. A diameter off by more than 0.1
                    ' gives 4. Otherwise exact length gives 3, shorter gives 30 and longer gives
                    ' 150.
                    line.ColorIndex = 256
                    If item.PlankType = PlankType.W Then
                        line.ColorIndex = 2
                    ElseIf item.PlankType = PlankType.LK Then
                        line.ColorIndex = 1
                    ElseIf item.PlankType = PlankType.F Then
                        line.ColorIndex = 6
                    ElseIf Not Maths.Eq(item.diameter, bar.Diameter, 0.1) Then
                        line.ColorIndex = 4
                    Else
                        If Maths.Eq(item.plankLength, item.realLength, 0.1) Then
                            line.ColorIndex = 3
                        Else
                            If item.plankLength < item.realLength Then
                                line.ColorIndex = 30
                            Else
                                line.ColorIndex = 150
                            End If
                        End If
                    End If
                Catch ex As Exception

                End Try
                ' The label is centred over the group and shows the piece's CutInfor above the
                ' bar's CK.
                Dim txt As New MText With {
                    .Location = New Point3d(interval + item.realCount * item.plankLength / 2, 0, 0),
                    .Attachment = AttachmentPoint.MiddleCenter,
                    .TextHeight = textsize,
                    .Contents = item.CutInfor & vbLf & bar.CK
                    }
                lst.Add(txt)
                For Each obj In lst
                    res.Add(obj)
                Next
                interval += len
            Next
            Dim circ As New Circle(New Point3d(interval, 0, 0), Vector3d.ZAxis, 50)
            res.Add(circ)
            ' The remainder is the sum of plankLength over LK entries only; with no LK entries it
            ' is 0 and no remainder is drawn.
            Dim rest As Double = bar.Cuts.Sum(Function(x) If(x.PlankType = PlankType.LK, x.plankLength, 0))
            ' Requiring more than 1 keeps a remainder of 1 or less from being drawn.
            If rest > 1 Then
                Dim line2 As New Line(New Point3d(interval, 0, 0), New Point3d(CutBarExts.maxLength1() * 1000 + 2000, 0, 0)) With {.ColorIndex = 1}
                res.Add(line2)

                Dim caotxt1 As New MText With {.Location = New Point3d(interval + rest / 2, 50, 0), .Attachment = AttachmentPoint.BottomCenter, .Height = textsize, .TextHeight = textsize, .Contents = $"({rest.ToString("0")})"}
                res.Add(caotxt1)
                Dim mked As New Circle(New Point3d(CutBarExts.maxLength1() * 1000 + 2000, 0, 0), Vector3d.ZAxis, 50)
                res.Add(mked)
            End If
            Return res
        End Function
    End Module
End Namespace
