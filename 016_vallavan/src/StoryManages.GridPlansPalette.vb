Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Windows
Imports Autodesk.AutoCAD.ApplicationServices.Core

Imports vallavan.Mat_Bang_Dam
Imports vallavan.Acad_Utils
Imports vallavan.Mat_Bang_Dam.EDs
Imports vallavan.Shop_Thep_Dam
Imports AcApp = Autodesk.AutoCAD.ApplicationServices.Core.Application


''' <summary>
''' The parts of StoryManages that read the plans (Mat_Bang_Dam.Plan) and the 3D palette (Tao3DWPF), moved here from StoryManages.vb.
''' </summary>
Partial Module StoryManages
    Public Function GetGridPlans(ed As Editor) As List(Of Plan)
        Dim plans As New List(Of Plan)
        ' "*LINE" is a wildcard on the entity type, filtered to the grid layer LA_TRUC.
        Dim ids = SelectAll(ed, 0, "*LINE",
                    8, LA_TRUC)
        Using Curs.Document.LockDocument
            Using tr = Curs.Start(Nothing)
                Try
                    Dim cvs = ids.Select(Function(id) TryCast(tr.GetObject(id, OpenMode.ForRead), Curve)).
                            Where(Function(cv) Length(cv) > 500)
                    Dim curveList = cvs.ToList

                    ' Curves are grouped with a distance of 50, and groups with fewer than three
                    ' curves do not become plans.
                    Dim gr = GroupObjects.GroupByDist(curveList, 50)
                    For Each grCurves In gr
                        If grCurves.Count < 3 Then
                            Continue For
                        End If
                        Dim newPlan = New Plan With {
                            .Grids = grCurves,
                            .Extents = GetExtents(grCurves)
                        }
                        newPlan.Grids = grCurves
                        plans.Add(newPlan)
                    Next
                Catch ex As System.Exception
                End Try
                ' An exception stops the scan silently, and plans added before it are still
                ' returned.
                tr.Commit()
            End Using
        End Using
        Return plans
    End Function

End Module


Public Class Tao3DPaletteSet
    Inherits PaletteSet

    ''' <summary>
    ''' Shared, so the saved visibility is common to all instances.
    ''' </summary>
    Private Shared wasVisible As Boolean = False

    Public Sub New()
        MyBase.New("vallaVan_3D_Manager", "VALLAVAN3D_ID", New Guid("4253982A-729A-1FDE-8F69-82149DEAA2AC"))
        MinimumSize = New System.Drawing.Size(500, 600)
        ' The visual is added inside this Using block, so the SysVarChanger is disposed right
        ' after it.
        Using acSSM As SysVarChanger = New SysVarChanger("SSMPOLLRATE", 0)
            AddVisual("Tạo 3D VALLAVAN Manager", New Tao3DWPF(), True)
        End Using

        Dim CurrentDoc As Autodesk.AutoCAD.ApplicationServices.DocumentCollection =
        Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager
        ' Visibility is saved before a document is deactivated or created, and restored after
        ' activation or creation.
        AddHandler CurrentDoc.DocumentToBeDeactivated,
        Sub(s, e)
            wasVisible = Me.Visible 'Luu Visible hien tai
            ' When only one document is open, the palette is hidden as it is deactivated.
            If CurrentDoc.Count = 1 Then Me.Visible = False 'Neu den DOC cuoi, set Visible = False
        End Sub
        AddHandler CurrentDoc.DocumentActivated,
        Sub(s, e)
            ' With no active document, the palette stays hidden whatever was saved.
            Me.Visible = e.Document IsNot Nothing AndAlso wasVisible 'Neu xoa DOC va chuyen sang DOC khac, phuc hoi Visible
        End Sub
        AddHandler CurrentDoc.DocumentCreated,
        Sub(s, e)
            Me.Visible = wasVisible 'phuc hoi Visible khi mo them DOC khac
        End Sub
        AddHandler CurrentDoc.DocumentCreateStarted,
        Sub(s, e)
            wasVisible = Me.Visible 'Luu Visible hien tai
        End Sub
    End Sub

End Class

Public Class MyCommands3d
    ''' <summary>
    ''' One palette set is shared by all documents and is built on the first run of the command.
    ''' </summary>
    Public Shared _myTao3DPaletteSet As Tao3DPaletteSet = Nothing
    Public Shared _Tao3DWPF As Tao3DWPF = Nothing

    <CommandMethod("T3D_VALLAVAN")>
    Public Shared Sub T3D_VALLAVAN()
        Try
            If _myTao3DPaletteSet Is Nothing Then
                _myTao3DPaletteSet = New Tao3DPaletteSet()
            End If
            _myTao3DPaletteSet.Visible = True
            ' Activate(0) is called only when at least one palette exists.
            If _myTao3DPaletteSet.Count > 0 Then
                _myTao3DPaletteSet.Activate(0)
            End If
        Catch ex As System.Exception
            Dim ed = Application.DocumentManager.MdiActiveDocument.Editor
            ed.WriteMessage(vbLf & "Lỗi vallavan: " + ex.Message)
        End Try
    End Sub
End Class
