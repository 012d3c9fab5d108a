Imports Autodesk.AutoCAD.DatabaseServices

Namespace Mat_Bang_Dam
Module MBSyncs
    ''' <summary>
    ''' "Cập nhật" of the strip-footing panel (TaoMBWPF): writes the edited footing into every
    ''' selected footing dimension, removes their outlines (the lower ones through
    ''' MBSyncs1.RMC_Update1, which re-extends the neighbours) and draws them again.
    ''' </summary>
    Public Sub MCRSync(mong As MongBang)
        Dim IDS = MyCommands._TaoMBWPF.SelectedSet
        If IDS.Count = 0 Then Return
        Using EDs.DOC.LockDocument
            Using tr As Transaction = Curs.Start(Nothing)
                For Each id In IDS
                    Dim rd = TryCast(tr.GetObject(id, OpenMode.ForWrite, True, True), RotatedDimension)
                    If rd Is Nothing OrElse rd.IsErased Then Continue For
                    mong.SaveTo(rd)
                    rd.DimensionText = mong.GetTXT
                Next
                tr.Commit()
            End Using
            MBSyncs1.RMC_Update1(IDS)
            Using tr As Transaction = Curs.Start(Nothing)
                For Each id In Curs.Editor.SelectAll(0, "*LINE,ARC", -3, 1001, MongBang.XMIA)
                    Dim cv = TryCast(tr.GetObject(id, OpenMode.ForWrite), Curve)
                    If cv IsNot Nothing AndAlso IDS.Contains(Xdatas.IDNth(cv, 1, "")) Then cv.Erase(True)
                Next
                tr.Commit()
            End Using
            MBApply.MB_apply(IDS.ToCollection, False)
            MBApply1.MB_apply1(IDS.ToCollection, False)
        End Using
    End Sub
End Module
End Namespace
