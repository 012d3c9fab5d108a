Imports Autodesk.AutoCAD.DatabaseServices

Namespace Mat_Bang_Dam
''' <summary>
''' The strip footings' (MongBang) upper outlines (MIA, strip width B), extended to meet as
''' FCExtendGMs1 does for the tie beams.
''' </summary>
Friend Module FCExtendMBs
    Public Sub FCIDSMB(ids As ObjectIdCollection, Optional find_outside As Boolean = True)
        FCExtendGMs1.FCIDSBy(ids, find_outside, MongBang.XName, MongBang.XMIA, Function(o)
                                                                                   Dim mb = MongBang.ReadFrom(o)
                                                                                   Return Tuple.Create(mb.Curve, mb.B)
                                                                               End Function)
    End Sub
End Module
''' <summary>
''' The strip footings' lower outlines (MIA1, footing width W).
''' </summary>
Friend Module FCExtendMBs1
    Public Sub FCIDSMB1(ids As ObjectIdCollection, Optional find_outside As Boolean = True)
        FCExtendGMs1.FCIDSBy(ids, find_outside, MongBang.XName, MongBang.XMIA1, Function(o)
                                                                                    Dim mb = MongBang.ReadFrom(o)
                                                                                    Return Tuple.Create(mb.Curve, mb.W)
                                                                                End Function)
    End Sub
End Module
End Namespace
