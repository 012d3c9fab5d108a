' Adds single-line text to the drawing's model space and draws a beam cross-section, a section-cut
' marker and an elevation mark from those texts and other drawing helpers. Each text routine locks
' the document, opens model space for write in one transaction, builds a DBText with the
' SYS_TEXTSTYLE_SXC style and commits. Any exception is caught and reported, so the transaction is
' not committed and no text is added. The section routines compute corners around a local origin
' at (0,0) and pass the drawing offset x0,y0 to every helper, so those two values place the whole
' section.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports acadApp = Autodesk.AutoCAD.ApplicationServices.Core.Application

Partial Module mdl_ve

    ''' <summary>
    ''' Takes integer coordinates, height and no offset or rotation, so the text starts exactly at
    ''' (x1,y1) on the left baseline.
    ''' </summary>
    Public Sub Addtext(x1 As Integer, y1 As Integer, Height As Integer, NameText As String, LayerStyle As String, WidthF As Double)
        Try
            Dim doc As Document = acadApp.DocumentManager.MdiActiveDocument
            Dim db = doc.Database
            ' The lock spans the whole transaction, so the write to model space happens while the
            ' document is locked.
            Using Curs.Document.LockDocument()
                'start trans
                Using tr As Transaction = db.TransactionManager.StartTransaction
                    'get block table
                    Dim bt As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
                    'get block table record
                    Dim btr As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                    Dim TextStyleTable As TextStyleTable = tr.GetObject(db.TextStyleTableId, OpenMode.ForRead)
                    Dim DBText As New DBText
                    DBText.SetDatabaseDefaults()
                    DBText.Position = New Point3d(x1, y1, 0.0)
                    ' The style is looked up by name in the text style table. A missing style
                    ' raises an exception, which the Catch reports. Height and WidthFactor are
                    ' assigned after the style call, so these assignments are the values left on
                    ' the entity.
                    SET_TEXT_STYLE(DBText, TextStyleTable(SYS_TEXTSTYLE_SXC))
                    DBText.Height = Height
                    DBText.TextString = NameText
                    DBText.Layer = LayerStyle
                    DBText.WidthFactor = WidthF
                    ' AppendEntity adds the text to model space, and AddNewlyCreatedDBObject lets
                    ' the transaction manage the new object. Without the Commit, disposing the
                    ' transaction would undo both.
                    btr.AppendEntity(DBText)
                    tr.AddNewlyCreatedDBObject(DBText, True)
                    tr.Commit()
                End Using
            End Using
        Catch ex As Exception
            ' Reports the failure on the editor with the exception message, and draws nothing.
            EDs.WriteLine("Addtext: " & ex.Message, "")
        End Try

    End Sub
    ''' <summary>
    ''' Places text at the local point (x1,y1) shifted by the origin (x0,y0). Ro is in degrees and
    ''' is converted to radians below. For example, Ro = 90 gives a rotation of π/2.
    ''' </summary>
    Public Sub AddTextSXC(x1 As Double, y1 As Double, Text As String, Height As Double, Layers As String, WidthF As Double, Ro As Double, x0 As Double, y0 As Double, Optional CenterAlign As Boolean = False)
        Try
            Using Curs.Document.LockDocument()
                Dim doc As Document = acadApp.DocumentManager.MdiActiveDocument
                Dim db = doc.Database
                'start trans
                Using tr As Transaction = db.TransactionManager.StartTransaction
                    'get block table
                    Dim bt As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
                    'get block table record
                    Dim btr As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                    Dim TextStyleTable As TextStyleTable = tr.GetObject(db.TextStyleTableId, OpenMode.ForRead)
                    Dim DBText As New DBText
                    DBText.SetDatabaseDefaults()
                    DBText.Position = New Point3d(x1 + x0, y1 + y0, 0.0)
                    SET_TEXT_STYLE(DBText, TextStyleTable(SYS_TEXTSTYLE_SXC))
                    DBText.Height = Height
                    DBText.TextString = Text
                    DBText.Layer = Layers
                    DBText.WidthFactor = WidthF
                    DBText.Rotation = Ro * Math.PI / 180
                    ' A non-left horizontal mode places the text by AlignmentPoint. Setting it to
                    ' the same shifted point makes that point the text's centre instead of its
                    ' start.
                    If CenterAlign Then
                        DBText.HorizontalMode = TextHorizontalMode.TextCenter
                        DBText.AlignmentPoint = New Point3d(x1 + x0, y1 + y0, 0.0)
                    End If
                    btr.AppendEntity(DBText)
                    tr.AddNewlyCreatedDBObject(DBText, True)
                    tr.Commit()
                End Using
            End Using
        Catch ex As Exception
            ' Every failure shows the same message, which points the user to the SSETUP command.
            ' The exception's own message is discarded.
            MsgBox("Chưa nhập đủ thông tin gõ lệnh SSETUP -> Chọn mặc định", MsgBoxStyle.Exclamation, "Err Text")
        End Try

    End Sub

    ''' <summary>
    ''' Places the text beside the midpoint of AB. The midpoint is shifted by (x0,y0) and then moved
    ''' 50 units along the unit normal of AB. The text is rotated to AB's angle minus 90°.
    ''' </summary>
    Public Sub AddTextGiuaAB_Ro(A As Point3d, B As Point3d, Text As String, Height As Double, Layer As String, WidthF As Double, x0 As Double, y0 As Double, Optional CenterAlign As Boolean = False)
        Try
            Using acLckDoc As DocumentLock = Curs.Document.LockDocument()
                Dim doc As Document = acadApp.DocumentManager.MdiActiveDocument
                Dim db = doc.Database
                Using tr As Transaction = db.TransactionManager.StartTransaction
                    Dim bt As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
                    Dim btr As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                    Dim TextStyleTable As TextStyleTable = tr.GetObject(db.TextStyleTableId, OpenMode.ForRead)
                    ' Tọa độ chèn: trung điểm đoạn AB
                    Dim mx As Double = (A.X + B.X) / 2.0
                    Dim my As Double = (A.Y + B.Y) / 2.0
                    Dim mid As New Point3d(mx, my, 0.0)
                    ' Vector pháp tuyến của AB (chuẩn hóa)
                    Dim dx As Double = B.X - A.X
                    Dim dy As Double = B.Y - A.Y
                    Dim len As Double = Math.Sqrt(dx * dx + dy * dy)
                    ' A zero-length AB would make the normal 0/0 (NaN). Exiting here leaves the
                    ' transaction uncommitted and releases the lock through the Using blocks, so
                    ' no text is created.
                    If len = 0 Then Exit Sub
                    ' (nx,ny) is AB turned 90° counter-clockwise. With offset = -50, the text
                    ' moves to the clockwise side. For A=(0,0) and B=(100,0): mid=(50,0), n=(0,1),
                    ' px=(50+x0, y0-50), and angle=-π/2.
                    Dim nx As Double = -dy / len
                    Dim ny As Double = dx / len
                    ' Vị trí chèn text (lệch khỏi trung điểm một khoảng)
                    Dim offset As Double = -50.0 ' khoảng cách tùy chỉnh
                    Dim px As New Point3d(mid.X + x0 + offset * nx, mid.Y + y0 + offset * ny, 0.0)
                    ' Góc của đoạn AB trừ đi 90°
                    Dim angle As Double = Math.Atan2(dy, dx) - (Math.PI / 2)
                    ' Tạo DBText
                    Dim DBText As New DBText
                    DBText.SetDatabaseDefaults()
                    DBText.Position = px
                    SET_TEXT_STYLE(DBText, TextStyleTable(SYS_TEXTSTYLE_SXC))
                    DBText.Height = Height
                    DBText.TextString = Text
                    DBText.Layer = Layer
                    DBText.WidthFactor = WidthF
                    DBText.Rotation = angle
                    ' Only the vertical mode changes here; the horizontal mode is left as it is.
                    ' The text is therefore vertically centred on px along its rotated baseline.
                    If CenterAlign Then
                        DBText.VerticalMode = TextVerticalMode.TextVerticalMid
                        DBText.AlignmentPoint = px
                    End If
                    btr.AppendEntity(DBText)
                    tr.AddNewlyCreatedDBObject(DBText, True)
                    tr.Commit()
                End Using
            End Using
        Catch ex As Exception
            MsgBox("Chưa nhập đủ thông tin gõ lệnh SSETUP -> Chọn mặc định", MsgBoxStyle.Exclamation, "Err Text")
        End Try

    End Sub

    ''' <summary>
    ''' Draws a beam cross-section of width B and height H, with two 50-unit stubs on each side. The
    ''' left stub sits between heights H-Hs-H1 and H-H1, and the right stub between H-Hs-H2 and
    ''' H-H2. Example: B=200, H=400, Hs=100, H1=H2=0 gives y2=y8=300, y4=y7=400, x3=-50 and x7=250.
    ''' </summary>
    Public Sub VeDamNhieuToaDo_MC(cl As DamNhieuToaDo, x0 As Double, y0 As Double, MC200 As Boolean)
        Dim klop As Double = 50
        Dim x1 As Double = 0, y1 As Double = 0
        Dim x2, y2 As Double
        Dim x3, y3 As Double
        x2 = x1
        y2 = y1 + cl.H - cl.Hs - cl.H1
        '
        x3 = x1 - klop
        y3 = y2
        Dim x4 = x3, y4 = y1 + cl.H - cl.H1
        Dim x5 = x2, y5 = y1 + cl.H
        Dim x6 = x1 + cl.B, y6 = y5
        Dim x7 = x6 + klop, y7 = y6 - cl.H2
        Dim x8 = x7, y8 = y1 + cl.H - cl.Hs - cl.H2
        Dim x9 = x6, y9 = y8
        Dim x10 = x9, y10 = y1
        ' Points are flat x,y pairs relative to the local origin, and the origin is passed
        ' separately. The first polyline runs under the left stub, around the bottom and under the
        ' right stub. The second runs over both stubs and the top.
        AddPlines(LA_BT, x0, y0, New Double() {x3, y3, x2, y2, x1, y1, x10, y10, x9, y9, x8, y8})
        AddPlines(LA_BT, x0, y0, New Double() {x4, y4, x5, y4, x5, y5, x6, y6, x6, y7, x7, y7})
        ' NetCatY is drawn on the vertical ends of the two stubs, at x3 and x7.
        NetCatY(x3, y3, x4, y4, LA_KHAC, 10, x0, y0)
        NetCatY(x8, y8, x7, y7, LA_KHAC, 10, x0, y0)
        ' viet thep
        Dim hd As Double = 1
        Dim sht As Double = 1
        ' The label argument is the literal 6, while VeDamNhieuToaDos_MC passes its shdai argument
        ' here.
        AddTH14(x0, y0, 0, 0, cl.B, cl.H, cl.NorlazoVeThep, cl.TenCK, cl.SoLuongCK, 6, cl.DKdai, sht, "MIVELIA.MBD.TCT.MB")
        Dim dlc As Double = 15
        ' Bar spacing is the width inside the cover divided by the gaps between SL1 bars. Example:
        ' B=200, cover 25, SL1=3 gives 150/2 = 75. SL1 must be at least 2 for a finite spacing;
        ' the same holds for SL2 in lcth2.
        Dim lcth As Double = (cl.B - 2 * cl.NorlazoVeThep) / (cl.SL1 - 1)
        AddTH9MC_Ar(x0 + dlc + cl.NorlazoVeThep, y0 + cl.H - cl.NorlazoVeThep - dlc, cl.H - 2 * cl.NorlazoVeThep, hd - 2 * cl.NorlazoVeThep, cl.H - 2 * cl.NorlazoVeThep, cl.B - 2 * (cl.NorlazoVeThep + dlc), lcth, cl.TenCK, cl.SoLuongCK, "1", cl.DK1, 1, "MIVELIA.MBD.TCT.MC")
        Dim lcth2 As Double = (cl.B - 2 * cl.NorlazoVeThep) / (cl.SL2 - 1)
        AddTH2MC_Ar(x0 + dlc + cl.NorlazoVeThep, y0 + cl.NorlazoVeThep + dlc, hd - 2 * cl.NorlazoVeThep, cl.B - 2 * (cl.NorlazoVeThep + dlc), lcth2, cl.TenCK, cl.SoLuongCK, "2", cl.DK2, 1, "MIVELIA.MBD.TCT.MC")
        ' Them text, Dim day
        AddDimSXC(x8 + kc2dim(), y10, x8 + kc2dim(), y8, x8 + 2 * kc2dim(), 0, 90, x0, y0, 0)
        ' Right-side chain at x8 + 2·kc2dim(): bottom up to the right stub's underside, then the
        ' stub thickness, then the part above the stub. That last part is added only when H2 > 0,
        ' since H2 = 0 would make it zero length. The overall height sits one kc2dim() further
        ' out.
        AddDimSXC(x8 + kc2dim(), y8, x7 + kc2dim(), y7, x8 + 2 * kc2dim(), 0, 90, x0, y0, 0)
        If cl.H2 > 0 Then AddDimSXC(x7 + kc2dim(), y7, x7 + kc2dim(), y6, x8 + 2 * kc2dim(), 0, 90, x0, y0, 0)
        AddDimSXC(x8 + kc2dim(), y10, x7 + kc2dim(), y6, x8 + 3 * kc2dim(), 0, 90, x0, y0, 0)
        ' The width B is dimensioned below the bottom edge, with its dimension line two kc2dim()
        ' below it.
        AddDimSXC(x1, y1 - kc2dim(), x10, y10 - kc2dim(), 0, y10 - 2 * kc2dim(), 0, x0, y0, 0)
        ' Dim KyHieu 
        If MC200 Then
            ' ky hieu thep dung cho chi dam _v
            KyHieuFaR1(x6 - cl.NorlazoVeThep - dlc, y6 - cl.NorlazoVeThep - dlc, 150, 0, cl.SL1 & "%%c" & cl.DK1, "1", x0, y0)
            KyHieuFaL1(x1 + cl.NorlazoVeThep + dlc, y1 + cl.NorlazoVeThep + dlc, -150, 0, cl.SL2 & "%%c" & cl.DK2, "4", x0, y0)
            KyHieuFaL(x1 + cl.NorlazoVeThep, (y1 + y5) / 2, 0, 0, "%%c" & cl.DKdai & "a" & cl.adai, "6", x0, y0, -1)
            AddTextSXC(x1 - 200, y1 - 2 * kc2dim() - 3 * caochu_MD(), "%%uMẶT CẮT 1-1", caochu_MD() * 1.5, LA_TEXT_MC, 0.7, 0, x0, y0, False)
        Else
            KyHieuFaR1(x6 - cl.NorlazoVeThep - dlc, y6 - cl.NorlazoVeThep - dlc, 150, 0, cl.SL1 & "%%c" & cl.DK1, "3", x0, y0)
            KyHieuFaL1(x1 + cl.NorlazoVeThep + dlc, y1 + cl.NorlazoVeThep + dlc, -150, 0, cl.SL2 & "%%c" & cl.DK2, "5", x0, y0)
            KyHieuFaL(x1 + cl.NorlazoVeThep, (y1 + y5) / 2, 0, 0, "%%c" & cl.DKdai & "a" & 100, "6", x0, y0, -1)
            AddTextSXC(x1 - 200, y1 - 2 * kc2dim() - 3 * caochu_MD(), "%%uMẶT CẮT 2-2", caochu_MD() * 1.5, LA_TEXT_MC, 0.7, 0, x0, y0, False)
        End If


    End Sub

    ''' <summary>
    ''' Draws the same section geometry as VeDamNhieuToaDo_MC. The bar labels shd, sht and shdai and
    ''' the section name TenMC come from the caller instead of being fixed.
    ''' </summary>
    Public Sub VeDamNhieuToaDos_MC(cl As DamNhieuToaDo, x0 As Double, y0 As Double,
                            shd As String, sht As String, shdai As String, TenMC As String)
        Dim klop As Double = 50
        Dim x1 As Double = 0, y1 As Double = 0
        Dim x2, y2 As Double
        Dim x3, y3 As Double
        x2 = x1
        y2 = y1 + cl.H - cl.Hs - cl.H1
        '
        x3 = x1 - klop
        y3 = y2
        Dim x4 = x3, y4 = y1 + cl.H - cl.H1
        Dim x5 = x2, y5 = y1 + cl.H
        Dim x6 = x1 + cl.B, y6 = y5
        Dim x7 = x6 + klop, y7 = y6 - cl.H2
        Dim x8 = x7, y8 = y1 + cl.H - cl.Hs - cl.H2
        Dim x9 = x6, y9 = y8
        Dim x10 = x9, y10 = y1
        AddPlines(LA_BT, x0, y0, New Double() {x3, y3, x2, y2, x1, y1, x10, y10, x9, y9, x8, y8})
        AddPlines(LA_BT, x0, y0, New Double() {x4, y4, x5, y4, x5, y5, x6, y6, x6, y7, x7, y7})
        NetCatY(x3, y3, x4, y4, LA_KHAC, 10, x0, y0)
        NetCatY(x8, y8, x7, y7, LA_KHAC, 10, x0, y0)
        ' viet thep
        Dim hd As Double = 1
        Dim heSo As Double = 1
        AddTH14(x0, y0, 0, 0, cl.B, cl.H, cl.NorlazoVeThep, cl.TenCK, cl.SoLuongCK, shdai, cl.DKdai, heSo, "MIVELIA.MBD.TCT.MB")
        Dim dlc As Double = 15
        Dim lcth As Double = (cl.B - 2 * cl.NorlazoVeThep) / (cl.SL1 - 1)
        AddTH9MC_Ar(x0 + dlc + cl.NorlazoVeThep, y0 + cl.H - cl.NorlazoVeThep - dlc, cl.H - 2 * cl.NorlazoVeThep, hd - 2 * cl.NorlazoVeThep, cl.H - 2 * cl.NorlazoVeThep, cl.B - 2 * (cl.NorlazoVeThep + dlc), lcth, cl.TenCK, cl.SoLuongCK, sht, cl.DK1, 1, "MIVELIA.MBD.TCT.MC")
        Dim lcth2 As Double = (cl.B - 2 * cl.NorlazoVeThep) / (cl.SL2 - 1)
        AddTH2MC_Ar(x0 + dlc + cl.NorlazoVeThep, y0 + cl.NorlazoVeThep + dlc, hd - 2 * cl.NorlazoVeThep, cl.B - 2 * (cl.NorlazoVeThep + dlc), lcth2, cl.TenCK, cl.SoLuongCK, shd, cl.DK2, 1, "MIVELIA.MBD.TCT.MC")
        ' Them text, Dim day
        AddDimSXC(x8 + kc2dim(), y10, x8 + kc2dim(), y8, x8 + 2 * kc2dim(), 0, 90, x0, y0, 0)
        AddDimSXC(x8 + kc2dim(), y8, x7 + kc2dim(), y7, x8 + 2 * kc2dim(), 0, 90, x0, y0, 0)
        If cl.H2 > 0 Then AddDimSXC(x7 + kc2dim(), y7, x7 + kc2dim(), y6, x8 + 2 * kc2dim(), 0, 90, x0, y0, 0)
        AddDimSXC(x8 + kc2dim(), y10, x7 + kc2dim(), y6, x8 + 3 * kc2dim(), 0, 90, x0, y0, 0)
        AddDimSXC(x1, y1 - kc2dim(), x10, y10 - kc2dim(), 0, y10 - 2 * kc2dim(), 0, x0, y0, 0)
        ' Dim KyHieu
        KyHieuFaR1(x6 - cl.NorlazoVeThep - dlc, y6 - cl.NorlazoVeThep - dlc, 150, 0, cl.SL1 & "%%c" & cl.DK1, sht, x0, y0)
        KyHieuFaL1(x1 + cl.NorlazoVeThep + dlc, y1 + cl.NorlazoVeThep + dlc, -150, 0, cl.SL2 & "%%c" & cl.DK2, shd, x0, y0)
        KyHieuFaL(x1 + cl.NorlazoVeThep, (y1 + y5) / 2, 0, 0, "%%c" & cl.DKdai & "a" & cl.adai, shdai, x0, y0, -1)
        ' %%u turns on underline. For example, TenMC = "3" produces the title "MẶT CẮT 3-3".
        AddTextSXC(x1 - 200, y1 - 2 * kc2dim() - 3 * caochu_MD(), "%%uMẶT CẮT " & TenMC & "-" & TenMC, caochu_MD() * 1.5, LA_TEXT_MC, 0.7, 0, x0, y0, False)
    End Sub
    'Hàm vẽ mũi tên mặt cắt
    Public Sub VeMC_Line_Text(pt As Point3d, P1 As Point3d, P2 As Point3d, offsetX As Double, offsetY As Double, textValue As String)
        ' GiaoVuongGoc_AH_Offset returns the two end points of the marker line, built from the
        ' midpoint of P1P2 and the offsets. The line and its label both receive pt as their
        ' origin, so A and B are taken relative to pt.
        Dim MidPoint = MidPointAB(P1, P2)
        ' Tính giao điểm vuông góc của trung điểm với đoạn P1P2, và dịch ra 2 bên
        Dim A_off = GiaoVuongGoc_AH_Offset(P1, P2, MidPoint, offsetX, offsetY)
        Dim A As Point3d = A_off.Item1
        Dim B As Point3d = A_off.Item2
        AddPlines(LA_MC, pt.X, pt.Y, {A.X, A.Y, B.X, B.Y})
        ' The label goes 50 units beside the middle of A–B, turned 90° from the line, as computed
        ' in AddTextGiuaAB_Ro.
        AddTextGiuaAB_Ro(A, B, textValue, caochu_MD() * 1.5, LA_TEXT_MC, 0.7, pt.X, pt.Y, True)

    End Sub
    ''' <summary>
    ''' Inserts the CAODO_SXC block and writes the level 150 right and 62 up from the insertion
    ''' point. The value is divided by 1000 and shown with two decimals. The function returns
    ''' ObjectId.Null because id_LT is never assigned.
    ''' </summary>
    Public Function ChenCD_R(x1 As Double, y1 As Double, CD As Double, x0 As Double, y0 As Double) As ObjectId ' chen cao do
        Dim id_LT As ObjectId = ObjectId.Null
        '-----------------------------------
        Insert_Block1(x1, y1, "CAODO_SXC", x0, y0)
        ' viet chu CD
        If Math.Abs(CD) = 0 Then
            AddTextSXC(x1 + 150, y1 + 62, "%%p " & (Math.Abs(CD) / 1000).ToString("F2"), caochu_MD, LA_TEXT, 0.7, 0, x0, y0, False)
        Else
            AddTextSXC(x1 + 150, y1 + 62, "- " & (Math.Abs(CD) / 1000).ToString("F2"), caochu_MD, LA_TEXT, 0.7, 0, x0, y0, False)
        End If
        '-----------------------------------
        Return id_LT
    End Function
End Module
