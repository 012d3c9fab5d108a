Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Namespace Ve_Cot
''' <summary>
''' Frame-block helpers that Ve_Cot's mdl2 imports (vallavan.Ve_Cot.mdlAddFrameBlocks) and
''' Draw_Column_Type3s calls.
''' </summary>
Module mdlAddFrameBlocks
    ''' <summary>
    ''' Height suffix of the FRAME_BLOCK_2_/21_/3_/31_ template blocks: the frame heights 2500, 2700,
    ''' 2900 and 3100 have their own block, 3600 uses the 3100 one, any other height none.
    ''' </summary>
    Public Function Get_SYS_Frame_Cy() As String
        Select Case SYS_Frame_Cy
            Case 2500, 2700, 2900, 3100
                Return CStr(SYS_Frame_Cy)
            Case 3600
                Return "3100"
        End Select
        Return ""
    End Function

    ''' <summary>
    ''' The title block of the combined elevation sheet: the template block BlockName inserted at
    ''' (X, Y) on the text layer and exploded, as Add_Frame_Block_1 does with FRAME_BLOCK_1.
    ''' </summary>
    Public Sub Add_Frame_Block_1_New(X As Decimal, Y As Decimal, BlockName As String)
        Dim acCurDb As Database = Application.DocumentManager.MdiActiveDocument.Database
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Dim acBlkTbl As BlockTable = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)
            Dim acBlkTblRec As BlockTableRecord = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            Dim acBkRf As New BlockReference(New Point3d(X, Y, 0), acBlkTbl.Item(BlockName)) With {.Layer = LA_TEXT()}
            acBlkTblRec.AppendEntity(acBkRf)
            acTrans.AddNewlyCreatedDBObject(acBkRf, True)
            ExplodeAndSetTextHeight(acBkRf, acTrans, acBlkTblRec)
            acBkRf.Erase()
            acTrans.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' The story frame of one story group of the combined sheet: the top group of the sheet
    ''' (Tang_Cuoi) takes block 3, the others block 2, as in the ordinary elevation.
    ''' </summary>
    Public Sub Add_Frame_Block_2_New(X As Decimal, Y As Decimal, Tang_Cuoi As Boolean, Col_ID As Integer, Story_ID As Integer)
        If Tang_Cuoi Then
            Add_Frame_Block_3(X, Y)
        Else
            Add_Frame_Block_2(X, Y)
        End If
    End Sub
End Module
End Namespace
