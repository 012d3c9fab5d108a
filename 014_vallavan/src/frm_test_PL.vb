' Lets the user pick a point and draws a fixed 3000 by 500 four-vertex polyline offset by it in
' model space, then saves a fixed SteelInfor record onto it. PLL opens the form modally, the
' button hides it for picking, and Add_PL4_xdata writes everything in one transaction.
Imports System.Data.SqlClient
Imports Autodesk.AutoCAD.ApplicationServices
Imports System.Drawing.Printing
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.GraphicsInterface
Imports Autodesk.AutoCAD.Windows

Public Class frm_test_PL
    <CommandMethod("PLL")> _
    Public Sub frm_test_pl()
        Using frm As New frm_test_PL
            Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(frm)
        End Using
    End Sub

    Private Sub btn_ve_PLL_Click(sender As Object, e As EventArgs) Handles btn_ve_PLL.Click
        ' Hidden so the user can pick in the drawing; it is shown again only when SYS_GET_OUT2 is
        ' set.
        Me.Hide()
        Call ChonDiemChen(Point3d.Origin, pt, New String() {"Chọn điểm đặt..."})
        If SYS_GET_OUT2 Then
            Me.Show()
            Exit Sub
        Else
            ' CInt rounds to nearest, ties to even: a pick at (100.6, 200.4) gives (101, 200), so
            ' the corners land at (101,200), (101,700), (3101,700), (3101,200).
            Dim x As Integer = CInt(pt.X)
            Dim y As Integer = CInt(pt.Y)
            Call Add_PL4_xdata(0, 0, 0, 500, 3000, 500, 3000, 0, "LA.TC", 1, False, x, y)


        End If
    End Sub

 
    ''' <summary>
    ''' Each vertex is its relative coordinate plus (x0, y0); daypoly sets the width at vertex index
    ''' 3 only.
    ''' </summary>
    Sub Add_PL4_xdata(x1 As Integer, y1 As Integer, x2 As Integer, y2 As Integer, x3 As Integer, y3 As Integer, x4 As Integer, y4 As Integer, lays As String, daypoly As Integer, KhepKin As Boolean, x0 As Integer, y0 As Integer)
        Try
            Dim doc As Document
            doc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            Dim db As Database = doc.Database
            ' Only AutoCAD runtime exceptions are caught; one thrown before Commit leaves the
            ' transaction uncommitted, so the polyline is discarded, and other exception types
            ' reach the caller.
            Using tr As Transaction = db.TransactionManager.StartTransaction()
                Dim bt As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
                Dim btr As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                Dim Objpoly As New Polyline

                Objpoly.SetDatabaseDefaults()
                Objpoly.AddVertexAt(0, New Point2d(x1 + x0, y1 + y0), 0, 0, 0)
                Objpoly.AddVertexAt(1, New Point2d(x2 + x0, y2 + y0), 0, 0, 0)
                Objpoly.AddVertexAt(2, New Point2d(x3 + x0, y3 + y0), 0, 0, 0)
                Objpoly.AddVertexAt(3, New Point2d(x4 + x0, y4 + y0), 0, 0, 0)
                Objpoly.SetStartWidthAt(3, daypoly) : Objpoly.SetEndWidthAt(3, daypoly)
                Objpoly.Layer = lays
                Objpoly.Closed = KhepKin
                btr.AppendEntity(Objpoly)
                tr.AddNewlyCreatedDBObject(Objpoly, True) ''''dua doi tuong moi vao menh menh de

                Dim imf1 As New Tao_Thep.SteelInfor

                Dim st = "TH.2"
                imf1.Block = st
                imf1.Key = st.Replace(".", "_")
                imf1.CauKien = "COT"
                imf1.SLA = 30
                imf1.SH = 1
                imf1.DK = 18
                imf1.SL1 = 10
                imf1.L2 = 200
                imf1.DAI = 200
                ' The returned value, as a string, replaces the initial 200.
                imf1.DAI = Tao_Thep.SteelInfor.Hieu_Chinh_Chieu_Daitk(Tao_Thep.Maths.ToDouble(imf1.DAI, 0), CDec(Tao_Thep.Maths.ToDouble(imf1.DK, 0))).ToString
                ' Runs after the polyline is in the database and before Commit, inside the same
                ' transaction.
                imf1.SaveTo(Objpoly)
                tr.Commit()
            End Using
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            MsgBox("Err Pline", vbExclamation, "Thông báo!")
        End Try
    End Sub

End Class
