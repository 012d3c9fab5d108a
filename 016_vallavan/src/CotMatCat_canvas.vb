' Draws plan-view cross sections of reinforced concrete columns onto a WPF Canvas through a
' CadCanvasHelper stored in the shared cad variable. One routine handles rectangular columns and
' one handles circular columns. Each creates a fresh helper, draws the concrete outline, the tie
' and the main bars, then fits the view and redraws. DrawCircleArray draws through cad, so it
' relies on one of the draw routines having assigned cad first. Clicking a drawn shape pops up its
' info text through OnShapeClicked.
Imports System.Windows
Imports System.Windows.Media

Public Module CotMatCat_canvas
    Private Sub OnShapeClicked(sender As Object, info As String)
        MessageBox.Show(info, "Thông tin đối tượng", MessageBoxButton.OK, MessageBoxImage.Information)
    End Sub
    ''' <summary>
    ''' The section origin is the lower-left corner (0,0), and the concrete rectangle spans Cx by Cy
    ''' from there.
    ''' </summary>
    Public Sub DrawMatCatCot_Canvas(cl As CotMatCat, MCanvas As System.Windows.Controls.Canvas)
        Dim Ckx(36), Cky(36) As Double
        Ckx(1) = 0
        Cky(1) = 0
        Ckx(2) = 0
        Cky(2) = cl.Cy
        Ckx(3) = cl.Cx
        Cky(3) = cl.Cy
        Ckx(4) = cl.Cx
        Cky(4) = Cky(1)

        ' Each call replaces cad with a new helper and wires its click handler, so later drawing
        ' goes to this canvas.
        cad = New CadCanvasHelper(MCanvas, 10)
        AddHandler cad.ShapeClicked, AddressOf OnShapeClicked


        Dim thang = Media.Colors.Gray
        Dim do_ = Media.Colors.Red
        Dim xanh = Media.Colors.Green
        Dim cam = Media.Colors.DarkOrange
        Dim den = Media.Colors.Black
        'Vẽ mặt bằng cột
        'vẽ khung
        cad.DrawRect(Ckx(1), Cky(1), cl.Cx, cl.Cy, thang, 2, "Bê tông cột: " & cl.Cx & "x" & cl.Cy)

        'vẽ đai cột ngoài cùng
        Dim lx_dai = cl.Cx - 2 * cl.NorlazoVeThep
        Dim ly_dai = cl.Cy - 2 * cl.NorlazoVeThep

        ' The tie is drawn only when the cover leaves positive inner width and height, for example
        ' Cx 300 with cover 25 gives 250.
        If lx_dai > 0 AndAlso ly_dai > 0 Then
            cad.DrawDai(Ckx(1) + cl.NorlazoVeThep, Cky(1) + cl.NorlazoVeThep, lx_dai, ly_dai, cam, 2, cl.DK)
        End If
        'Vẽ mặt bằng thép chủ
        Dim SoLe As Double = 1
        If cl.cDKBS = True Then
            SoLe = 1
        Else
            SoLe = 0
        End If

        ' Bar centres sit inside the edge by cover plus half the main bar diameter plus 5, for
        ' example 25 + 10 + 5 = 40, so the bar grid spans Cx - 80.
        Dim kc_xo = cl.NorlazoVeThep + cl.DK * 0.5 + 5    'khoảng cách xô vào trong so với khung

        DrawCircleArray(Ckx(1) + kc_xo, Cky(1) + kc_xo, cl.Cx - 2 * kc_xo, cl.Cy - 2 * kc_xo, cl.SLCx, cl.SLCy, cl.DK, cl.DKBS, SoLe, cam, xanh, thang, 2)

        ' AutoSetView runs before RedrawAll so the redraw uses a view fitted to all the shapes
        ' added above.
        cad.AutoSetView()
        cad.RedrawAll()
    End Sub
    Public Sub DrawMatCatCot_Tron_Canvas(cl As CotMatCat, MCanvas As System.Windows.Controls.Canvas)
        cad = New CadCanvasHelper(MCanvas, 10)
        AddHandler cad.ShapeClicked, AddressOf OnShapeClicked

        Dim thang = Media.Colors.Gray
        Dim do_ = Media.Colors.Red
        Dim xanh = Media.Colors.Green
        Dim cam = Media.Colors.DarkOrange
        Dim den = Media.Colors.Black
        ' Tâm mặt cắt
        Dim x0 As Double = 0
        Dim y0 As Double = 0

        ' Vẽ cột tròn
        Dim R_cot = cl.Cx / 2

        'Bê tông cột
        cad.DrawCircle_no_plus(x0, y0, R_cot, thang, 2, "Bê tông cột D" & cl.Cx)
        Dim R_dai As Double = R_cot - cl.NorlazoVeThep
        'Đai cột
        cad.DrawCircle_no_plus(x0, y0, R_dai, cam, 2, "Đai cột D" & cl.DKDai)

        ' --- 3. Vẽ thanh chủ ---
        Dim SLthanh As Integer = cl.SLCx
        ' The bar-centre ring radius subtracts the tie diameter and half the main bar diameter
        ' from the tie radius.
        Dim R_thepchu As Double = R_dai - cl.DKDai - cl.DK / 2

        ' With 8 bars the step is 45 degrees; if SLthanh is 0 the step is infinite but the loop
        ' body never runs.
        Dim angleStep As Double = 2 * Math.PI / SLthanh

        For i As Integer = 0 To SLthanh - 1
            Dim angle As Double = angleStep * i
            Dim cx As Double = x0 + R_thepchu * Math.Cos(angle)
            Dim cy As Double = y0 + R_thepchu * Math.Sin(angle)
            Dim Do_Kinh As Double
            Dim MColor As Color
            Dim CInfor As String
            ' Even indices get main bars and odd indices get added bars, so with an odd count the
            ' first and last bars are both main bars.
            If cl.cDKBS Then
                If (i Mod 2) = 0 Then
                    Do_Kinh = cl.DK
                    MColor = cam
                    CInfor = "Thép chủ D" & Do_Kinh
                Else
                    Do_Kinh = cl.DKBS
                    MColor = xanh
                    CInfor = "Thép chủ bổ sung D" & Do_Kinh
                End If
            Else
                Do_Kinh = cl.DK
                MColor = cam
                CInfor = "Thép chủ D" & Do_Kinh
            End If

            cad.DrawCircle_no_plus(cx, cy, Do_Kinh / 2, MColor, 2.0, CInfor, MColor)
        Next

        cad.AutoSetView()
        cad.RedrawAll()
    End Sub
    Public Sub DrawCircleArray(
        x0 As Double, y0 As Double,
        Lx As Double, Ly As Double,
        SLX As Integer, SLY As Integer,
        DK As Double, DKBS As Double, SoLe As Double,
        strokeColor As Color,
        strokeColorBS As Color,
        fillColor As Color,
        thickness As Double,
        Optional inforCK As String = Nothing)
        Try
            ' Nếu chỉ có 1 cột → không giãn khoảng cách
            Dim dx As Double = If(SLX > 1, Lx / (SLX - 1), 0)
            Dim dy As Double = If(SLY > 1, Ly / (SLY - 1), 0)
            Dim CDK As Double
            Dim Color1 As Color
            For i As Integer = 0 To SLX - 1
                For j As Integer = 0 To SLY - 1
                    ' Chỉ vẽ các hình tròn nằm trên viền A và B (4 cạnh)
                    If i = 0 OrElse i = SLX - 1 OrElse j = 0 OrElse j = SLY - 1 Then
                        Dim cx As Double = x0 + i * dx
                        Dim cy As Double = y0 + j * dy
                        ' Xác định đường kính và màu theo checkerboard
                        If SoLe = 1 Then
                            ' Xen kẽ theo bàn cờ
                            If (i + j) Mod 2 = 0 Then
                                CDK = DK
                                Color1 = strokeColor
                            Else
                                CDK = DKBS
                                Color1 = strokeColorBS
                            End If
                        Else
                            CDK = DK
                            Color1 = strokeColor
                        End If
                        Dim radius = CDK / 2
                        cad.DrawCircle_no_plus(cx, cy, radius, Color1, thickness, inforCK, fillColor)
                    End If
                Next
            Next
        Catch ex As Exception
            ' Drawing errors are only written to the debug output, and bars drawn before the
            ' failure stay on the canvas.
            Debug.WriteLine("Lỗi khi vẽ hình tròn: " & ex.Message)
        End Try
    End Sub


End Module
