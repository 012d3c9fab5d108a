' Draws a drawing-list table into the active AutoCAD drawing using module-level size and layer
' settings, and also provides a lookup from an RGB colour to the nearest AutoCAD Color Index.
' AddTitle and AddRow work out text positions from a row's top-left corner and pass them to the
' single-entity helpers. Each helper opens its own transaction on the active document, appends one
' line or text entity to the current space and commits. Because every entity is committed on its
' own, a row takes three separate transactions, and an exception part-way through leaves the
' earlier entities in the drawing. The SYS_ values are read each time a helper is called, so a
' change takes effect on the next call.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Module mdl_so_ttbv


    ''' <summary>
    ''' Win32 import that gives keyboard focus to the window whose handle is passed and returns the
    ''' handle of the window that had focus before, or zero on failure; it is Public so other
    ''' modules can call it.
    ''' </summary>
    Public Declare Function SetFocus Lib "user32.dll" (ByVal hwnd As IntPtr) As IntPtr

    ''' <summary>
    ''' Row height in drawing units; AddTitle and AddRow place text relative to a row's top edge
    ''' with it, so with this default the vertical centre of a row is Y - 5/2 = Y - 2.5.
    ''' </summary>
    Public SYS_Row_Heigth As Double = 5
    ''' <summary>
    ''' Height given to every table text; AddRow also uses it to centre the left-aligned name text
    ''' vertically inside the row.
    ''' </summary>
    Public SYS_Text_Heigth As Double = 2.5
    Public SYS_Line_Layer As String = ""
    ''' <summary>
    ''' Layer that AddTitle and AddRow pass for every text; with the empty default the helpers skip
    ''' the Layer assignment, so the text keeps the layer a new entity gets by default.
    ''' </summary>
    Public SYS_Text_Layer As String = ""
    Public SYS_Scale As Double = 1
    ''' <summary>
    ''' Adds one line segment from (X1,Y1) to (X2,Y2) at Z = 0 to the current space of the active
    ''' document and commits it at once; an empty layer name leaves the layer unset.
    ''' </summary>
    Public Sub AddLine_STT(ByVal X1 As Double, ByVal Y1 As Double, ByVal X2 As Double, ByVal Y2 As Double, ByVal layer As String)
        ' MdiActiveDocument is the drawing that is active when the call runs, so the caller cannot
        ' choose a different target drawing.
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim database As Database = doc.Database
        ' Using disposes the transaction; if Commit below is never reached because something
        ' throws in between, disposal aborts it and the new entity is discarded.
        Using tr As Transaction = database.TransactionManager.StartTransaction

            ' Z is fixed at 0, so the line always lies in the XY plane whatever coordinates the
            ' caller had in mind.
            Dim objLine As New Line(New Point3d(X1, Y1, 0), New Point3d(X2, Y2, 0))

            ' An empty string means "keep the default layer"; any other value is assigned exactly
            ' as given.
            If layer <> "" Then
                objLine.Layer = layer
            End If
            ' CurrentSpaceId is model space or the active layout's paper space, whichever is
            ' current, so output follows the space the user is in; it is opened for write because
            ' AppendEntity changes its contents.
            Dim objBTR As BlockTableRecord = DirectCast(tr.GetObject(database.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)

            ' Add the new object to the block table record and the transaction
            objBTR.AppendEntity(objLine)
            ' Registering the new entity with the transaction lets Commit finalise it and lets an
            ' abort remove it; appending it to the space alone does not do that.
            tr.AddNewlyCreatedDBObject(objLine, True)

            ' Commit makes the entity permanent, and it is separate from whatever the caller draws
            ' next.
            tr.Commit()
        End Using
    End Sub
    ''' <summary>
    ''' Adds one single-line DBText, not multiline text, centred both horizontally and vertically on
    ''' (X1,Y1); AddTitle and AddRow use it for centred cells, and AddLText_STT handles left-aligned
    ''' text.
    ''' </summary>
    Public Sub AddMText_STT(ByVal X1 As Double, ByVal Y1 As Double, ByVal content As String, ByVal heigth As Double, ByVal layer As String)
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim database As Database = doc.Database
        ' Each call follows the same transaction pattern as AddLine_STT: open, append to the
        ' current space, register, commit.
        Using tr As Transaction = database.TransactionManager.StartTransaction

            Dim txtText As DBText = New DBText

            txtText.TextString = content
            txtText.Height = heigth
            If layer <> "" Then
                txtText.Layer = layer
            End If
            ' With middle/middle alignment the point set below is the centre of the text box, not
            ' its left end; for any alignment other than the default left-baseline, AutoCAD places
            ' the text from AlignmentPoint.
            txtText.HorizontalMode = TextHorizontalMode.TextMid
            txtText.VerticalMode = TextVerticalMode.TextVerticalMid

            ' AlignmentPoint has to be set because of the centred modes above; Position is derived
            ' from it, so setting Position here would not move the text.
            txtText.AlignmentPoint = New Point3d(X1, Y1, 0)

            Dim objBTR As BlockTableRecord = DirectCast(tr.GetObject(database.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)

            ' Add the new object to the block table record and the transaction
            objBTR.AppendEntity(txtText)
            ' Without this registration the commit would not finalise the text entity.
            tr.AddNewlyCreatedDBObject(txtText, True)

            tr.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Adds single-line DBText with the default left-baseline alignment, so (X1,Y1) is the left end
    ''' of the baseline and the text grows to the right and upward by about its height.
    ''' </summary>
    Public Sub AddLText_STT(ByVal X1 As Double, ByVal Y1 As Double, ByVal content As String, ByVal heigth As Double, ByVal layer As String)
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim database As Database = doc.Database
        Using tr As Transaction = database.TransactionManager.StartTransaction

            Dim txtText As DBText = New DBText

            txtText.TextString = content
            txtText.Height = heigth
            If layer <> "" Then
                txtText.Layer = layer
            End If

            ' With the default alignment, Position is the placement point; AlignmentPoint is left
            ' alone, unlike in AddMText_STT.
            txtText.Position = New Point3d(X1, Y1, 0)

            Dim objBTR As BlockTableRecord = DirectCast(tr.GetObject(database.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)

            ' Add the new object to the block table record and the transaction
            objBTR.AppendEntity(txtText)
            ' Same registration as in the other helpers, needed so the commit finalises the
            ' entity.
            tr.AddNewlyCreatedDBObject(txtText, True)

            tr.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Writes the three header captions for a row whose top-left corner is (X,Y); it places text
    ''' only and draws no border lines, and each caption is centred vertically at Y -
    ''' SYS_Row_Heigth/2.
    ''' </summary>
    Public Sub AddTitle(ByVal X As Double, ByVal Y As Double)
        ' First caption centred at X+5, which with the defaults is 5 units right of the row's left
        ' edge and 2.5 below its top.
        AddMText_STT(X + 5, Y - SYS_Row_Heigth / 2, "STT", SYS_Text_Heigth, SYS_Text_Layer)
        ' Second caption centred at X+50, written as the 10-unit first column offset plus 40.
        AddMText_STT(X + 10 + 40, Y - SYS_Row_Heigth / 2, "TÊN BẢN VẼ", SYS_Text_Heigth, SYS_Text_Layer)
        ' Third caption centred at X+105 (10 + 80 + 15); AddRow uses the same X for its third
        ' cell, so header and values stay aligned when either offset changes.
        AddMText_STT(X + 10 + 80 + 15, Y - SYS_Row_Heigth / 2, "KÝ HIỆU BẢN VẼ", SYS_Text_Heigth, SYS_Text_Layer)
    End Sub
    ''' <summary>
    ''' Writes one data row whose top-left corner is (X,Y): stt and sbv are centred at the header's
    ''' first and third X offsets, and tbv is left-aligned; Y is not advanced here, so the caller
    ''' must step it down for each row.
    ''' </summary>
    Public Sub AddRow(ByVal X As Double, ByVal Y As Double, ByVal stt As String, ByVal tbv As String, ByVal sbv As String)
        ' Same centre as the header's first caption, so the values sit under it.
        AddMText_STT(X + 5, Y - SYS_Row_Heigth / 2, stt, SYS_Text_Heigth, SYS_Text_Layer)
        ' Left-aligned 5 units past the X+10 column edge, with the baseline set so the text's
        ' height is centred in the row: with the defaults the baseline is at Y - 5 + (5 - 2.5)/2 =
        ' Y - 3.75 and the top at Y - 1.25, leaving 1.25 above and 1.25 below.
        AddLText_STT(X + 10 + 5, Y - SYS_Row_Heigth + (SYS_Row_Heigth - SYS_Text_Heigth) / 2, tbv, SYS_Text_Heigth, SYS_Text_Layer)
        ' Same centre as the header's third caption.
        AddMText_STT(X + 10 + 80 + 15, Y - SYS_Row_Heigth / 2, sbv, SYS_Text_Heigth, SYS_Text_Layer)
    End Sub

    ''' <summary>
    ''' Returns the ACI from 1 to 255 whose table RGB is closest to the given colour, measured as
    ''' squared Euclidean distance over the R, G and B channels; the alpha channel is ignored.
    ''' </summary>
    Private Function GetACIfromRGB(ByVal color As System.Drawing.Color) As Short
        ' The components are held as Short so the differences below can be negative, for example 0
        ' - 255 = -255.
        Dim r As Short = color.R
        Dim g As Short = color.G
        Dim b As Short = color.B

        ' The table is rebuilt on every call; every key from 1 to 255 must be present, because the
        ' loop indexes it directly and a missing key throws KeyNotFoundException.
        Dim acDict As Dictionary(Of Short, List(Of Short)) = ACItoRGBLookup()
        ' Starting at Double.MaxValue means the first entry checked (index 1) is always accepted,
        ' so bestAci never stays at its default of 0.
        Dim minDiff As Double = Double.MaxValue
        Dim bestAci As Short
        ' Indices 0 and 256 are never searched, so the result is always a concrete colour and
        ' never ByBlock or ByLayer.
        For i As Short = 1 To 255 Step 1
            Dim rgb As List(Of Short) = acDict(i)
            ' The ^ operator works in Double, so the squares (at most 255^2 = 65025) and their sum
            ' (at most 195075) cannot overflow Short; for example, (250,10,10) against index 1
            ' (255,0,0) gives 25 + 100 + 100 = 225.
            Dim diff As Double = (r - rgb(0)) ^ 2 + (g - rgb(1)) ^ 2 + (b - rgb(2)) ^ 2
            ' Strict less-than keeps the lowest index when distances tie: pure red (255,0,0)
            ' matches both 1 and 10 with distance 0 and returns 1, and white returns 7 rather than
            ' 255.
            If diff < minDiff Then
                minDiff = diff
                bestAci = i
            End If
        Next
        ' A distance of 0 cannot be improved on, but the loop still checks all 255 entries before
        ' returning.
        Return bestAci
    End Function
    ''' <summary>
    ''' Builds the RGB table for ACI indices 1 to 255, each value a three-element list in R, G, B
    ''' order that GetACIfromRGB reads at positions 0, 1 and 2; a new dictionary is returned on each
    ''' call, so changes made by a caller do not carry over.
    ''' </summary>
    Function ACItoRGBLookup() As Dictionary(Of Short, List(Of Short))
        ' Dictionary.Add throws ArgumentException on a duplicate key, so each index can appear
        ' only once in the list below.
        Dim acDict As New Dictionary(Of Short, List(Of Short))
        ' Several triples repeat under different indices, which is why the tie rule in
        ' GetACIfromRGB decides the result for those colours.
        acDict.Add(1, New List(Of Short) From {255, 0, 0})
        acDict.Add(2, New List(Of Short) From {255, 255, 0})
        acDict.Add(3, New List(Of Short) From {0, 255, 0})
        acDict.Add(4, New List(Of Short) From {0, 255, 255})
        acDict.Add(5, New List(Of Short) From {0, 0, 255})
        acDict.Add(6, New List(Of Short) From {255, 0, 255})
        acDict.Add(7, New List(Of Short) From {255, 255, 255})
        acDict.Add(8, New List(Of Short) From {128, 128, 128})
        acDict.Add(9, New List(Of Short) From {192, 192, 192})
        ' Same RGB as index 1, so an exact red match returns 1, not 10.
        acDict.Add(10, New List(Of Short) From {255, 0, 0})
        acDict.Add(11, New List(Of Short) From {255, 127, 127})
        acDict.Add(12, New List(Of Short) From {204, 0, 0})
        acDict.Add(13, New List(Of Short) From {204, 102, 102})
        acDict.Add(14, New List(Of Short) From {153, 0, 0})
        acDict.Add(15, New List(Of Short) From {153, 76, 76})
        acDict.Add(16, New List(Of Short) From {127, 0, 0})
        acDict.Add(17, New List(Of Short) From {127, 63, 63})
        acDict.Add(18, New List(Of Short) From {76, 0, 0})
        acDict.Add(19, New List(Of Short) From {76, 38, 38})
        acDict.Add(20, New List(Of Short) From {255, 63, 0})
        acDict.Add(21, New List(Of Short) From {255, 159, 127})
        acDict.Add(22, New List(Of Short) From {204, 51, 0})
        acDict.Add(23, New List(Of Short) From {204, 127, 102})
        acDict.Add(24, New List(Of Short) From {153, 38, 0})
        acDict.Add(25, New List(Of Short) From {153, 95, 76})
        acDict.Add(26, New List(Of Short) From {127, 31, 0})
        acDict.Add(27, New List(Of Short) From {127, 79, 63})
        acDict.Add(28, New List(Of Short) From {76, 19, 0})
        acDict.Add(29, New List(Of Short) From {76, 47, 38})
        acDict.Add(30, New List(Of Short) From {255, 127, 0})
        acDict.Add(31, New List(Of Short) From {255, 191, 127})
        acDict.Add(32, New List(Of Short) From {204, 102, 0})
        acDict.Add(33, New List(Of Short) From {204, 153, 102})
        acDict.Add(34, New List(Of Short) From {153, 76, 0})
        acDict.Add(35, New List(Of Short) From {153, 114, 76})
        acDict.Add(36, New List(Of Short) From {127, 63, 0})
        acDict.Add(37, New List(Of Short) From {127, 95, 63})
        acDict.Add(38, New List(Of Short) From {76, 38, 0})
        acDict.Add(39, New List(Of Short) From {76, 57, 38})
        acDict.Add(40, New List(Of Short) From {255, 191, 0})
        acDict.Add(41, New List(Of Short) From {255, 223, 127})
        acDict.Add(42, New List(Of Short) From {204, 153, 0})
        acDict.Add(43, New List(Of Short) From {204, 178, 102})
        acDict.Add(44, New List(Of Short) From {153, 114, 0})
        acDict.Add(45, New List(Of Short) From {153, 133, 76})
        acDict.Add(46, New List(Of Short) From {127, 95, 0})
        acDict.Add(47, New List(Of Short) From {127, 111, 63})
        acDict.Add(48, New List(Of Short) From {76, 57, 0})
        acDict.Add(49, New List(Of Short) From {76, 66, 38})
        ' Same RGB as index 2, so an exact match returns 2.
        acDict.Add(50, New List(Of Short) From {255, 255, 0})
        acDict.Add(51, New List(Of Short) From {255, 255, 127})
        acDict.Add(52, New List(Of Short) From {204, 204, 0})
        acDict.Add(53, New List(Of Short) From {204, 204, 102})
        acDict.Add(54, New List(Of Short) From {153, 153, 0})
        acDict.Add(55, New List(Of Short) From {153, 153, 76})
        acDict.Add(56, New List(Of Short) From {127, 127, 0})
        acDict.Add(57, New List(Of Short) From {127, 127, 63})
        acDict.Add(58, New List(Of Short) From {76, 76, 0})
        acDict.Add(59, New List(Of Short) From {76, 76, 38})
        acDict.Add(60, New List(Of Short) From {191, 255, 0})
        acDict.Add(61, New List(Of Short) From {223, 255, 127})
        acDict.Add(62, New List(Of Short) From {153, 204, 0})
        acDict.Add(63, New List(Of Short) From {178, 204, 102})
        acDict.Add(64, New List(Of Short) From {114, 153, 0})
        acDict.Add(65, New List(Of Short) From {133, 153, 76})
        acDict.Add(66, New List(Of Short) From {95, 127, 0})
        acDict.Add(67, New List(Of Short) From {111, 127, 63})
        acDict.Add(68, New List(Of Short) From {57, 76, 0})
        acDict.Add(69, New List(Of Short) From {66, 76, 38})
        acDict.Add(70, New List(Of Short) From {127, 255, 0})
        acDict.Add(71, New List(Of Short) From {191, 255, 127})
        acDict.Add(72, New List(Of Short) From {102, 204, 0})
        acDict.Add(73, New List(Of Short) From {153, 204, 102})
        acDict.Add(74, New List(Of Short) From {76, 153, 0})
        acDict.Add(75, New List(Of Short) From {114, 153, 76})
        acDict.Add(76, New List(Of Short) From {63, 127, 0})
        acDict.Add(77, New List(Of Short) From {95, 127, 63})
        acDict.Add(78, New List(Of Short) From {38, 76, 0})
        acDict.Add(79, New List(Of Short) From {57, 76, 38})
        acDict.Add(80, New List(Of Short) From {63, 255, 0})
        acDict.Add(81, New List(Of Short) From {159, 255, 127})
        acDict.Add(82, New List(Of Short) From {51, 204, 0})
        acDict.Add(83, New List(Of Short) From {127, 204, 102})
        acDict.Add(84, New List(Of Short) From {38, 153, 0})
        acDict.Add(85, New List(Of Short) From {95, 153, 76})
        acDict.Add(86, New List(Of Short) From {31, 127, 0})
        acDict.Add(87, New List(Of Short) From {79, 127, 63})
        acDict.Add(88, New List(Of Short) From {19, 76, 0})
        acDict.Add(89, New List(Of Short) From {47, 76, 38})
        ' Same RGB as index 3, so an exact match returns 3.
        acDict.Add(90, New List(Of Short) From {0, 255, 0})
        acDict.Add(91, New List(Of Short) From {127, 255, 127})
        acDict.Add(92, New List(Of Short) From {0, 204, 0})
        acDict.Add(93, New List(Of Short) From {102, 204, 102})
        acDict.Add(94, New List(Of Short) From {0, 153, 0})
        acDict.Add(95, New List(Of Short) From {76, 153, 76})
        acDict.Add(96, New List(Of Short) From {0, 127, 0})
        acDict.Add(97, New List(Of Short) From {63, 127, 63})
        acDict.Add(98, New List(Of Short) From {0, 76, 0})
        acDict.Add(99, New List(Of Short) From {38, 76, 38})
        acDict.Add(100, New List(Of Short) From {0, 255, 63})
        acDict.Add(101, New List(Of Short) From {127, 255, 159})
        acDict.Add(102, New List(Of Short) From {0, 204, 51})
        acDict.Add(103, New List(Of Short) From {102, 204, 127})
        acDict.Add(104, New List(Of Short) From {0, 153, 38})
        acDict.Add(105, New List(Of Short) From {76, 153, 95})
        acDict.Add(106, New List(Of Short) From {0, 127, 31})
        acDict.Add(107, New List(Of Short) From {63, 127, 79})
        acDict.Add(108, New List(Of Short) From {0, 76, 19})
        acDict.Add(109, New List(Of Short) From {38, 76, 47})
        acDict.Add(110, New List(Of Short) From {0, 255, 127})
        acDict.Add(111, New List(Of Short) From {127, 255, 191})
        acDict.Add(112, New List(Of Short) From {0, 204, 102})
        acDict.Add(113, New List(Of Short) From {102, 204, 153})
        acDict.Add(114, New List(Of Short) From {0, 153, 76})
        acDict.Add(115, New List(Of Short) From {76, 153, 114})
        acDict.Add(116, New List(Of Short) From {0, 127, 63})
        acDict.Add(117, New List(Of Short) From {63, 127, 95})
        acDict.Add(118, New List(Of Short) From {0, 76, 38})
        acDict.Add(119, New List(Of Short) From {38, 76, 57})
        acDict.Add(120, New List(Of Short) From {0, 255, 191})
        acDict.Add(121, New List(Of Short) From {127, 255, 223})
        acDict.Add(122, New List(Of Short) From {0, 204, 153})
        acDict.Add(123, New List(Of Short) From {102, 204, 178})
        acDict.Add(124, New List(Of Short) From {0, 153, 114})
        acDict.Add(125, New List(Of Short) From {76, 153, 133})
        acDict.Add(126, New List(Of Short) From {0, 127, 95})
        acDict.Add(127, New List(Of Short) From {63, 127, 111})
        acDict.Add(128, New List(Of Short) From {0, 76, 57})
        acDict.Add(129, New List(Of Short) From {38, 76, 66})
        ' Same RGB as index 4, so an exact match returns 4.
        acDict.Add(130, New List(Of Short) From {0, 255, 255})
        acDict.Add(131, New List(Of Short) From {127, 255, 255})
        acDict.Add(132, New List(Of Short) From {0, 204, 204})
        acDict.Add(133, New List(Of Short) From {102, 204, 204})
        acDict.Add(134, New List(Of Short) From {0, 153, 153})
        acDict.Add(135, New List(Of Short) From {76, 153, 153})
        acDict.Add(136, New List(Of Short) From {0, 127, 127})
        acDict.Add(137, New List(Of Short) From {63, 127, 127})
        acDict.Add(138, New List(Of Short) From {0, 76, 76})
        acDict.Add(139, New List(Of Short) From {38, 76, 76})
        acDict.Add(140, New List(Of Short) From {0, 191, 255})
        acDict.Add(141, New List(Of Short) From {127, 223, 255})
        acDict.Add(142, New List(Of Short) From {0, 153, 204})
        acDict.Add(143, New List(Of Short) From {102, 178, 204})
        acDict.Add(144, New List(Of Short) From {0, 114, 153})
        acDict.Add(145, New List(Of Short) From {76, 133, 153})
        acDict.Add(146, New List(Of Short) From {0, 95, 127})
        acDict.Add(147, New List(Of Short) From {63, 111, 127})
        acDict.Add(148, New List(Of Short) From {0, 57, 76})
        acDict.Add(149, New List(Of Short) From {38, 66, 76})
        acDict.Add(150, New List(Of Short) From {0, 127, 255})
        acDict.Add(151, New List(Of Short) From {127, 191, 255})
        acDict.Add(152, New List(Of Short) From {0, 102, 204})
        acDict.Add(153, New List(Of Short) From {102, 153, 204})
        acDict.Add(154, New List(Of Short) From {0, 76, 153})
        acDict.Add(155, New List(Of Short) From {76, 114, 153})
        acDict.Add(156, New List(Of Short) From {0, 63, 127})
        acDict.Add(157, New List(Of Short) From {63, 95, 127})
        acDict.Add(158, New List(Of Short) From {0, 38, 76})
        acDict.Add(159, New List(Of Short) From {38, 57, 76})
        acDict.Add(160, New List(Of Short) From {0, 63, 255})
        acDict.Add(161, New List(Of Short) From {127, 159, 255})
        acDict.Add(162, New List(Of Short) From {0, 51, 204})
        acDict.Add(163, New List(Of Short) From {102, 127, 204})
        acDict.Add(164, New List(Of Short) From {0, 38, 153})
        acDict.Add(165, New List(Of Short) From {76, 95, 153})
        acDict.Add(166, New List(Of Short) From {0, 31, 127})
        acDict.Add(167, New List(Of Short) From {63, 79, 127})
        acDict.Add(168, New List(Of Short) From {0, 19, 76})
        acDict.Add(169, New List(Of Short) From {38, 47, 76})
        ' Same RGB as index 5, so an exact match returns 5.
        acDict.Add(170, New List(Of Short) From {0, 0, 255})
        acDict.Add(171, New List(Of Short) From {127, 127, 255})
        acDict.Add(172, New List(Of Short) From {0, 0, 204})
        acDict.Add(173, New List(Of Short) From {102, 102, 204})
        acDict.Add(174, New List(Of Short) From {0, 0, 153})
        acDict.Add(175, New List(Of Short) From {76, 76, 153})
        acDict.Add(176, New List(Of Short) From {0, 0, 127})
        acDict.Add(177, New List(Of Short) From {63, 63, 127})
        acDict.Add(178, New List(Of Short) From {0, 0, 76})
        acDict.Add(179, New List(Of Short) From {38, 38, 76})
        acDict.Add(180, New List(Of Short) From {63, 0, 255})
        acDict.Add(181, New List(Of Short) From {159, 127, 255})
        acDict.Add(182, New List(Of Short) From {51, 0, 204})
        acDict.Add(183, New List(Of Short) From {127, 102, 204})
        acDict.Add(184, New List(Of Short) From {38, 0, 153})
        acDict.Add(185, New List(Of Short) From {95, 76, 153})
        acDict.Add(186, New List(Of Short) From {31, 0, 127})
        acDict.Add(187, New List(Of Short) From {79, 63, 127})
        acDict.Add(188, New List(Of Short) From {19, 0, 76})
        acDict.Add(189, New List(Of Short) From {47, 38, 76})
        acDict.Add(190, New List(Of Short) From {127, 0, 255})
        acDict.Add(191, New List(Of Short) From {191, 127, 255})
        acDict.Add(192, New List(Of Short) From {102, 0, 204})
        acDict.Add(193, New List(Of Short) From {153, 102, 204})
        acDict.Add(194, New List(Of Short) From {76, 0, 153})
        acDict.Add(195, New List(Of Short) From {114, 76, 153})
        acDict.Add(196, New List(Of Short) From {63, 0, 127})
        acDict.Add(197, New List(Of Short) From {95, 63, 127})
        acDict.Add(198, New List(Of Short) From {38, 0, 76})
        acDict.Add(199, New List(Of Short) From {57, 38, 76})
        acDict.Add(200, New List(Of Short) From {191, 0, 255})
        acDict.Add(201, New List(Of Short) From {223, 127, 255})
        acDict.Add(202, New List(Of Short) From {153, 0, 204})
        acDict.Add(203, New List(Of Short) From {178, 102, 204})
        acDict.Add(204, New List(Of Short) From {114, 0, 153})
        acDict.Add(205, New List(Of Short) From {133, 76, 153})
        acDict.Add(206, New List(Of Short) From {95, 0, 127})
        acDict.Add(207, New List(Of Short) From {111, 63, 127})
        acDict.Add(208, New List(Of Short) From {57, 0, 76})
        acDict.Add(209, New List(Of Short) From {66, 38, 76})
        ' Same RGB as index 6, so an exact match returns 6.
        acDict.Add(210, New List(Of Short) From {255, 0, 255})
        acDict.Add(211, New List(Of Short) From {255, 127, 255})
        acDict.Add(212, New List(Of Short) From {204, 0, 204})
        acDict.Add(213, New List(Of Short) From {204, 102, 204})
        acDict.Add(214, New List(Of Short) From {153, 0, 153})
        acDict.Add(215, New List(Of Short) From {153, 76, 153})
        acDict.Add(216, New List(Of Short) From {127, 0, 127})
        acDict.Add(217, New List(Of Short) From {127, 63, 127})
        acDict.Add(218, New List(Of Short) From {76, 0, 76})
        acDict.Add(219, New List(Of Short) From {76, 38, 76})
        acDict.Add(220, New List(Of Short) From {255, 0, 191})
        acDict.Add(221, New List(Of Short) From {255, 127, 223})
        acDict.Add(222, New List(Of Short) From {204, 0, 153})
        acDict.Add(223, New List(Of Short) From {204, 102, 178})
        acDict.Add(224, New List(Of Short) From {153, 0, 114})
        acDict.Add(225, New List(Of Short) From {153, 76, 133})
        acDict.Add(226, New List(Of Short) From {127, 0, 95})
        acDict.Add(227, New List(Of Short) From {127, 63, 111})
        acDict.Add(228, New List(Of Short) From {76, 0, 57})
        acDict.Add(229, New List(Of Short) From {76, 38, 66})
        acDict.Add(230, New List(Of Short) From {255, 0, 127})
        acDict.Add(231, New List(Of Short) From {255, 127, 191})
        acDict.Add(232, New List(Of Short) From {204, 0, 102})
        acDict.Add(233, New List(Of Short) From {204, 102, 153})
        acDict.Add(234, New List(Of Short) From {153, 0, 76})
        acDict.Add(235, New List(Of Short) From {153, 76, 114})
        acDict.Add(236, New List(Of Short) From {127, 0, 63})
        acDict.Add(237, New List(Of Short) From {127, 63, 95})
        acDict.Add(238, New List(Of Short) From {76, 0, 38})
        acDict.Add(239, New List(Of Short) From {76, 38, 57})
        acDict.Add(240, New List(Of Short) From {255, 0, 63})
        acDict.Add(241, New List(Of Short) From {255, 127, 159})
        acDict.Add(242, New List(Of Short) From {204, 0, 51})
        acDict.Add(243, New List(Of Short) From {204, 102, 127})
        acDict.Add(244, New List(Of Short) From {153, 0, 38})
        acDict.Add(245, New List(Of Short) From {153, 76, 95})
        acDict.Add(246, New List(Of Short) From {127, 0, 31})
        acDict.Add(247, New List(Of Short) From {127, 63, 79})
        acDict.Add(248, New List(Of Short) From {76, 0, 19})
        acDict.Add(249, New List(Of Short) From {76, 38, 47})
        ' Indices 250 to 255 have equal R, G and B values, so they are the only entries from this
        ' point that a neutral grey can match exactly.
        acDict.Add(250, New List(Of Short) From {51, 51, 51})
        acDict.Add(251, New List(Of Short) From {91, 91, 91})
        acDict.Add(252, New List(Of Short) From {132, 132, 132})
        acDict.Add(253, New List(Of Short) From {173, 173, 173})
        acDict.Add(254, New List(Of Short) From {214, 214, 214})
        ' Same RGB as index 7, so white resolves to 7 and this entry is never returned.
        acDict.Add(255, New List(Of Short) From {255, 255, 255})

        ' The returned dictionary holds exactly the keys 1 through 255, which is the range the
        ' loop in GetACIfromRGB indexes.
        Return acDict
    End Function
End Module
