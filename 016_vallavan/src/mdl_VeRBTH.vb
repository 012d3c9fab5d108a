' Adds entities to the model space of the active AutoCAD drawing. Add_TK_Ex inserts a block
' reference named "TH." followed by a number and fills its attribute references from positional
' arguments. AddPL12, AddPL20 and AddP_L23 each build a lightweight polyline from a fixed number
' of vertices (12, 20 or 23), shifted by a base point. Every routine opens its own transaction,
' reads the block table, opens model space for write, appends and registers the new entity, then
' commits. No state is shared between calls, so they can run in any order. The polyline routines
' catch any exception and show a message box, while Add_TK_Ex lets exceptions reach the caller,
' and the uncommitted transaction is then disposed, which discards the insert.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AutoCAD.Interop.Common
Imports Microsoft.Office.Interop
Imports Autodesk.AutoCAD.ApplicationServices
Imports autocad = Autodesk.AutoCAD.ApplicationServices.Application
Imports System.Drawing
Imports System.Runtime.InteropServices
Imports System.Math
Imports Autodesk.Windows
Imports Autodesk.AutoCAD.Windows
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Windows.Forms
Imports Autodesk.AutoCAD.Windows.Data

Partial Module mdl_ve
#Region "--------1. chữ-------"
    ''' <summary>
    ''' Parameters are untyped, so they arrive as Object and are converted late-bound: the insertion
    ''' point is (X, Y, 0), and each remaining argument is written into the attribute whose tag has
    ''' the same name.
    ''' </summary>
    Public Sub Add_TK_Ex(X, Y, tkID, SH, L1, L2, L3, L4, L5, L6, L7, M, R, D, H, DK, DAI, SL1, SLA, DT, TL)

        Dim dwg As Document = autocad.DocumentManager.MdiActiveDocument
        Dim db As Database = dwg.Database
        Using tr As Transaction = db.TransactionManager.StartTransaction()
            ' Get the block table from the drawing
            Dim bt As BlockTable
            bt = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
            Dim btr As BlockTableRecord
            btr = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

            ' The block name is built from tkID + 1, so tkID 0 selects "TH.1" and tkID 4 selects
            ' "TH.5". That definition must already exist in the drawing's block table, or this
            ' lookup throws before anything is added.
            Dim idBlock As ObjectId = bt("TH." & (tkID + 1).ToString.Trim)
            Dim blkRef As New BlockReference(New Point3d(X, Y, 0), idBlock)
            ' The layer name comes from LA_TEXT(); the attribute references created below take
            ' their properties from their definitions through SetAttributeFromBlock.
            blkRef.Layer = LA_TEXT()

            ' The reference is appended to model space here, but it is registered with the
            ' transaction only after the attribute loop.
            btr.AppendEntity(blkRef)

            Dim idBtr As BlockTableRecord

            ' The loop walks every entity of the block definition, and only attribute definitions
            ' produce attribute references, so a block without any gets a bare reference.
            idBtr = tr.GetObject(blkRef.BlockTableRecord, OpenMode.ForWrite)
            For Each idObj As ObjectId In idBtr
                Dim ent As Entity = tr.GetObject(idObj, OpenMode.ForWrite)
                ' This matches the exact runtime type name, so only entities whose class is
                ' exactly AttributeDefinition are turned into attributes.
                If ent.GetType().Name() = "AttributeDefinition" Then
                    Dim attDef As AttributeDefinition = ent

                    ' Create a new AttributeReference
                    Dim attRef As New AttributeReference()
                    ' Set the properties of the AttributeReference according
                    ' to the AttributeDefinition
                    attRef.SetAttributeFromBlock(attDef, blkRef.BlockTransform)
                    ' Tags are compared case-sensitively against the fixed set SH, L1–L7, M, R, D,
                    ' H, DK, DAI, SL1, SLA, DT and TL. A definition whose tag matches none of them
                    ' keeps the default text copied by SetAttributeFromBlock.
                    If attRef.Tag = "SH" Then
                        attRef.TextString = SH
                    End If
                    If attRef.Tag = "L1" Then
                        attRef.TextString = L1
                    End If
                    If attRef.Tag = "L2" Then
                        attRef.TextString = L2
                    End If
                    If attRef.Tag = "L3" Then
                        attRef.TextString = L3
                    End If

                    If attRef.Tag = "L4" Then
                        attRef.TextString = L4
                    End If
                    If attRef.Tag = "L5" Then
                        attRef.TextString = L5
                    End If
                    If attRef.Tag = "L6" Then
                        attRef.TextString = L6
                    End If
                    If attRef.Tag = "L7" Then
                        attRef.TextString = L7
                    End If

                    If attRef.Tag = "M" Then
                        attRef.TextString = M
                    End If
                    If attRef.Tag = "R" Then
                        attRef.TextString = R
                    End If
                    If attRef.Tag = "D" Then
                        attRef.TextString = D
                    End If
                    If attRef.Tag = "H" Then
                        attRef.TextString = H
                    End If
                    If attRef.Tag = "DK" Then
                        attRef.TextString = DK
                    End If
                    If attRef.Tag = "DAI" Then
                        attRef.TextString = DAI
                    End If
                    If attRef.Tag = "SL1" Then
                        attRef.TextString = SL1
                    End If
                    If attRef.Tag = "SLA" Then
                        attRef.TextString = SLA
                    End If
                    If attRef.Tag = "DT" Then
                        ' DT is rounded to two decimals and then implicitly turned into text using
                        ' the current culture, so 12.3456 shows as "12.35" and 12.5 shows as
                        ' "12.5", with no padding to two places. Math.Round rounds half to even by
                        ' default.
                        attRef.TextString = Math.Round(DT, 2)
                    End If
                    If attRef.Tag = "TL" Then
                        ' TL gets the same two-decimal rounding and text conversion as DT.
                        attRef.TextString = Math.Round(TL, 2)
                    End If
                    ' Add the AttributeReference to the BlockReference
                    blkRef.AttributeCollection.AppendAttribute(attRef)
                    ' Each new attribute reference is registered so that it is committed together
                    ' with its block reference.
                    tr.AddNewlyCreatedDBObject(attRef, True)

                End If
            Next
            ' The block reference is registered only now, after all its attributes were attached,
            ' and the commit that follows writes the reference and its attributes together.
            tr.AddNewlyCreatedDBObject(blkRef, True)
            tr.Commit()

        End Using

    End Sub
    ''' <summary>
    ''' Vertex n is placed at (xn + x0, yn + y0); for example, x1 = 10, y1 = 5 with x0 = 100, y0 =
    ''' 200 gives (110, 205). Coordinates are Integers, and every vertex gets bulge 0 and widths 0,
    ''' so all segments start out straight and thin.
    ''' </summary>
    Sub AddPL12(x1 As Integer, y1 As Integer, x2 As Integer, y2 As Integer, x3 As Integer, y3 As Integer _
         , x4 As Integer, y4 As Integer, x5 As Integer, y5 As Integer _
         , x6 As Integer, y6 As Integer, x7 As Integer, y7 As Integer _
         , x8 As Integer, y8 As Integer, x9 As Integer, y9 As Integer _
         , x10 As Integer, y10 As Integer, x11 As Integer, y11 As Integer, x12 As Integer, y12 As Integer,
                lays As String, daypoly As Integer, KhepKin As Boolean, x0 As Integer, y0 As Integer)
        Try
            Dim dwg As Document = autocad.DocumentManager.MdiActiveDocument
            Dim db As Database = dwg.Database


            Using tr As Transaction = db.TransactionManager.StartTransaction()
                Dim bt As BlockTable
                bt = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
                Dim btr As BlockTableRecord
                btr = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                Dim ply As New Polyline

                ply.SetDatabaseDefaults()
                ply.AddVertexAt(0, New Point2d(x1 + x0, y1 + y0), 0, 0, 0)
                ply.AddVertexAt(1, New Point2d(x2 + x0, y2 + y0), 0, 0, 0)
                ply.AddVertexAt(2, New Point2d(x3 + x0, y3 + y0), 0, 0, 0)
                ply.AddVertexAt(3, New Point2d(x4 + x0, y4 + y0), 0, 0, 0)
                ply.AddVertexAt(4, New Point2d(x5 + x0, y5 + y0), 0, 0, 0)
                ply.AddVertexAt(5, New Point2d(x6 + x0, y6 + y0), 0, 0, 0)
                ply.AddVertexAt(6, New Point2d(x7 + x0, y7 + y0), 0, 0, 0)
                ply.AddVertexAt(7, New Point2d(x8 + x0, y8 + y0), 0, 0, 0)
                ply.AddVertexAt(8, New Point2d(x9 + x0, y9 + y0), 0, 0, 0)
                ply.AddVertexAt(9, New Point2d(x10 + x0, y10 + y0), 0, 0, 0)
                ply.AddVertexAt(10, New Point2d(x11 + x0, y11 + y0), 0, 0, 0)
                ply.AddVertexAt(11, New Point2d(x12 + x0, y12 + y0), 0, 0, 0)

                ' Only the segment that starts at vertex index 11, the last vertex, gets width
                ' daypoly. When KhepKin is True, that is the closing segment from the twelfth
                ' point back to the first; when the polyline is open, no segment starts there.
                ' Every other segment keeps width 0.
                ply.SetStartWidthAt(11, daypoly)
                ply.SetEndWidthAt(11, daypoly)
                ' The layer named by lays has to exist in the drawing; a failure here or in any
                ' step above is caught below before the commit.
                ply.Layer = lays
                ply.Closed = KhepKin
                btr.AppendEntity(ply)
                tr.AddNewlyCreatedDBObject(ply, True)
                tr.Commit()

            End Using
        Catch ex As System.Exception
            ' The exception details are not shown. Because the transaction was not committed, the
            ' partly built polyline is discarded, and the caller gets no signal beyond this
            ' message box.
            MsgBox("Err Pline", MsgBoxStyle.Exclamation, "Thông báo!")
        End Try


    End Sub
