Imports System.Runtime.CompilerServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports vallavan.HinhKhoi3d
Imports vallavan.Tao_Thep
Imports vallavan.sxBasic

''' <summary>
''' Commands and shared helpers that draw a Khoi3d shape as a tagged outline (plan, elevation or
''' section) and read such outlines back.
''' </summary>
Public Class cmd_Khoi3D

    ''' <summary>
    ''' Draws a box from L1, L2 and H with the drawing's lower-left at (x0, y0) on layer lays;
    ''' mbmdmc picks the view.
    ''' </summary>
    Public Shared Function HinhHopChuNhat(x0 As Double, y0 As Double, Strings As String, lays As String,
                              L1 As Double, L2 As Double, H As Double, Optional mbmdmc$ = "MB", Optional KH As String = "KiHieu", Optional SL As Double = 1, Optional SLA As Double = 1, Optional TenCauKien As String = "TENCK", Optional SLCauKien As Double = 1) As ObjectId
        HinhHopChuNhat = Nothing

        Dim LoaiKhoi As Khoi3dType = Khoi3dType.HinhHopChuNhat

        ' Only AutoCAD runtime exceptions are caught and dropped. Others reach the caller, such as
        ' a null reference when TryCast gives Nothing because the drawn object is not a Curve.
        Try
            Dim Khoi3d As New Khoi3d With {.Block = LoaiKhoi.ToString, .LoaiKhoi = LoaiKhoi}

            Khoi3d.CauKien = TenCauKien
            ' CInt rounds halves to the even integer (2.5 becomes 2, 3.5 becomes 4). It throws
            ' OverflowException outside the Int32 range, which the catch below does not handle.
            Khoi3d.SLCauKien = CInt(SLCauKien)
            Khoi3d.Name = TenCauKien
            Khoi3d.SH = KH
            Khoi3d.SL1 = CInt(SL)
            Khoi3d.SLA = CInt(SLA)
            Khoi3d.L1 = L1
            Khoi3d.L2 = L2
            Khoi3d.H = H


            Dim AllObjs As New List(Of Curve)
            Using EDs.DOC.LockDocument
                ' "md" is tested before "mc", and any other value of mbmdmc draws the plan view.
                If mbmdmc.Any("md") Then
                    Dim Dcurve = TryCast(Khoi3d.DrawMBMC(True), Curve)
                    ' The move puts the lower-left corner of the bounding box on (x0, y0). For
                    ' example, bounds starting at (-100, -50) with x0 = 1000 and y0 = 2000 give a
                    ' move of (1100, 2050).
                    Dcurve.TransformBy(Matrix3d.Displacement(Dcurve.Bounds.Value.MinPoint.GetVectorTo(New Point3d(x0, y0, 0))))
                    Tbls.SetLayer(Dcurve, lays)
                    Khoi3d.SaveTo(Dcurve)
                    ' The xdata's application name and first string are the same TCT.MD tag,
                    ' followed by Strings.
                    Xdatas.AddXdata(Dcurve, "MIVELIA.HK3.TCT.MD", {"MIVELIA.HK3.TCT.MD", Strings})
                    AllObjs.Add(Dcurve)
                ElseIf mbmdmc.Any("mc") Then
                    Dim Dcurve = TryCast(Khoi3d.DrawMBMC(False), Curve)
                    Dcurve.TransformBy(Matrix3d.Displacement(Dcurve.Bounds.Value.MinPoint.GetVectorTo(New Point3d(x0, y0, 0))))
                    Tbls.SetLayer(Dcurve, lays)
                    Khoi3d.SaveTo(Dcurve)
                    ' The section view is tagged TCT.MC in the same layout as the elevation.
                    Xdatas.AddXdata(Dcurve, "MIVELIA.HK3.TCT.MC", {"MIVELIA.HK3.TCT.MC", Strings})
                    AllObjs.Add(Dcurve)
                Else
                    AllObjs = Khoi3d.DrawCurve()
                    Dim RootObj = AllObjs(0)
                    ' Only the first curve's bounds set the move, and the same matrix is applied
                    ' to every curve so the views keep their relative positions. Curves lying
                    ' outside the first curve's box stay outside it after the move.
                    Dim Mtrix = Matrix3d.Displacement(RootObj.Bounds.Value.MinPoint.GetVectorTo(New Point3d(x0, y0, 0)))
                    For Each Dcurve In AllObjs
                        Dcurve.TransformBy(Mtrix)
                    Next
                    ' Only the first curve gets the layer, the saved data and the xdata; the other
                    ' curves keep what DrawCurve gave them.
                    Tbls.SetLayer(RootObj, lays)
                    Khoi3d.SaveTo(RootObj)
                    ' In plan view, the tag TCT.MB goes on the first curve only.
                    Xdatas.AddXdata(RootObj, "MIVELIA.HK3.TCT.MB", {"MIVELIA.HK3.TCT.MB", Strings})
                End If

            End Using
            AllObjs.ToDatabase
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try

    End Function

    ''' <summary>
    ''' Draws a footing from the B, L and H sizes, placed and tagged the same way as HinhHopChuNhat.
    ''' </summary>
    Public Shared Function HinhMong(x0 As Double, y0 As Double, Strings As String, lays As String,
                              B1 As Double, B2 As Double, B3 As Double,
        L1 As Double, L2 As Double, L3 As Double,
        H1 As Double, H2 As Double,
                              Optional mbmdmc$ = "MB", Optional KH As String = "KiHieu", Optional SL As Double = 1, Optional SLA As Double = 1, Optional TenCauKien As String = "TENCK", Optional SLCauKien As Double = 1) As ObjectId
        HinhMong = Nothing

        Dim LoaiKhoi As Khoi3dType = Khoi3dType.HinhMong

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
            Khoi3d.L3 = L3
            Khoi3d.B1 = B1
            Khoi3d.B2 = B2
            Khoi3d.B3 = B3
            Khoi3d.H1 = H1
            Khoi3d.H2 = H2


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
            AllObjs.ToDatabase
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try

    End Function

    ''' <summary>
    ''' Draws a single footing including the V1 to V4 values; SLA is derived rather than taken from
    ''' the argument.
    ''' </summary>
    Public Shared Function HinhMongDon(x0 As Double, y0 As Double, Strings As String, lays As String,
                              B1 As Double, B2 As Double, B3 As Double,
        L1 As Double, L2 As Double, L3 As Double,
        H1 As Double, H2 As Double, H3 As Double,
        v1 As Double, v2 As Double, v3 As Double, v4 As Double,
                              mbmdmc$, KH As String, SL As Double, SLA As Double, TenCauKien As String, SLCauKien As Double) As ObjectId
        HinhMongDon = Nothing

        Dim LoaiKhoi As Khoi3dType = Khoi3dType.HinhMongDon

        Try
            Dim Khoi3d As New Khoi3d With {.Block = LoaiKhoi.ToString, .LoaiKhoi = LoaiKhoi}


            Khoi3d.CauKien = TenCauKien
            Khoi3d.SLCauKien = CInt(SLCauKien)
            Khoi3d.Name = TenCauKien
            Khoi3d.SH = KH
            Khoi3d.SL1 = CInt(SL)
            ' The SLA argument is not used here. SLA is SL times the member count from
            ' Maths.CInt(SLCauKien, 1); for example, SL = 2 and SLCauKien = 3 give SLA = 6.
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
            AllObjs.ToDatabase
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try

    End Function

    ''' <summary>
    ''' Draws a strip footing from the B, L and H sizes through the single-footing type.
    ''' </summary>
    Public Shared Function HinhMongBang(x0 As Double, y0 As Double, Strings As String, lays As String,
                              B1 As Double, B2 As Double, B3 As Double,
        L1 As Double, L2 As Double, L3 As Double,
        H1 As Double, H2 As Double, H3 As Double,
                              mbmdmc$, KH As String, SL As Double, SLA As Double, TenCauKien As String, SLCauKien As Double) As ObjectId
        HinhMongBang = Nothing

        ' Strip footings are recorded under the HinhMongDon type, with V1 to V4 set to zero below.
        Dim LoaiKhoi As Khoi3dType = Khoi3dType.HinhMongDon

        Try
            Dim Khoi3d As New Khoi3d With {.Block = LoaiKhoi.ToString, .LoaiKhoi = LoaiKhoi}

            Khoi3d.CauKien = TenCauKien
            Khoi3d.SLCauKien = CInt(SLCauKien)
            Khoi3d.Name = TenCauKien
            Khoi3d.SH = KH
            Khoi3d.SL1 = CInt(SL)
            ' As in HinhMongDon, the SLA argument is ignored and SLA is SL times the member count.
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
            AllObjs.ToDatabase
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try

    End Function


    ''' <summary>
    ''' Draws a cylinder from diameter D and height H, placed and tagged like the other shapes.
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
            AllObjs.ToDatabase
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try

    End Function

    ''' <summary>
    ''' Draws a five-sided prism. Unlike the shapes above, it adds the curves through its own
    ''' transaction so it can return the first curve's id.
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
            ' The curves are appended to model space here so their ids exist and one can be
            ' returned. Without Commit, the new entities are discarded when the transaction is
            ' disposed.
            Using trans = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction
                Dim bt = CType(trans.GetObject(HostApplicationServices.WorkingDatabase.BlockTableId, OpenMode.ForRead), BlockTable)
                ' Open the Block table record Model space for write
                Dim btr = CType(trans.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)
                For Each Dcur In AllObjs
                    btr.AppendEntity(Dcur)
                    trans.AddNewlyCreatedDBObject(Dcur, True)
                Next
                ' An entity has a database ObjectId only after AppendEntity, so this value
                ' replaces the ones set inside the branches above.
                Hinh5Canh = AllObjs(0).ObjectId
                trans.Commit()
            End Using
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try

    End Function

    ''' <summary>
    ''' Draws a six-sided prism and returns the first curve's id, like Hinh5Canh.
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
            ' Same direct append as in Hinh5Canh, so the first curve's id can be returned.
            Using trans = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction
                Dim bt = CType(trans.GetObject(HostApplicationServices.WorkingDatabase.BlockTableId, OpenMode.ForRead), BlockTable)
                ' Open the Block table record Model space for write
                Dim btr = CType(trans.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)
                For Each Dcur In AllObjs
                    btr.AppendEntity(Dcur)
                    trans.AddNewlyCreatedDBObject(Dcur, True)
                Next
                Hinh6Canh = AllObjs(0).ObjectId
                trans.Commit()
            End Using
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try

    End Function

    ''' <summary>
    ''' Draws a fixed six-sided prism in plan view, on layer LA.TC, at a picked point.
    ''' </summary>
    <CommandMethod("VEKHOI_SXCAD")>
    Sub ve_khoi3d_test()
        ChonDiemChen(Point3d.Origin, pt, "Chọn vị trí đặt khối...")
        If SYS_GET_OUT2 = True Then Exit Sub
        Using EDs.DOC.LockDocument

            Hinh6Canh(pt.X, pt.Y, "Lưu chuỗi HTT", "LA.TC", 200, 300, 400,
                 10, 20, 30, 40,
                "MB", mdl_khoi3Ds.Khoi3dMongCoc6Canh)

        End Using
    End Sub

    ''' <summary>
    ''' Reads the selected tagged outlines, merges equal shapes, prints each one's values, and
    ''' redraws the merged set as single footings above a picked point.
    ''' </summary>
    <CommandMethod("DOCKHOI_SXCAD")>
    Sub doc_khoi3d_test()
        '$$ Chọn đối tượng đã được tạo thành KHOI3d (ktra Object Data)
        Dim Tths = Tao_Thep.EDs.Select(EDs.ED, 0, "*POLYLINE", -3, 1001, "MIVELIA.HK3.TTH")
        ' With no tagged outline selected, the command ends before asking for a point; Tths(0)
        ' below relies on this check.
        If Tths.Count = 0 Then Exit Sub

        '$$ Chọn tất cả đối tượng khác của KHOI3D  (objectdata chứa [MIVELIA.HK3])
        Dim TCT = Tao_Thep.EDs.SelectAll(EDs.ED, 0, "*POLYLINE", -3, 1001, "MIVELIA.HK3.TCT")
        '$$ Chọn điểm chèn

        mdl_ve.ChonDiemChen(Point3d.Origin, pt, "Chọn vị trí đặt khối...")
        If SYS_GET_OUT2 = True Then Exit Sub

        Dim doc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Using doc.LockDocument

            '$$ Lần lượt đọc khối
            Using Trans = Curs.StartTransaction(Tths(0).Database)
                Dim All_TCT = MIVELIA_Clone.MIVELIA.Clone(Of Curve)(TCT, Nothing)
                Dim All_Tths As New List(Of Khoi3d)
                For Each IdTh In Tths
                    Dim TT = TryCast(Trans.GetObject(IdTh, OpenMode.ForRead, False, True), Polyline)
                    If TT.IsNN Then
                        ' Each outline is paired with the first curve in All_TCT whose bounds'
                        ' MiddleCenter lies inside the outline's bounds. With several such curves
                        ' only the first counts, and with none, Nothing goes to ReadFrom.
                        Dim ChInsidePoly = All_TCT.FirstOrDefault(Function(x) Inside(x.Bounds.Value.MiddleCenter, TT.Bounds.Value))
                        Dim K3d = Khoi3d.ReadFrom(TT, ChInsidePoly, True, True)
                        ' Results that are Nothing, have no Block name, or have a type not in
                        ' SupportSteelDrawing are dropped without a message.
                        If K3d IsNot Nothing AndAlso
                            Not String.IsNullOrEmpty(K3d.Block) AndAlso
                            Khoi3d.SupportSteelDrawing.Contains(K3d.LoaiKhoi) Then

                            All_Tths.Add(K3d)
                            EDs.ED.WriteMessage(K3d.ToString)
                            EDs.ED.WriteMessage(vbCrLf)

                            For Each R In Khoi3d.BlockTH(K3d.LoaiKhoi)
                                ' GetProperty returns Nothing for a name that is not a public
                                ' property of Khoi3d, and GetValue then throws, so every name in
                                ' BlockTH must match a property.
                                EDs.ED.WriteMessage(vbTab & R & "=" & K3d.GetType.GetProperty(R).GetValue(K3d))
                            Next
                            EDs.ED.WriteMessage(vbCrLf)
                        End If
                    End If
                Next

                ' Shapes are merged in reading order, so the first outline of each group decides
                ' its position in the redraw.
                Dim DictM_M3d As New List(Of Khoi3d)
                If All_Tths.Count > 0 Then
                    For Each M In All_Tths
                        ' Eq decides which shapes count as the same. The first one found stays in
                        ' the list and takes the summed SL1 and SLA, so its GhiChu and other
                        ' fields are kept. For example, three equal footings read with SL1 = 1, 2,
                        ' 1 leave one entry with SL1 = 4.
                        Dim MM = DictM_M3d.FirstOrDefault(Function(x) x.Eq(M))
                        If MM Is Nothing Then
                            DictM_M3d.Add(M)
                        Else
                            MM.SL1 += M.SL1
                            MM.SLA += M.SLA
                        End If
                    Next
                End If
                If DictM_M3d.Count > 0 Then
                    ' Every merged shape is redrawn as a HinhMongDon section ("MD") whatever its
                    ' LoaiKhoi was. SLCauKien is passed as 1, so HinhMongDon rebuilds SLA from
                    ' SL1, and the summed M.SLA passed here is not used.
                    For Each M In DictM_M3d
                        ' Each shape is stacked above pt by its list index times its own height
                        ' plus 1000. For example, a shape at index 2 with H1+H2+H3 = 1500 lands at
                        ' pt.Y + 2 × 2500 = pt.Y + 5000.
                        HinhMongDon(pt.X, pt.Y + DictM_M3d.IndexOf(M) * (M.H1 + M.H2 + M.H3 + 1000),
                                     M.GhiChu, "LA.TC", M.B1, M.B2, M.B3,
                                     M.L1, M.L2, M.L3, M.H1, M.H2, M.H3,
                                     M.V1, M.V2, M.V3, M.V4, "MD", mdl_khoi3Ds.Khoi3dMongDon, M.SL1, M.SLA, "TENCK", 1)

                        MsgBox(M.GhiChu)
                    Next
                End If
                Trans.Commit()
            End Using

        End Using
    End Sub


End Class
