' Places a steel-bar dynamic block along a curve and fills its geometry properties and attributes.
' InsertSteel takes the upper-left end of a reference line and splits that line's length, at the
' curve, into two offsets. It passes them to InsertSteel2. For bar types 7 and 8 it also moves the
' line to the curve's midpoint and draws a second bar along it. InsertSteel2 parses the bar text,
' chooses and loads a block definition, then in one transaction inserts, rotates, scales and
' configures the reference. The corner helpers order two points by X, then Y, within small
' tolerances.
Imports Acalc = Autodesk.AutoCAD.DatabaseServices
Imports Adoc = Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports AcMath = Autodesk.AutoCAD.Geometry
Imports Acm = Autodesk.AutoCAD.Geometry
Imports COMM = vallavan.COMMON
Imports System.Math
Imports vallavan.InsertSteelBlocks
Imports vallavan.TimGiaoCat
Imports vallavan.Mat_Bang_Dam.AddColumnItems
Imports vallavan.Mat_Bang_Dam.mdlVeSan

Imports Acad = Autodesk.AutoCAD
Imports Acap = Autodesk.AutoCAD.ApplicationServices
Imports Adb = Autodesk.AutoCAD.DatabaseServices
Imports Agi = Autodesk.AutoCAD.GraphicsInterface
Imports Ags = Autodesk.AutoCAD.GraphicsSystem
Imports Aed = Autodesk.AutoCAD.EditorInput
Imports Ari = Autodesk.AutoCAD.Runtime
Imports COM = System.Runtime.InteropServices.Marshal