#End Region


#Region "--------17. Sub add 20 polyline-------"
    ''' <summary>
    ''' Works like AddPL12, but takes Double coordinates and width, 20 vertices, and an optional
    ''' ResultBuffer used as extended data on the new polyline.
    ''' </summary>
    Sub AddPL20(x1 As Double, y1 As Double, x2 As Double, y2 As Double, x3 As Double, y3 As Double _
         , x4 As Double, y4 As Double, x5 As Double, y5 As Double _
         , x6 As Double, y6 As Double, x7 As Double, y7 As Double _
         , x8 As Double, y8 As Double, x9 As Double, y9 As Double _
         , x10 As Double, y10 As Double, x11 As Double, y11 As Double _
                , x12 As Double, y12 As Double, x13 As Double, y13 As Double _
         , x14 As Double, y14 As Double, x15 As Double, y15 As Double _
         , x16 As Double, y16 As Double, x17 As Double, y17 As Double _
         , x18 As Double, y18 As Double, x19 As Double, y19 As Double _
         , x20 As Double, y20 As Double,
                lays As String, daypoly As Double, KhepKin As Boolean, x0 As Double, y0 As Double, Optional rb As ResultBuffer = Nothing)
        Try
            Dim dwg As Document = autocad.DocumentManager.MdiActiveDocument
            Dim db As Database = dwg.Database
            Using tr As Transaction = db.TransactionManager.StartTransaction()
                Dim bt As BlockTable
                bt = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
                Dim btr As BlockTableRecord
                btr = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                Dim ply As New Polyline

                ply.SetDatabaseDefaults()
                ply.AddVertexAt(0, New Point2d(x1 + x0, y1 + y0), 0, 0, 0)
                ply.AddVertexAt(1, New Point2d(x2 + x0, y2 + y0), 0, 0, 0)
                ply.AddVertexAt(2, New Point2d(x3 + x0, y3 + y0), 0, 0, 0)
                ply.AddVertexAt(3, New Point2d(x4 + x0, y4 + y0), 0, 0, 0)
                ply.AddVertexAt(4, New Point2d(x5 + x0, y5 + y0), 0, 0, 0)
                ply.AddVertexAt(5, New Point2d(x6 + x0, y6 + y0), 0, 0, 0)
                ply.AddVertexAt(6, New Point2d(x7 + x0, y7 + y0), 0, 0, 0)
                ply.AddVertexAt(7, New Point2d(x8 + x0, y8 + y0), 0, 0, 0)
                ply.AddVertexAt(8, New Point2d(x9 + x0, y9 + y0), 0, 0, 0)
                ply.AddVertexAt(9, New Point2d(x10 + x0, y10 + y0), 0, 0, 0)
                ply.AddVertexAt(10, New Point2d(x11 + x0, y11 + y0), 0, 0, 0)
                ply.AddVertexAt(11, New Point2d(x12 + x0, y12 + y0), 0, 0, 0)
                ply.AddVertexAt(12, New Point2d(x13 + x0, y13 + y0), 0, 0, 0)
                ply.AddVertexAt(13, New Point2d(x14 + x0, y14 + y0), 0, 0, 0)
                ply.AddVertexAt(14, New Point2d(x15 + x0, y15 + y0), 0, 0, 0)
                ply.AddVertexAt(15, New Point2d(x16 + x0, y16 + y0), 0, 0, 0)
                ply.AddVertexAt(16, New Point2d(x17 + x0, y17 + y0), 0, 0, 0)
                ply.AddVertexAt(17, New Point2d(x18 + x0, y18 + y0), 0, 0, 0)
                ply.AddVertexAt(18, New Point2d(x19 + x0, y19 + y0), 0, 0, 0)
                ply.AddVertexAt(19, New Point2d(x20 + x0, y20 + y0), 0, 0, 0)

                ' daypoly is applied only to the segment starting at the twentieth vertex (index
                ' 19), which is drawn only when KhepKin closes the polyline.
                ply.SetStartWidthAt(19, daypoly)
                ply.SetEndWidthAt(19, daypoly)
                ply.Layer = lays
                ply.Closed = KhepKin
                ' XData is attached only when a buffer is passed; the application names it uses
                ' must already be registered in the drawing, or the assignment throws and the
                ' catch below discards the polyline.
                If rb IsNot Nothing Then
                    ply.XData = rb
                End If
                btr.AppendEntity(ply)
                tr.AddNewlyCreatedDBObject(ply, True)
                tr.Commit()

            End Using
        Catch ex As System.Exception
            MsgBox("Err Pline", MsgBoxStyle.Exclamation, "Thông báo!")
        End Try
    End Sub
