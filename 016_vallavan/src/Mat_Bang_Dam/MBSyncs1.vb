' Reads the dimensions tagged with MIVELIA.MBD.FOU into MongBang records. For each passed
' dimension, it erases nearby MIVELIA.MBD.FOU.MIA1 curves that refer back to it, and trims or
' extends each tagged curve that touched an erased one at a single end. All edits share one
' transaction, committed at the end. ContinueCheck is a separate prompt helper.
Imports vallavan.Mat_Bang_Dam
Imports Autodesk.AutoCAD.Runtime
Imports ATTRIB = Autodesk.AutoCAD.DatabaseServices.AttributeReference
Imports CTL = Autodesk.AutoCAD.DatabaseServices.RotatedDimension
Imports MONG = Autodesk.AutoCAD.DatabaseServices.BlockReference
Imports ACCSET = Autodesk.AutoCAD.EditorInput.ObjectSnapModes
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.ApplicationServices

Namespace Mat_Bang_Dam
Module MBSyncs1
    Public Sub RMC_Update1(IDS As List(Of ObjectId))
        Dim ed = Curs.Editor
        Dim miaIDS = ed.SelectAll(0, "*LINE,ARC", -3, 1001, "MIVELIA.MBD.FOU.MIA1")
        Dim ctIDS = ed.SelectAll(0, "*DIMENSION", -3, 1001, "MIVELIA.MBD.FOU")
        Dim CtlIDSDeleted As New List(Of ObjectId)

        Using tr As Transaction = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction
            Dim miascvs = miaIDS.ToList(Of Curve)(tr, 1)
            Dim dbsctl = New List(Of MongBang)
            For Each ctid In ctIDS
                Dim dbctl = TryCast(tr.GetObject(ctid, 0), RotatedDimension)
                If dbctl IsNot Nothing Then
                    ' Only dimensions measuring more than 1 join the reference list, so shorter
                    ' ones never set the width bound or serve as extension targets.
                    If dbctl.Measurement > 1 Then
                        dbsctl.Add(MongBang.ReadFrom(dbctl))
                    End If
                End If
            Next
            For Each ctlid In IDS
                Dim ent = TryCast(tr.GetObject(ctlid, 1, True, True), Entity)
                If ent Is Nothing OrElse Not ent.Bounds.HasValue Then Continue For
                Dim dbctl = TryCast(ent, RotatedDimension)
                If dbctl IsNot Nothing Then
                    Dim ctl = MongBang.ReadFrom(dbctl)
                    TryToDeleteConnections1(ctl, miascvs, dbsctl)
                End If
            Next
            tr.Commit()
        End Using
    End Sub
    Public Function ContinueCheck(ed As Editor, Optional job As String = "") As Boolean
        Dim PP = New PromptPointOptions("" + vbLf + "Do you want to " & job & ": ")
        PP.Keywords.Add("continue")
        PP.Keywords.Default = "continue"
        PP.AllowNone = True
        Dim PPR = ed.GetPoint(PP)
        ' Picking a point or entering the keyword both count as continuing; any other status, such
        ' as Cancel, returns False.
        Return PPR.Status = PromptStatus.OK OrElse PPR.Status = PromptStatus.Keyword
    End Function
    Private Sub TryToDeleteConnections1(ctl As MongBang, ByRef miascvs As List(Of Curve), rds As List(Of MongBang))
        ' rds must be non-empty, since Max throws on an empty sequence. Example: widths 200 and
        ' 150 give maxW 300, so a matching curve needs its midpoint within 600 of the dimension's
        ' curve.
        Dim maxW = rds.Max(Function(x) x.W + 100)
        For Each js In miascvs.Where(Function(x) Xdatas.IDNth(x, 1, "") = ctl.ObjectId AndAlso Curves.MidPoint(x).MinDist(ctl.Curve, False) < 2 * maxW)
            For Each jsjs In miascvs.Where(Function(x)
                                               ' Curves erased in earlier passes, including
                                               ' previous js curves, are not treated as neighbours.
                                               Return Not x.IsErased AndAlso x <> js AndAlso x.IsConnectedTo(js, 1)
                                           End Function)
                Dim points = New List(Of Point3d)
                points.Add(jsjs.StartPoint) : points.Add(jsjs.EndPoint)
                Dim xnts = points.Where(Function(x)
                                            Return Maths.Eq(x.MinDist(js, False), 0, 0.1)
                                        End Function).ToList
                ' Only a neighbour touching js at exactly one endpoint, within 0.1, is reshaped;
                ' one touching at both ends or neither is left unchanged.
                If xnts.Count = 1 Then
                    Dim xnt = xnts(0)
                    Dim xntf = xnt.Far(jsjs.StartPoint, jsjs.EndPoint)
                    Coords.Set(jsjs, New Point3dCollection From {xnt, xntf}, Nothing)
                    Dim rd = rds.FirstOrDefault(Function(x) x.ObjectId = Xdatas.IDNth(jsjs, 1, ""))
                    If rd IsNot Nothing Then
                        ' If the neighbour refers to another reference dimension, the target
                        ' becomes the nearer end of that dimension's curve, projected onto the
                        ' neighbour extended.
                        xnt = xnt.Near(rd.Curve.StartPoint, rd.Curve.EndPoint).GetClosestPointTo(jsjs, True)
                    End If
                    FCExtends.MCRTryExtend(jsjs, xnt)
                End If
            Next
            ' js is erased only after every neighbour has been measured against it.
            js.Erase(True)
        Next
    End Sub
End Module
End Namespace