Namespace Mat_Bang_Dam
Public Module InsertSteelBlocks2
    ''' <summary>
    ''' Chèn Thép vào block vallavan
    ''' </summary>
    ''' <param name="Xname">Khối "XMBMT" hoặc "XMBLT"</param>
    ''' <param name="str">D10a200</param>
    Public Function InsertSteel(cv As Adb.Curve, Xname$, str$, L$, ln1 As Adb.Line, Optional blkname$ = "",
                                Optional princ As Boolean = False,
                                Optional moveup# = 0,
                                Optional stname$ = "*") As Adb.ObjectId

        ' D1 is the distance from the line's upper-left end to the curve, and D2 is the rest of
        ' the line, e.g. length 3000 and distance 1200 give 1200 and 1800.
        Dim pt = GetUpperLeft1(ln1.StartPoint, ln1.EndPoint)
        Dim id = InsertSteel2(cv, Xname, str, L, MinDist(pt, cv, True), ln1.Length - MinDist(pt, cv, True), blkname,
                              princ, moveup, stname)
        ' Only the first bar's ObjectId is returned; the second insert's result is discarded.
        If SYS_BAR_TYPE = 7 Or SYS_BAR_TYPE = 8 Then
            Dim pt2 = GetUpperLeft1(cv.StartPoint, cv.EndPoint)
            AddColumnItems.Move(ln1, Coords.MidPoint(cv))

            ' The second bar uses diameter 6 and the configured construction spacing, its L text
            ' is the curve length, and its offsets are measured from the curve's upper-left end to
            ' the moved line.
            InsertSteel2(ln1, Xname, "6" & SYS_A_Symbol & SYS_Config_SAN.E_Khoang_cach_thep_cau_tao,
                         Curves.Length(cv).ToString("0.##"),
                         MinDist(pt2, ln1, True),
                         Curves.Length(cv) - MinDist(pt2, ln1, True),
                         "THEP-LOAI 1", princ, moveup, "*")
        End If
        Return id
    End Function


    ''' <summary>
    ''' The smaller X wins; if X is equal within 1e-5, p1 wins only when it is higher by more than
    ''' 0.001, so (0,0) and (0,5) give (0,5).
    ''' </summary>
    Public Function GetUpperLeft1(p1 As Acm.Point3d, p2 As Acm.Point3d) As Acm.Point3d
        If p1.X < p2.X - 0.00001 Then
            Return p1
        ElseIf Maths.Eq(p1.X, p2.X, 0.00001) Then
            If p1.Y > p2.Y + 0.001 Then Return p1
            Return p2
        Else
            Return p2
        End If
    End Function

    Public Function GetLowerRight1(p1 As Acm.Point3d, p2 As Acm.Point3d) As Acm.Point3d
        ' The lower-right point is whichever of the pair Far picks relative to the upper-left
        ' result.
        Return GetUpperLeft1(p1, p2).Far(p1, p2)
    End Function

    Function GetUpperRight(p1 As Acm.Point3d, p2 As Acm.Point3d) As Acm.Point3d
        ' p1 is returned unless its X is smaller than p2's by more than 1e-5.
        If p1.X > p2.X - 0.00001 Then
            Return p1
        ElseIf Maths.Eq(p1.X, p2.X, 0.00001) Then
            If p1.Y < p2.Y - 0.001 Then Return p1
            Return p2
        Else
            Return p2
        End If
    End Function

    Function GetLowerLeft(p1 As Acm.Point3d, p2 As Acm.Point3d) As Acm.Point3d
        Return GetUpperRight(p1, p2).Far(p1, p2)
    End Function

    Public Sub MoveCenter(ln As Adb.Line, ln1 As Adb.Line)
        Dim uv, uaa As Acm.Point3d
    End Sub


    Private Function InsertSteel2(cv As Adb.Curve, Xname$, str$, ByVal L$, right_up_d1 As Double,
                          left_down_d2 As Double,
                          Optional blkname$ = "",
                          Optional princ As Boolean = False,
                          Optional moveup# = 0,
                          Optional stname$ = "*") As Adb.ObjectId

        Dim id As Adb.ObjectId = Adb.ObjectId.Null
        ' Curves shorter than 5 drawing units get no block and yield ObjectId.Null.
        If Curves.Length(cv) < 5 Then Return id

        ' The "d" marker is removed and the remainder split on "a" or "@"; the first number is the
        ' diameter d and the last the spacing a.
        Dim ls = str.[Rem]("d", "").SplitToDouble("a", "@")
        Dim d = ls.FirstOrDefault
        Dim a = ls.LastOrDefault

        Dim L1$ = "", L3$ = ""
        ' An L containing "d" is a multiple of the diameter, so "40d" with d=10 gives L1=400 and
        ' L3 stays empty; otherwise L is an "L1|L3" pair.
        If L.Any("d") Then
            L1 = Round(L.[Rem]("d").ToDouble * d, 1).ToString("0")
        Else
            Dim ll = L.SplitToDoubleExtra("|")
            L1 = ll.First
            L3 = ll.Last
        End If

        ' The default block is type 1, or type 3 for diameters below 10. XMBLT forces type 2
        ' regardless of diameter.
        If blkname = "" Then
            blkname = "THEP-LOAI 1"
            If d < 10 Then blkname = "THEP-LOAI 3"
            If Xname = "XMBLT" Then
                blkname = "THEP-LOAI 2"
            End If
        End If

        '-------------------------------------------------------------
        If princ Then EDs.Princ("Xname=" & Xname & " str=" & str & " d=" & d & "/a=" & a & " right/left=" & right_up_d1 &
                            "/" & left_down_d2 & " blkname=" & blkname, "")

        '-------------------------------------------------------------
        Dim db = Adb.HostApplicationServices.WorkingDatabase
        Dim blkID = db.Search(blkname, Tbls.TBType.Block)

        ' A missing definition triggers Khoi_Tao_sxcad and a second search. If it is still absent,
        ' nothing is drawn.
        If blkID = Adb.ObjectId.Null Then Khoi_Tao_sxcad()
        blkID = db.Search(blkname, Tbls.TBType.Block)

        '-------------------------------------------------------------

        If blkID = Adb.ObjectId.Null Then
            Return id
        End If

        '-------------------------------------------------------------
        Using tr = db.StartTransaction
            Dim c_btr = TryCast(tr.GetObject(db.CurrentSpaceId, Adb.OpenMode.ForWrite), Adb.BlockTableRecord)
            Dim br As New Adb.BlockReference(Coords.MidPoint(cv), blkID)
            ' The block is aligned with the curve's tangent at the point nearest the midpoint, so
            ' it follows arcs and polylines locally.
            Dim v1 = cv.GetFirstDerivative(br.Position.GetClosestPointTo(cv, False))
            br.Rotation = v1.Angle

            br.ToNorth
            id = br.ToDatabase(tr, c_btr)
            Dim reds = br.Initial(tr, db)

            Dim ad_bt = mdlVeSan.SYS_Work_Log.A_Draw_Scale_SAN
            ' A drawing scale below 1 falls back to 50.
            If ad_bt < 1 Then ad_bt = 50

            br.TransformBy(AcMath.Matrix3d.Scaling(ad_bt, br.Position))
            '--------------------------
            br.SetPros("L1", 0.5 * Curves.Length(cv), "L3", 0.5 * Curves.Length(cv))
            br.SetPros("L4", L1.ToDouble, "L5", L3.ToDouble)
            '--------------------------
            L1 = mdlVeSan.SYS_Work_Log.E_L1.ToString("0")
            If Maths.Eq(d, 6, 0.1) Then L1 = 50
            If Maths.Eq(d, 8, 0.1) Then L1 = 60

            If L1.ToDouble > 0.001 Then
                br.Attribute("M1", L1)
                br.Attribute("M2", L3)
                br.Attribute("M", L1)
            End If

            br.SetAttributes("DKT", "%%C" & str, "KHT", stname)
            If princ Then EDs.Princ("br.pos=" & ToXY(br.Position) & " rot=" & br.Rotation * 180 / PI, "")
            Dim pz = br.Position, p3 = br.Position.Polar(br.Rotation, 1000)

            br.SetPros("D1", right_up_d1, "D2", left_down_d2)

            ' moveup is a fraction of the total span D1+D2. The block shifts that far along its
            ' own Y axis, and D1 shrinks by the same amount D2 grows. For example, 1200/1800 with
            ' 0.1 moves 300 and gives 900/2100.
            If moveup > 0 Then
                br.TransformBy(AcMath.Matrix3d.Displacement(moveup * (right_up_d1 + left_down_d2) * AcMath.Vector3d.YAxis.TransformBy(br.BlockTransform).GetNormal))
                br.SetPros("D1", right_up_d1 - moveup * (right_up_d1 + left_down_d2), "D2",
                           left_down_d2 + moveup * (right_up_d1 + left_down_d2))
            End If
            Dim v As String = "ON"
            '-------------------------------------------------------------
            If Xname = "XMBMT" AndAlso blkname.Any("1") Then
                v = "OFF"
                Xdatas.AddXdata(br, "MIVELIA.MBD.TCT", "Thep Cau Tao")
                br.Attribute("KHT", "CT")
            End If

            '-------------------------------------------------------------
            br.SetPros("RANGE", If(blkname.Any("0"), "OFF", SYS_DynProp_KhoangRai))
            tr.Commit()
        End Using


        Return id
    End Function

End Module
End Namespace
