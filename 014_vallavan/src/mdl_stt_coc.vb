' Draws a pile coordinate table into the active drawing's current space and reads pile cap data
' from a curve's extended data. Each drawing helper opens its own transaction, appends one entity
' and commits, so every call is a separate database change. The title and row routines place four
' centred text cells at fixed horizontal offsets scaled by SYS_Scale, vertically centred in a row
' of height SYS_Row_Heigth below the given Y. The class parses numeric xdata fields from a curve
' and passes them to a Mong_Coc, calling KL_MC on it before returning it.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Geometry

Module mdl_stt_coc
    Public Sub AddLine_stt_coc(ByVal X1 As Double, ByVal Y1 As Double, ByVal X2 As Double, ByVal Y2 As Double, ByVal layer As String)
        ' Get the current document and database
        Dim acDoc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database

        ' Start a transaction
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()

            ' Create a new line object
            Dim acLine As Line = New Line(New Point3d(X1, Y1, 0), New Point3d(X2, Y2, 0))

            ' An empty layer string leaves the Layer property untouched; a non-empty name is
            ' assigned as given.
            If layer <> "" Then
                acLine.Layer = layer
            End If

            ' Add the line object to the current space
            Dim acBlkTblRec As BlockTableRecord
            ' CurrentSpaceId is whichever space is active, so the line lands in model or paper
            ' space accordingly; it is opened for write because AppendEntity changes it.
            acBlkTblRec = acTrans.GetObject(acCurDb.CurrentSpaceId, OpenMode.ForWrite)
            acBlkTblRec.AppendEntity(acLine)
            ' Registers the new entity with the transaction so the commit below stores it along
            ' with the append.
            acTrans.AddNewlyCreatedDBObject(acLine, True)

            ' Save the new object to the database
            acTrans.Commit()

        End Using

    End Sub

    Public Sub AddMText_stt_coc(ByVal X1 As Double, ByVal Y1 As Double, ByVal content As String, ByVal heigth As Double, ByVal layer As String)
        ' Get the current document and database
        Dim acDoc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database

        ' Start a transaction
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()

            ' Despite the method name, this is single-line DBText, not MText.
            Dim mTextObj As DBText = New DBText()

            mTextObj.TextString = content
            mTextObj.Height = heigth
            If layer <> "" Then
                mTextObj.Layer = layer
            End If

            ' Set text middle point
            mTextObj.HorizontalMode = TextHorizontalMode.TextMid
            mTextObj.VerticalMode = TextVerticalMode.TextVerticalMid
            ' With non-default horizontal and vertical modes, AutoCAD places text by
            ' AlignmentPoint, so (X1, Y1) becomes the text's centre.
            mTextObj.AlignmentPoint = New Point3d(X1, Y1, 0)

            ' Add the new object to the current space
            Dim acBlkTblRec As BlockTableRecord
            acBlkTblRec = acTrans.GetObject(acCurDb.CurrentSpaceId, OpenMode.ForWrite)
            acBlkTblRec.AppendEntity(mTextObj)
            acTrans.AddNewlyCreatedDBObject(mTextObj, True)

            ' Commit the transaction
            acTrans.Commit()

        End Using
    End Sub

    Public Sub AddLText_stt_coc(ByVal X1 As Double, ByVal Y1 As Double, ByVal content As String, ByVal heigth As Double, ByVal layer As String)
        ' Get the current document and database
        Dim acDoc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database

        ' Start a transaction
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()

            Dim mTextObj As DBText = New DBText()

            mTextObj.TextString = content
            mTextObj.Height = heigth
            If layer <> "" Then
                mTextObj.Layer = layer
            End If

            ' With default modes the Position is the left baseline start, so this text is
            ' left-aligned at (X1, Y1).
            mTextObj.Position = New Point3d(X1, Y1, 0)

            ' Add the new object to the current space
            Dim acBlkTblRec As BlockTableRecord
            acBlkTblRec = acTrans.GetObject(acCurDb.CurrentSpaceId, OpenMode.ForWrite)
            acBlkTblRec.AppendEntity(mTextObj)
            acTrans.AddNewlyCreatedDBObject(mTextObj, True)

            ' Commit the transaction
            acTrans.Commit()

        End Using

    End Sub

    Public Sub AddTitle_stt_coc(ByVal X As Double, ByVal Y As Double)
        ' Example: with SYS_Scale 2 and SYS_Row_Heigth 8, cells centre at X+10, X+40, X+80, X+120
        ' and at Y-8; text height is not scaled.
        AddMText_stt_coc(X + 5 * SYS_Scale, Y - SYS_Row_Heigth / 2 * SYS_Scale, "STT", SYS_Text_Heigth, SYS_Text_Layer)
        AddMText_stt_coc(X + 20 * SYS_Scale, Y - SYS_Row_Heigth / 2 * SYS_Scale, "Tên cọc", SYS_Text_Heigth, SYS_Text_Layer)
        AddMText_stt_coc(X + 40 * SYS_Scale, Y - SYS_Row_Heigth / 2 * SYS_Scale, "X (m)", SYS_Text_Heigth, SYS_Text_Layer)
        AddMText_stt_coc(X + 60 * SYS_Scale, Y - SYS_Row_Heigth / 2 * SYS_Scale, "Y (m)", SYS_Text_Heigth, SYS_Text_Layer)
    End Sub
    ''' <summary>
    ''' Uses the title's column offsets so values sit under their headers; the strings are drawn
    ''' exactly as passed.
    ''' </summary>
    Public Sub AddRow_stt_coc(ByVal X As Double, ByVal Y As Double, ByVal stt As String, ByVal tenCoc As String, ByVal Xm As String, ByVal Ym As String)
        AddMText_stt_coc(X + 5 * SYS_Scale, Y - SYS_Row_Heigth / 2 * SYS_Scale, stt, SYS_Text_Heigth, SYS_Text_Layer)
        AddMText_stt_coc(X + 20 * SYS_Scale, Y - SYS_Row_Heigth / 2 * SYS_Scale, tenCoc, SYS_Text_Heigth, SYS_Text_Layer)
        AddMText_stt_coc(X + 40 * SYS_Scale, Y - SYS_Row_Heigth / 2 * SYS_Scale, Xm, SYS_Text_Heigth, SYS_Text_Layer)
        AddMText_stt_coc(X + 60 * SYS_Scale, Y - SYS_Row_Heigth / 2 * SYS_Scale, Ym, SYS_Text_Heigth, SYS_Text_Layer)
    End Sub

