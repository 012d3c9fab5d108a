Imports Autodesk.AutoCAD.DatabaseServices

Namespace Mat_Bang_Dam
Module MBSyncs
    ''' <summary>
    ''' "Cập nhật" of the strip-footing panel (TaoMBWPF): writes the edited sizes into every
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
                    ' As GMSyncs does: a size of 1 or less is "not given" and the footing keeps its
                    ' own; the offsets Dx and DWx are always taken.
                    Dim mb = MongBang.ReadFrom(rd)
                    If mong.Name <> "" Then mb.Name = mong.Name
                    If mong.B > 1 Then mb.B = mong.B
                    If mong.W > 1 Then mb.W = mong.W
                    If mong.Hd > 1 Then mb.Hd = mong.Hd
                    If mong.H1 > 1 Then mb.H1 = mong.H1
                    If mong.H2 > 1 Then mb.H2 = mong.H2
                    If mong.Hdm > 1 Then mb.Hdm = mong.Hdm
                    mb.Dx = mong.Dx
                    mb.DWx = mong.DWx
                    mb.SaveTo(rd)
                    rd.DimensionText = mb.GetTXT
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