#End Region
#Region "--------18. pline 23 đỉnh-------"
    ''' <summary>
    ''' Same procedure with 23 Integer vertices and optional extended data. Each xn + x0 is Integer
    ''' arithmetic, so a sum outside the Integer range raises an overflow exception, which is caught
    ''' like any other failure.
    ''' </summary>
    Sub AddP_L23(x1 As Integer, y1 As Integer, x2 As Integer, y2 As Integer, x3 As Integer, y3 As Integer _
         , x4 As Integer, y4 As Integer, x5 As Integer, y5 As Integer _
         , x6 As Integer, y6 As Integer, x7 As Integer, y7 As Integer _
         , x8 As Integer, y8 As Integer, x9 As Integer, y9 As Integer _
         , x10 As Integer, y10 As Integer, x11 As Integer, y11 As Integer _
                , x12 As Integer, y12 As Integer, x13 As Integer, y13 As Integer _
         , x14 As Integer, y14 As Integer, x15 As Integer, y15 As Integer _
         , x16 As Integer, y16 As Integer, x17 As Integer, y17 As Integer _
         , x18 As Integer, y18 As Integer, x19 As Integer, y19 As Integer _
         , x20 As Integer, y20 As Integer, x21 As Integer, y21 As Integer _
         , x22 As Integer, y22 As Integer, x23 As Integer, y23 As Integer,
                lays As String, daypoly As Integer, KhepKin As Boolean, x0 As Integer, y0 As Integer, Optional rb As ResultBuffer = Nothing)
        Try
            Dim dwg As Document = autocad.DocumentManager.MdiActiveDocument
            Dim db As Database = dwg.Database
            Using tr As Transaction = db.TransactionManager.StartTransaction()
                Dim bt As BlockTable
                bt = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
                Dim btr As BlockTableRecord
                btr = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                Dim ply As New Polyline

                ply.SetDatabaseDefaults()
                ply.AddVertexAt(0, New Point2d(x1 + x0, y1 + y0), 0, 0, 0)
                ply.AddVertexAt(1, New Point2d(x2 + x0, y2 + y0), 0, 0, 0)
                ply.AddVertexAt(2, New Point2d(x3 + x0, y3 + y0), 0, 0, 0)
                ply.AddVertexAt(3, New Point2d(x4 + x0, y4 + y0), 0, 0, 0)
                ply.AddVertexAt(4, New Point2d(x5 + x0, y5 + y0), 0, 0, 0)
                ply.AddVertexAt(5, New Point2d(x6 + x0, y6 + y0), 0, 0, 0)
                ply.AddVertexAt(6, New Point2d(x7 + x0, y7 + y0), 0, 0, 0)
                ply.AddVertexAt(7, New Point2d(x8 + x0, y8 + y0), 0, 0, 0)
                ply.AddVertexAt(8, New Point2d(x9 + x0, y9 + y0), 0, 0, 0)
                ply.AddVertexAt(9, New Point2d(x10 + x0, y10 + y0), 0, 0, 0)
                ply.AddVertexAt(10, New Point2d(x11 + x0, y11 + y0), 0, 0, 0)
                ply.AddVertexAt(11, New Point2d(x12 + x0, y12 + y0), 0, 0, 0)
                ply.AddVertexAt(12, New Point2d(x13 + x0, y13 + y0), 0, 0, 0)
                ply.AddVertexAt(13, New Point2d(x14 + x0, y14 + y0), 0, 0, 0)
                ply.AddVertexAt(14, New Point2d(x15 + x0, y15 + y0), 0, 0, 0)
                ply.AddVertexAt(15, New Point2d(x16 + x0, y16 + y0), 0, 0, 0)
                ply.AddVertexAt(16, New Point2d(x17 + x0, y17 + y0), 0, 0, 0)
                ply.AddVertexAt(17, New Point2d(x18 + x0, y18 + y0), 0, 0, 0)
                ply.AddVertexAt(18, New Point2d(x19 + x0, y19 + y0), 0, 0, 0)
                ply.AddVertexAt(19, New Point2d(x20 + x0, y20 + y0), 0, 0, 0)
                ply.AddVertexAt(20, New Point2d(x21 + x0, y21 + y0), 0, 0, 0)
                ply.AddVertexAt(21, New Point2d(x22 + x0, y22 + y0), 0, 0, 0)
                ply.AddVertexAt(22, New Point2d(x23 + x0, y23 + y0), 0, 0, 0)
                ' Width daypoly goes only to the segment starting at vertex index 22, the closing
                ' segment when KhepKin is True.
                ply.SetStartWidthAt(22, daypoly)
                ply.SetEndWidthAt(22, daypoly)
                ply.Layer = lays
                ply.Closed = KhepKin
                ' As in AddPL20, the polyline takes extended data only when rb is supplied.
                If rb IsNot Nothing Then
                    ply.XData = rb
                End If
                btr.AppendEntity(ply)
                tr.AddNewlyCreatedDBObject(ply, True)
                tr.Commit()

            End Using
        Catch ex As System.Exception
            ' The same message as in the other polyline routines, so a failure cannot be traced
            ' back to which routine raised it.
            MsgBox("Err Pline", MsgBoxStyle.Exclamation, "Thông báo!")
        End Try


    End Sub
#End Region
End Module