End Module
Public Class cls_mong_coc_infor
    Public CVS As New DBObjectCollection
    Public Curve As Curve
    ''' <summary>
    ''' Passed to Mong_Coc as its count argument.
    ''' </summary>
    Public Count As Integer = 1
    ''' <summary>
    ''' Filled from xdata positions 1 to 9; they stay 0 when the curve has no matching xdata.
    ''' </summary>
    Public Lx, Ly, Hm, Vx, Vy, Xcot, Ycot, Hcot, Tong_Thep As Double

    Public Sub New(ByVal cv As Curve)
        Curve = cv
        'láy dữ liệu từ xdata của cọc 
        Dim rb As ResultBuffer = cv.GetXDataForApplication(mdl_mong_coc.APP_XDATA_MONG_COC)
        If Not (rb Is Nothing) Then
            Dim xdata As TypedValue() = rb.AsArray()
            ' Requires at least ten entries because the values start at index 1; a failed TryParse
            ' writes 0 into the field.
            If xdata.Length > 9 Then
                Double.TryParse(xdata(1).Value.ToString, Lx)
                Double.TryParse(xdata(2).Value.ToString, Ly)
                Double.TryParse(xdata(3).Value.ToString, Hm)
                Double.TryParse(xdata(4).Value.ToString, Vx)
                Double.TryParse(xdata(5).Value.ToString, Vy)

                Double.TryParse(xdata(6).Value.ToString, Xcot)
                Double.TryParse(xdata(7).Value.ToString, Ycot)
                Double.TryParse(xdata(8).Value.ToString, Hcot)
                Double.TryParse(xdata(9).Value.ToString, Tong_Thep)
                'lay toa do dinh
            End If
            Dim CDS As Point3dCollection = Coords.Coordinates(cv)
            ' Only when the curve yields more than nine points, Lx is replaced by the distance
            ' between the first two, overriding the xdata value.
            If CDS.Count > 9 Then
                Lx = CDS(0).DistanceTo(CDS(1))
            End If
        End If
    End Sub

    Public Function ToMong_Coc() As mdl_class_CauKien.Mong_Coc
        ' Argument order puts Hcot before Xcot and Ycot, unlike the xdata order; Vx and Vy are not
        ' passed.
        Dim mc As mdl_class_CauKien.Mong_Coc = New mdl_class_CauKien.Mong_Coc("MC", Count, 0, 0, Lx, Ly, Hm, Hcot, Xcot, Ycot, Tong_Thep)
        mc.KL_MC()
        Return mc
    End Function
End Class
