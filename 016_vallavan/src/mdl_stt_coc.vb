' Holds the numbering settings shared between the panel and the drawing command. It also provides
' helpers that draw lines and single-line text and lay out a four-column table of index, pile
' name, X and Y. Every helper opens its own transaction and commits it, so each line or label is a
' separate commit. The line helper draws in the current space and does not lock the document. The
' text helpers take a document lock and always write to model space on the layer returned by
' LA_TEXT(). Title and row cells use the same column offsets, so values line up under their
' headers.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Application = Autodesk.AutoCAD.ApplicationServices.Core.Application

Module mdl_stt_coc
    ''' <summary>
    ''' One instance for the whole session, filled by the panel just before it queues the numbering
    ''' command.
    ''' </summary>
    Public sys_STT_COC As New Danh_STT_coc_info.sys_Danh_STT_Coc_info()
    ''' <summary>
    ''' No document lock is taken here, so the caller must already be inside a command or hold a
    ''' lock.
    ''' </summary>
    Sub AddLine_stt_coc(X1 As Double, Y1 As Double, X2 As Double, Y2 As Double, layer As String)
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database

        Using AcTrans As Transaction = db.TransactionManager.StartTransaction()
            Dim acLine As Line = New Line(New Point3d(X1, Y1, 0), New Point3d(X2, Y2, 0))
            ' An empty name leaves the new line's layer as it was created.
            If layer <> "" Then
                acLine.Layer = layer
            End If
            Dim acBlkTblRec As BlockTableRecord
            ' CurrentSpaceId is model or paper space, whichever is active, whereas the text
            ' helpers always use model space.
            acBlkTblRec = CType(AcTrans.GetObject(db.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
            acBlkTblRec.AppendEntity(acLine)
            AcTrans.AddNewlyCreatedDBObject(acLine, True)
            AcTrans.Commit()
        End Using
    End Sub
    Sub AddMText_stt_coc(X1 As Double, Y1 As Double, content As String, heigth As Double, layer As String)
        ' Failures are caught and written to the command line, so one bad cell does not stop
        ' AddRow or AddTitle from placing the cells after it.
        Try
            Using lock = EDs.DOC.LockDocument()
                Dim doc As Document = Application.DocumentManager.MdiActiveDocument
                Dim db As Database = doc.Database

                Using tr As Transaction = db.TransactionManager.StartTransaction()
                    Dim bt As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
                    Dim btr As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                    Dim acTxtStyleTbl As TextStyleTable
                    acTxtStyleTbl = tr.GetObject(db.TextStyleTableId, OpenMode.ForRead)
                    Dim dBtext As New DBText
                    dBtext.SetDatabaseDefaults()
                    ' The style is looked up by name. If SYS_TEXTSTYLE_SXC is missing from the
                    ' table, the lookup throws and the catch below reports it.
                    SET_TEXT_STYLE(dBtext, acTxtStyleTbl(SYS_TEXTSTYLE_SXC))
                    dBtext.Height = heigth
                    dBtext.TextString = content
                    dBtext.Layer = LA_TEXT()
                    ' Characters are drawn at 75 percent of normal width, so table cells stay
                    ' narrow.
                    dBtext.WidthFactor = 0.75
                    btr.AppendEntity(dBtext)
                    tr.AddNewlyCreatedDBObject(dBtext, True)
                    ' With centre and middle justification, AlignmentPoint positions the text, so
                    ' the label is centred both ways on (X1, Y1).
                    dBtext.HorizontalMode = TextHorizontalMode.TextCenter
                    dBtext.VerticalMode = TextVerticalMode.TextVerticalMid
                    dBtext.AlignmentPoint = New Point3d(X1, Y1, 0)
                    tr.Commit()
                End Using
            End Using

        Catch ex As Exception
            EDs.WriteLine("Add Text: " & ex.Message, "")
        End Try
    End Sub
    ''' <summary>
    ''' Same steps as AddMText_stt_coc, but it keeps the default left justification. Position is
    ''' then the start of the baseline, so the text runs rightward from (X1, Y1).
    ''' </summary>
    Sub AddLText_stt_coc(X1 As Double, Y1 As Double, content As String, heigth As Double, layer As String)
        Try
            Using lock = EDs.DOC.LockDocument()
                Dim doc As Document = Application.DocumentManager.MdiActiveDocument
                Dim db As Database = doc.Database

                Using tr As Transaction = db.TransactionManager.StartTransaction()
                    Dim bt As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
                    Dim btr As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                    Dim acTxtStyleTbl As TextStyleTable
                    acTxtStyleTbl = tr.GetObject(db.TextStyleTableId, OpenMode.ForRead)
                    Dim dBtext As New DBText
                    dBtext.SetDatabaseDefaults()
                    SET_TEXT_STYLE(dBtext, acTxtStyleTbl(SYS_TEXTSTYLE_SXC))
                    dBtext.Height = heigth
                    dBtext.TextString = content
                    dBtext.Layer = LA_TEXT()
                    dBtext.WidthFactor = 0.75
                    btr.AppendEntity(dBtext)
                    tr.AddNewlyCreatedDBObject(dBtext, True)
                    dBtext.Position = New Point3d(X1, Y1, 0)
                    tr.Commit()
                End Using
            End Using

        Catch ex As Exception
            EDs.WriteLine("Add Text: " & ex.Message, "")
        End Try
    End Sub
    Sub AddTitle_stt_coc(X As Double, Y As Double)
        ' Every cell's vertical centre is half a row height below Y, scaled. Columns sit at 5, 20,
        ' 40 and 60 times SYS_Scale; with a scale of 100 that gives X+500, X+2000, X+4000 and
        ' X+6000.
        AddMText_stt_coc(X + 5 * SYS_Scale, Y - SYS_Row_Heigth / 2 * SYS_Scale, "STT", SYS_Text_Heigth, SYS_Text_Layer)
        AddMText_stt_coc(X + 20 * SYS_Scale, Y - SYS_Row_Heigth / 2 * SYS_Scale, "Tên cọc", SYS_Text_Heigth, SYS_Text_Layer)
        AddMText_stt_coc(X + 40 * SYS_Scale, Y - SYS_Row_Heigth / 2 * SYS_Scale, "X (mm)", SYS_Text_Heigth, SYS_Text_Layer)
        AddMText_stt_coc(X + 60 * SYS_Scale, Y - SYS_Row_Heigth / 2 * SYS_Scale, "Y (mm)", SYS_Text_Heigth, SYS_Text_Layer)
    End Sub
    ''' <summary>
    ''' X and Y coordinates arrive as text, so any rounding or formatting is done by the caller
    ''' before they reach the table.
    ''' </summary>
    Sub AddRow_stt_coc(X As Double, Y As Double, stt As String, tenCoc As String, Xm As String, Ym As String)
        AddMText_stt_coc(X + 5 * SYS_Scale, Y - SYS_Row_Heigth / 2 * SYS_Scale, stt, SYS_Text_Heigth, SYS_Text_Layer)
        AddMText_stt_coc(X + 20 * SYS_Scale, Y - SYS_Row_Heigth / 2 * SYS_Scale, tenCoc, SYS_Text_Heigth, SYS_Text_Layer)
        AddMText_stt_coc(X + 40 * SYS_Scale, Y - SYS_Row_Heigth / 2 * SYS_Scale, Xm, SYS_Text_Heigth, SYS_Text_Layer)
        AddMText_stt_coc(X + 60 * SYS_Scale, Y - SYS_Row_Heigth / 2 * SYS_Scale, Ym, SYS_Text_Heigth, SYS_Text_Layer)
    End Sub
End Module
