' Each public function fills a Khoi3d object with one shape type's dimensions and quantity fields,
' asks it for curves, and moves them so the lower-left bounding corner sits at (x0, y0). It then
' puts the key curve on layer lays, stores the Khoi3d data and an xdata tag on it, and hands the
' curves to the working database. The mbmdmc text picks one of three paths: one curve from
' DrawMBMC(True), one curve from DrawMBMC(False), or the full list from DrawCurve. Geometry work
' runs under a document lock, and adding to the database happens after that lock is released. Only
' AutoCAD runtime exceptions are caught, and they are dropped silently.
Imports System.Runtime.CompilerServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports vallavan.HinhKhoi3d
Imports vallavan.Tao_Thep
Imports vallavan.sxBasic

Partial Public Class cmd_Khoi3D

    ''' <summary>
    ''' Draws a rectangular box from L1, L2 and H. SL, SLA and SLCauKien arrive as Doubles but are
    ''' stored as Integers through CInt. CInt rounds halves to the even neighbour, so 2.5 becomes 2
    ''' and 3.5 becomes 4. It throws OverflowException beyond the Int32 range, and because that is
    ''' not an AutoCAD exception it leaves the function.
    ''' </summary>
    Public Shared Function HinhHopChuNhat(x0 As Double, y0 As Double, Strings As String, lays As String,
                              L1 As Double, L2 As Double, H As Double, Optional mbmdmc$ = "MB", Optional KH As String = "KiHieu", Optional SL As Double = 1, Optional SLA As Double = 1, Optional TenCauKien As String = "TENCK", Optional SLCauKien As Double = 1) As ObjectId
        ' Assigning Nothing to the ObjectId structure gives its default, the null id, and no later
        ' line in this function assigns the result.
        HinhHopChuNhat = Nothing

        ' This one value decides both the LoaiKhoi enum field and the Block text set on the next
        ' line.
        Dim LoaiKhoi As Khoi3dType = Khoi3dType.HinhHopChuNhat

        Try
            ' Block receives the enum member's name as text, for example "HinhHopChuNhat", next to
            ' the enum value itself.
            Dim Khoi3d As New Khoi3d With {.Block = LoaiKhoi.ToString, .LoaiKhoi = LoaiKhoi}

            ' TenCauKien feeds both CauKien and Name.
            Khoi3d.CauKien = TenCauKien
            Khoi3d.SLCauKien = CInt(SLCauKien)
            Khoi3d.Name = TenCauKien
            Khoi3d.SH = KH
            Khoi3d.SL1 = CInt(SL)
            Khoi3d.SLA = CInt(SLA)
            Khoi3d.L1 = L1
            Khoi3d.L2 = L2
            Khoi3d.H = H


            ' Starts empty so the md and mc paths can add their single curve; the last path
            ' replaces the whole list with DrawCurve's result.
            Dim AllObjs As New List(Of Curve)
            ' The lock covers drawing, moving, layer setting and data attachment, and it is
            ' disposed before ToDatabase runs.
            Using EDs.DOC.LockDocument
                ' This test comes before the "mc" test, so text that passes both takes the
                ' DrawMBMC(True) path.
                If mbmdmc.Any("md") Then
                    ' If DrawMBMC returns something that is not a Curve, TryCast yields Nothing.
                    ' The next line then throws a NullReferenceException, which the AutoCAD-only
                    ' Catch below does not handle.
                    Dim Dcurve = TryCast(Khoi3d.DrawMBMC(True), Curve)
                    ' The displacement runs from the bounding box's minimum corner to (x0, y0, 0).
                    ' With a minimum of (-5, -3, 0), x0 = 100 and y0 = 50, the vector is (105, 53,
                    ' 0), so the lower-left corner lands on the insertion point. Bounds.Value
                    ' throws InvalidOperationException when the curve has no extents.
                    Dcurve.TransformBy(Matrix3d.Displacement(Dcurve.Bounds.Value.MinPoint.GetVectorTo(New Point3d(x0, y0, 0))))
                    Tbls.SetLayer(Dcurve, lays)
                    Khoi3d.SaveTo(Dcurve)
                    ' The xdata name and its first value are both the MD tag, followed by the
                    ' caller's Strings.
                    Xdatas.AddXdata(Dcurve, "MIVELIA.HK3.TCT.MD", {"MIVELIA.HK3.TCT.MD", Strings})
                    AllObjs.Add(Dcurve)
                ElseIf mbmdmc.Any("mc") Then
                    Dim Dcurve = TryCast(Khoi3d.DrawMBMC(False), Curve)
                    ' Placement matches the md path; only the DrawMBMC flag and the MC tag differ.
                    Dcurve.TransformBy(Matrix3d.Displacement(Dcurve.Bounds.Value.MinPoint.GetVectorTo(New Point3d(x0, y0, 0))))
                    Tbls.SetLayer(Dcurve, lays)
                    Khoi3d.SaveTo(Dcurve)
                    Xdatas.AddXdata(Dcurve, "MIVELIA.HK3.TCT.MC", {"MIVELIA.HK3.TCT.MC", Strings})
                    AllObjs.Add(Dcurve)
                Else
                    ' DrawCurve's first curve is treated as the root, and an empty list makes
                    ' AllObjs(0) throw ArgumentOutOfRangeException.
                    AllObjs = Khoi3d.DrawCurve()
                    Dim RootObj = AllObjs(0)
                    ' A single displacement, computed from the root's bounds alone, is applied to
                    ' every curve so each keeps its position relative to the root. The other
                    ' curves' extents play no part in the placement.
                    Dim Mtrix = Matrix3d.Displacement(RootObj.Bounds.Value.MinPoint.GetVectorTo(New Point3d(x0, y0, 0)))
                    For Each Dcurve In AllObjs
                        Dcurve.TransformBy(Mtrix)
                    Next
                    ' Only the root curve gets the layer, the Khoi3d data and the MB tag; the
                    ' other curves keep what DrawCurve gave them.
                    Tbls.SetLayer(RootObj, lays)
                    Khoi3d.SaveTo(RootObj)
                    Xdatas.AddXdata(RootObj, "MIVELIA.HK3.TCT.MB", {"MIVELIA.HK3.TCT.MB", Strings})
                End If

            End Using
            ' Receives a one-element list on the md and mc paths and the full DrawCurve list
            ' otherwise, after the lock has been released.
            AllObjs.ToDatabase
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try

    End Function

    ''' <summary>
    ''' Draws a footing shape from three B widths, three L lengths and two heights, using the same
    ''' three placement paths as the box.
    ''' </summary>
    Public Shared Function HinhMong(x0 As Double, y0 As Double, Strings As String, lays As String,
                              B1 As Double, B2 As Double, B3 As Double,
        L1 As Double, L2 As Double, L3 As Double,
        H1 As Double, H2 As Double,
                              Optional mbmdmc$ = "MB", Optional KH As String = "KiHieu", Optional SL As Double = 1, Optional SLA As Double = 1, Optional TenCauKien As String = "TENCK", Optional SLCauKien As Double = 1) As ObjectId
        ' As in the box function, nothing below assigns the result, so the null id is returned.
        HinhMong = Nothing

        Dim LoaiKhoi As Khoi3dType = Khoi3dType.HinhMong

        Try
            ' Block becomes "HinhMong".
            Dim Khoi3d As New Khoi3d With {.Block = LoaiKhoi.ToString, .LoaiKhoi = LoaiKhoi}

            Khoi3d.CauKien = TenCauKien
            Khoi3d.SLCauKien = CInt(SLCauKien)
            Khoi3d.Name = TenCauKien
            Khoi3d.SH = KH
            Khoi3d.SL1 = CInt(SL)
            Khoi3d.SLA = CInt(SLA)
            Khoi3d.L1 = L1
            Khoi3d.L2 = L2
            Khoi3d.L3 = L3
            Khoi3d.B1 = B1
            Khoi3d.B2 = B2
            Khoi3d.B3 = B3
            Khoi3d.H1 = H1
            Khoi3d.H2 = H2


            Dim AllObjs As New List(Of Curve)
            Using EDs.DOC.LockDocument
                ' The same If/ElseIf order applies here, so md wins over mc.
                If mbmdmc.Any("md") Then
                    Dim Dcurve = TryCast(Khoi3d.DrawMBMC(True), Curve)
                    Dcurve.TransformBy(Matrix3d.Displacement(Dcurve.Bounds.Value.MinPoint.GetVectorTo(New Point3d(x0, y0, 0))))
                    Tbls.SetLayer(Dcurve, lays)
                    Khoi3d.SaveTo(Dcurve)
                    Xdatas.AddXdata(Dcurve, "MIVELIA.HK3.TCT.MD", {"MIVELIA.HK3.TCT.MD", Strings})
                    AllObjs.Add(Dcurve)
                ElseIf mbmdmc.Any("mc") Then
                    Dim Dcurve = TryCast(Khoi3d.DrawMBMC(False), Curve)
                    Dcurve.TransformBy(Matrix3d.Displacement(Dcurve.Bounds.Value.MinPoint.GetVectorTo(New Point3d(x0, y0, 0))))
                    Tbls.SetLayer(Dcurve, lays)
                    Khoi3d.SaveTo(Dcurve)
                    Xdatas.AddXdata(Dcurve, "MIVELIA.HK3.TCT.MC", {"MIVELIA.HK3.TCT.MC", Strings})
                    AllObjs.Add(Dcurve)
                Else
                    ' The MB path again places the whole DrawCurve list by the root's bounds
                    ' alone.
                    AllObjs = Khoi3d.DrawCurve()
                    Dim RootObj = AllObjs(0)
                    Dim Mtrix = Matrix3d.Displacement(RootObj.Bounds.Value.MinPoint.GetVectorTo(New Point3d(x0, y0, 0)))
                    For Each Dcurve In AllObjs
                        Dcurve.TransformBy(Mtrix)
                    Next
                    Tbls.SetLayer(RootObj, lays)
                    Khoi3d.SaveTo(RootObj)
                    Xdatas.AddXdata(RootObj, "MIVELIA.HK3.TCT.MB", {"MIVELIA.HK3.TCT.MB", Strings})
                End If

            End Using
            ' AllObjs holds exactly the curves that were moved inside the lock.
            AllObjs.ToDatabase
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try

    End Function

    ''' <summary>
    ''' Unlike the neighbouring functions, every parameter here is required, and V1 to V4 are passed
    ''' through to the Khoi3d object.
    ''' </summary>
    Public Shared Function HinhMongDon(x0 As Double, y0 As Double, Strings As String, lays As String,
                              B1 As Double, B2 As Double, B3 As Double,
        L1 As Double, L2 As Double, L3 As Double,
        H1 As Double, H2 As Double, H3 As Double,
        v1 As Double, v2 As Double, v3 As Double, v4 As Double,
                              mbmdmc$, KH As String, SL As Double, SLA As Double, TenCauKien As String, SLCauKien As Double) As ObjectId
        ' The result stays the null id.
        HinhMongDon = Nothing

        Dim LoaiKhoi As Khoi3dType = Khoi3dType.HinhMongDon

        Try
            Dim Khoi3d As New Khoi3d With {.Block = LoaiKhoi.ToString, .LoaiKhoi = LoaiKhoi}


            Khoi3d.CauKien = TenCauKien
            Khoi3d.SLCauKien = CInt(SLCauKien)
            Khoi3d.Name = TenCauKien
            Khoi3d.SH = KH
            Khoi3d.SL1 = CInt(SL)
            ' The SLA argument is not read here. The stored SLA is SL times Maths.CInt(SLCauKien,
            ' 1), converted to Integer by CInt with the same half-to-even rounding.
            Khoi3d.SLA = CInt(SL * Tao_Thep.Maths.CInt(SLCauKien, 1))
            Khoi3d.L1 = L1
            Khoi3d.L2 = L2
            Khoi3d.L3 = L3
            Khoi3d.B1 = B1
            Khoi3d.B2 = B2
            Khoi3d.B3 = B3
            Khoi3d.H1 = H1
            Khoi3d.H2 = H2
            Khoi3d.H3 = H3
            Khoi3d.V1 = v1
            Khoi3d.V2 = v2
            Khoi3d.V3 = v3
            Khoi3d.V4 = v4


            ' The same three-way branch is repeated in all seven functions, so a change to
            ' placement or tagging in one is not seen by the others.
            Dim AllObjs As New List(Of Curve)
            ' The lock is held only while geometry and data are prepared.
            Using EDs.DOC.LockDocument
                If mbmdmc.Any("md") Then
                    Dim Dcurve = TryCast(Khoi3d.DrawMBMC(True), Curve)
                    Dcurve.TransformBy(Matrix3d.Displacement(Dcurve.Bounds.Value.MinPoint.GetVectorTo(New Point3d(x0, y0, 0))))
                    Tbls.SetLayer(Dcurve, lays)
                    Khoi3d.SaveTo(Dcurve)
                    Xdatas.AddXdata(Dcurve, "MIVELIA.HK3.TCT.MD", {"MIVELIA.HK3.TCT.MD", Strings})
                    AllObjs.Add(Dcurve)
                ElseIf mbmdmc.Any("mc") Then
                    Dim Dcurve = TryCast(Khoi3d.DrawMBMC(False), Curve)
                    Dcurve.TransformBy(Matrix3d.Displacement(Dcurve.Bounds.Value.MinPoint.GetVectorTo(New Point3d(x0, y0, 0))))
                    Tbls.SetLayer(Dcurve, lays)
                    Khoi3d.SaveTo(Dcurve)
                    Xdatas.AddXdata(Dcurve, "MIVELIA.HK3.TCT.MC", {"MIVELIA.HK3.TCT.MC", Strings})
                    AllObjs.Add(Dcurve)
                Else
                    AllObjs = Khoi3d.DrawCurve()
                    Dim RootObj = AllObjs(0)
                    Dim Mtrix = Matrix3d.Displacement(RootObj.Bounds.Value.MinPoint.GetVectorTo(New Point3d(x0, y0, 0)))
                    For Each Dcurve In AllObjs
                        Dcurve.TransformBy(Mtrix)
                    Next
                    Tbls.SetLayer(RootObj, lays)
                    Khoi3d.SaveTo(RootObj)
                    Xdatas.AddXdata(RootObj, "MIVELIA.HK3.TCT.MB", {"MIVELIA.HK3.TCT.MB", Strings})
                End If

            End Using
            ' This call is made outside the lock, as in the functions above.
            AllObjs.ToDatabase
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try

    End Function

    ''' <summary>
    ''' Builds its Khoi3d with the HinhMongDon type and V1 to V4 forced to 0 instead of taken from
    ''' the caller.
    ''' </summary>
    Public Shared Function HinhMongBang(x0 As Double, y0 As Double, Strings As String, lays As String,
                              B1 As Double, B2 As Double, B3 As Double,
        L1 As Double, L2 As Double, L3 As Double,
        H1 As Double, H2 As Double, H3 As Double,
                              mbmdmc$, KH As String, SL As Double, SLA As Double, TenCauKien As String, SLCauKien As Double) As ObjectId
        HinhMongBang = Nothing

        ' This is the same enum member as in HinhMongDon, so Block is also "HinhMongDon".
        Dim LoaiKhoi As Khoi3dType = Khoi3dType.HinhMongDon

        Try
            Dim Khoi3d As New Khoi3d With {.Block = LoaiKhoi.ToString, .LoaiKhoi = LoaiKhoi}

            Khoi3d.CauKien = TenCauKien
            Khoi3d.SLCauKien = CInt(SLCauKien)
            Khoi3d.Name = TenCauKien
            Khoi3d.SH = KH
            Khoi3d.SL1 = CInt(SL)
            ' As in HinhMongDon, the passed SLA is ignored in favour of SL times
            ' Maths.CInt(SLCauKien, 1).
            Khoi3d.SLA = CInt(SL * Tao_Thep.Maths.CInt(SLCauKien, 1))
            Khoi3d.L1 = L1
            Khoi3d.L2 = L2
            Khoi3d.L3 = L3
            Khoi3d.B1 = B1
            Khoi3d.B2 = B2
            Khoi3d.B3 = B3
            Khoi3d.H1 = H1
            Khoi3d.H2 = H2
            Khoi3d.H3 = H3
            ' These four zeros are fixed values; this function has no V parameters.
            Khoi3d.V1 = 0
            Khoi3d.V2 = 0
            Khoi3d.V3 = 0
            Khoi3d.V4 = 0


            Dim AllObjs As New List(Of Curve)
            Using EDs.DOC.LockDocument
                If mbmdmc.Any("md") Then
                    Dim Dcurve = TryCast(Khoi3d.DrawMBMC(True), Curve)
                    Dcurve.TransformBy(Matrix3d.Displacement(Dcurve.Bounds.Value.MinPoint.GetVectorTo(New Point3d(x0, y0, 0))))
                    Tbls.SetLayer(Dcurve, lays)
                    Khoi3d.SaveTo(Dcurve)
                    Xdatas.AddXdata(Dcurve, "MIVELIA.HK3.TCT.MD", {"MIVELIA.HK3.TCT.MD", Strings})
                    AllObjs.Add(Dcurve)
                ElseIf mbmdmc.Any("mc") Then
                    Dim Dcurve = TryCast(Khoi3d.DrawMBMC(False), Curve)
                    Dcurve.TransformBy(Matrix3d.Displacement(Dcurve.Bounds.Value.MinPoint.GetVectorTo(New Point3d(x0, y0, 0))))
                    Tbls.SetLayer(Dcurve, lays)
                    Khoi3d.SaveTo(Dcurve)
                    Xdatas.AddXdata(Dcurve, "MIVELIA.HK3.TCT.MC", {"MIVELIA.HK3.TCT.MC", Strings})
                    AllObjs.Add(Dcurve)
                Else
                    ' On this path the root curve again carries the layer, the data and the MB
                    ' tag.
                    AllObjs = Khoi3d.DrawCurve()
                    Dim RootObj = AllObjs(0)
                    Dim Mtrix = Matrix3d.Displacement(RootObj.Bounds.Value.MinPoint.GetVectorTo(New Point3d(x0, y0, 0)))
                    For Each Dcurve In AllObjs
                        Dcurve.TransformBy(Mtrix)
                    Next
                    Tbls.SetLayer(RootObj, lays)
                    Khoi3d.SaveTo(RootObj)
                    Xdatas.AddXdata(RootObj, "MIVELIA.HK3.TCT.MB", {"MIVELIA.HK3.TCT.MB", Strings})
                End If

            End Using
            ' This call is made outside the lock, with the same list shape as the other functions.
            AllObjs.ToDatabase
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try

    End Function


    ''' <summary>
    ''' The round shape takes only the diameter D and height H. The other dimension fields keep
    ''' whatever a new Khoi3d holds.
    ''' </summary>
    Public Shared Function HinhTruTron(x0 As Double, y0 As Double, Strings As String, lays As String,
                              D As Double, H As Double, Optional mbmdmc$ = "MB", Optional KH As String = "KiHieu", Optional SL As Double = 1, Optional SLA As Double = 1, Optional TenCauKien As String = "TENCK", Optional SLCauKien As Double = 1) As ObjectId
        HinhTruTron = Nothing

        Dim LoaiKhoi As Khoi3dType = Khoi3dType.HinhTruTron

        Try
            Dim Khoi3d As New Khoi3d With {.Block = LoaiKhoi.ToString, .LoaiKhoi = LoaiKhoi}

            Khoi3d.CauKien = TenCauKien
            Khoi3d.SLCauKien = CInt(SLCauKien)
            Khoi3d.Name = TenCauKien
            Khoi3d.SH = KH
            Khoi3d.SL1 = CInt(SL)
            Khoi3d.SLA = CInt(SLA)
            ' D is the only dimension set here that the box and footing functions never set.
            Khoi3d.D = D
            Khoi3d.H = H


            Dim AllObjs As New List(Of Curve)
            Using EDs.DOC.LockDocument
                If mbmdmc.Any("md") Then
                    Dim Dcurve = TryCast(Khoi3d.DrawMBMC(True), Curve)
                    Dcurve.TransformBy(Matrix3d.Displacement(Dcurve.Bounds.Value.MinPoint.GetVectorTo(New Point3d(x0, y0, 0))))
                    Tbls.SetLayer(Dcurve, lays)
                    Khoi3d.SaveTo(Dcurve)
                    Xdatas.AddXdata(Dcurve, "MIVELIA.HK3.TCT.MD", {"MIVELIA.HK3.TCT.MD", Strings})
                    AllObjs.Add(Dcurve)
                ElseIf mbmdmc.Any("mc") Then
                    Dim Dcurve = TryCast(Khoi3d.DrawMBMC(False), Curve)
                    Dcurve.TransformBy(Matrix3d.Displacement(Dcurve.Bounds.Value.MinPoint.GetVectorTo(New Point3d(x0, y0, 0))))
                    Tbls.SetLayer(Dcurve, lays)
                    Khoi3d.SaveTo(Dcurve)
                    Xdatas.AddXdata(Dcurve, "MIVELIA.HK3.TCT.MC", {"MIVELIA.HK3.TCT.MC", Strings})
                    AllObjs.Add(Dcurve)
                Else
                    ' The root is again AllObjs(0); an empty list throws before any tagging
                    ' happens.
                    AllObjs = Khoi3d.DrawCurve()
                    Dim RootObj = AllObjs(0)
                    Dim Mtrix = Matrix3d.Displacement(RootObj.Bounds.Value.MinPoint.GetVectorTo(New Point3d(x0, y0, 0)))
                    For Each Dcurve In AllObjs
                        Dcurve.TransformBy(Mtrix)
                    Next
                    Tbls.SetLayer(RootObj, lays)
                    Khoi3d.SaveTo(RootObj)
                    Xdatas.AddXdata(RootObj, "MIVELIA.HK3.TCT.MB", {"MIVELIA.HK3.TCT.MB", Strings})


                End If

            End Using
            ' The result is not assigned anywhere in this function, so callers get the null id.
            AllObjs.ToDatabase
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try

    End Function

    ''' <summary>
    ''' Draws a five-sided shape from L1, L2, H and two V values. Unlike the functions above, it
    ''' appends the curves to model space itself and returns the first curve's ObjectId.
    ''' </summary>
    Public Shared Function Hinh5Canh(x0 As Double, y0 As Double, Strings As String, lays As String,
                              L1 As Double, L2 As Double, H As Double, v1 As Double, v2 As Double,
                              Optional mbmdmc$ = "MB", Optional KH As String = "KiHieu", Optional SL As Double = 1, Optional SLA As Double = 1, Optional TenCauKien As String = "TENCK", Optional SLCauKien As Double = 1) As ObjectId
        Hinh5Canh = Nothing

        Dim LoaiKhoi As Khoi3dType = Khoi3dType.Hinh5Canh

        Try
            Dim Khoi3d As New Khoi3d With {.Block = LoaiKhoi.ToString, .LoaiKhoi = LoaiKhoi}

            Khoi3d.CauKien = TenCauKien
            Khoi3d.SLCauKien = CInt(SLCauKien)
            Khoi3d.Name = TenCauKien
            Khoi3d.SH = KH
            Khoi3d.SL1 = CInt(SL)
            Khoi3d.SLA = CInt(SLA)
            Khoi3d.L1 = L1
            Khoi3d.L2 = L2
            Khoi3d.H = H
            Khoi3d.V1 = v1
            Khoi3d.V2 = v2


            Dim AllObjs As New List(Of Curve)
            Using EDs.DOC.LockDocument
                If mbmdmc.Any("md") Then
                    Dim Dcurve = TryCast(Khoi3d.DrawMBMC(True), Curve)
                    Dcurve.TransformBy(Matrix3d.Displacement(Dcurve.Bounds.Value.MinPoint.GetVectorTo(New Point3d(x0, y0, 0))))
                    Tbls.SetLayer(Dcurve, lays)
                    Khoi3d.SaveTo(Dcurve)
                    Xdatas.AddXdata(Dcurve, "MIVELIA.HK3.TCT.MD", {"MIVELIA.HK3.TCT.MD", Strings})
                    AllObjs.Add(Dcurve)
                    Hinh5Canh = Dcurve.ObjectId
                ElseIf mbmdmc.Any("mc") Then
                    Dim Dcurve = TryCast(Khoi3d.DrawMBMC(False), Curve)
                    Dcurve.TransformBy(Matrix3d.Displacement(Dcurve.Bounds.Value.MinPoint.GetVectorTo(New Point3d(x0, y0, 0))))
                    Tbls.SetLayer(Dcurve, lays)
                    Khoi3d.SaveTo(Dcurve)
                    Xdatas.AddXdata(Dcurve, "MIVELIA.HK3.TCT.MC", {"MIVELIA.HK3.TCT.MC", Strings})
                    AllObjs.Add(Dcurve)
                    Hinh5Canh = Dcurve.ObjectId
                Else
                    AllObjs = Khoi3d.DrawCurve()
                    Dim RootObj = AllObjs(0)
                    Dim Mtrix = Matrix3d.Displacement(RootObj.Bounds.Value.MinPoint.GetVectorTo(New Point3d(x0, y0, 0)))
                    For Each Dcurve In AllObjs
                        Dcurve.TransformBy(Mtrix)
                    Next
                    Tbls.SetLayer(RootObj, lays)
                    Khoi3d.SaveTo(RootObj)
                    Xdatas.AddXdata(RootObj, "MIVELIA.HK3.TCT.MB", {"MIVELIA.HK3.TCT.MB", Strings})
                    Hinh5Canh = RootObj.ObjectId
                End If

            End Using
            ' The transaction starts after the document lock has been released, on the working
            ' database.
            Using trans = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction
                ' The block table is opened read-only, just to look up the model-space record id.
                Dim bt = CType(trans.GetObject(HostApplicationServices.WorkingDatabase.BlockTableId, OpenMode.ForRead), BlockTable)
                ' Open the Block table record Model space for write
                Dim btr = CType(trans.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)
                ' Each new curve is first appended to model space and then registered with the
                ' transaction. Without AddNewlyCreatedDBObject, the transaction would not manage
                ' the new object.
                For Each Dcur In AllObjs
                    btr.AppendEntity(Dcur)
                    trans.AddNewlyCreatedDBObject(Dcur, True)
                Next
                ' AllObjs(0) is the single curve on the md and mc paths and the root on the
                ' DrawCurve path. Either way, the id returned belongs to the curve carrying the
                ' layer, the Khoi3d data and the xdata tag.
                Hinh5Canh = AllObjs(0).ObjectId
                ' Without Commit, disposing the transaction aborts it and none of the appended
                ' curves remain in the drawing.
                trans.Commit()
            End Using
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try

    End Function

    ''' <summary>
    ''' Draws a six-sided shape with four V values. Like Hinh5Canh it appends to model space itself,
    ''' but it sets the result only after appending.
    ''' </summary>
    Public Shared Function Hinh6Canh(x0 As Double, y0 As Double, Strings As String, lays As String,
                              L1 As Double, L2 As Double, H As Double,
        v1 As Double, v2 As Double, v3 As Double, v4 As Double,
                              Optional mbmdmc$ = "MB", Optional KH As String = "KiHieu", Optional SL As Double = 1, Optional SLA As Double = 1, Optional TenCauKien As String = "TENCK", Optional SLCauKien As Double = 1) As ObjectId
        Hinh6Canh = Nothing

        Dim LoaiKhoi As Khoi3dType = Khoi3dType.Hinh6Canh

        Try
            Dim Khoi3d As New Khoi3d With {.Block = LoaiKhoi.ToString, .LoaiKhoi = LoaiKhoi}

            Khoi3d.CauKien = TenCauKien
            Khoi3d.SLCauKien = CInt(SLCauKien)
            Khoi3d.Name = TenCauKien
            Khoi3d.SH = KH
            Khoi3d.SL1 = CInt(SL)
            Khoi3d.SLA = CInt(SLA)
            Khoi3d.L1 = L1
            Khoi3d.L2 = L2
            Khoi3d.H = H
            Khoi3d.V1 = v1
            Khoi3d.V2 = v2
            Khoi3d.V3 = v3
            Khoi3d.V4 = v4

            ' On the md and mc paths this list ends with one curve; otherwise it is replaced by
            ' DrawCurve's list.
            Dim AllObjs As New List(Of Curve)
            Using EDs.DOC.LockDocument
                If mbmdmc.Any("md") Then
                    Dim Dcurve = TryCast(Khoi3d.DrawMBMC(True), Curve)
                    Dcurve.TransformBy(Matrix3d.Displacement(Dcurve.Bounds.Value.MinPoint.GetVectorTo(New Point3d(x0, y0, 0))))
                    Tbls.SetLayer(Dcurve, lays)
                    Khoi3d.SaveTo(Dcurve)
                    Xdatas.AddXdata(Dcurve, "MIVELIA.HK3.TCT.MD", {"MIVELIA.HK3.TCT.MD", Strings})
                    AllObjs.Add(Dcurve)
                ElseIf mbmdmc.Any("mc") Then
                    Dim Dcurve = TryCast(Khoi3d.DrawMBMC(False), Curve)
                    Dcurve.TransformBy(Matrix3d.Displacement(Dcurve.Bounds.Value.MinPoint.GetVectorTo(New Point3d(x0, y0, 0))))
                    Tbls.SetLayer(Dcurve, lays)
                    Khoi3d.SaveTo(Dcurve)
                    Xdatas.AddXdata(Dcurve, "MIVELIA.HK3.TCT.MC", {"MIVELIA.HK3.TCT.MC", Strings})
                    AllObjs.Add(Dcurve)
                Else
                    ' Every curve in DrawCurve's list is appended below, but only the root is
                    ' tagged.
                    AllObjs = Khoi3d.DrawCurve()
                    Dim RootObj = AllObjs(0)
                    Dim Mtrix = Matrix3d.Displacement(RootObj.Bounds.Value.MinPoint.GetVectorTo(New Point3d(x0, y0, 0)))
                    For Each Dcurve In AllObjs
                        Dcurve.TransformBy(Mtrix)
                    Next
                    Tbls.SetLayer(RootObj, lays)
                    Khoi3d.SaveTo(RootObj)
                    Xdatas.AddXdata(RootObj, "MIVELIA.HK3.TCT.MB", {"MIVELIA.HK3.TCT.MB", Strings})
                End If

            End Using
            ' Appending happens outside the document lock, in its own transaction.
            Using trans = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction
                Dim bt = CType(trans.GetObject(HostApplicationServices.WorkingDatabase.BlockTableId, OpenMode.ForRead), BlockTable)
                ' Open the Block table record Model space for write
                Dim btr = CType(trans.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)
                ' Curves are appended in list order, so the root from DrawCurve is added first.
                For Each Dcur In AllObjs
                    btr.AppendEntity(Dcur)
                    trans.AddNewlyCreatedDBObject(Dcur, True)
                Next
                ' The id is read after AppendEntity, once the curve belongs to the database.
                Hinh6Canh = AllObjs(0).ObjectId
                ' Committing keeps all appended curves; a failure before this line leaves none of
                ' them in the drawing.
                trans.Commit()
            End Using
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try

    End Function

End Class
