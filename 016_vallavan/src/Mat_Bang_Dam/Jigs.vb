' Drags a set of database objects with the cursor through a CopyJig and reports where the user
' placed them. Both functions build the same JigPromptPointOptions from the message and optional
' keyword, pass them to Drag on the active document's editor, and read the result the same way:
' only an OK status writes the jig's dragPoint back into basePoint, and a keyword answer is copied
' into retkword. The second function also uses the incoming basePoint as the prompt's base point
' and shows a rectangular cursor, so callers must set basePoint before calling it.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Acap = Autodesk.AutoCAD.ApplicationServices.Core.Application

Namespace Mat_Bang_Dam
Module Jigs
    Function JigTranslation(source As DBObjectCollection, ByRef basePoint As Point3d, kword As String,
                         ByRef retkword As String, mes As String) As PromptStatus
        Dim doc = Acap.DocumentManager.MdiActiveDocument
        Dim ed = doc.Editor

        ' Stays None for every outcome except OK, so a keyword answer and a cancel both return
        ' None; callers tell them apart by whether retkword was filled.
        Dim psret As PromptStatus = PromptStatus.None

        Dim pm As String = vbLf & "Specify a point"
        If mes <> "" Then pm = mes
        Dim opt As New JigPromptPointOptions(pm)
        opt.UseBasePoint = False
        If kword <> "" Then opt.Keywords.Add(kword)
        opt.UserInputControls = (UserInputControls.NullResponseAccepted Or
                                  UserInputControls.Accept3dCoordinates)
        Dim myjig As New CopyJig(source, opt)
        Dim res As PromptResult = ed.Drag(myjig)
        If res.Status = PromptStatus.OK Then
            basePoint = myjig.dragPoint
            psret = res.Status
        ElseIf res.Status = PromptStatus.Keyword Then
            retkword = res.StringResult
        End If
        Return psret
    End Function

    Function JigTranslationWithBasePoint(source As DBObjectCollection, ByRef basePoint As Point3d, kword As String,
                         ByRef retkword As String, mes As String) As PromptStatus
        Dim doc = Acap.DocumentManager.MdiActiveDocument
        Dim ed = doc.Editor

        Dim psret As PromptStatus = PromptStatus.None

        Dim pm As String = vbLf & "Specify a point"
        If mes <> "" Then pm = mes
        Dim opt As New JigPromptPointOptions(pm)
        opt.BasePoint = basePoint
        opt.UseBasePoint = True
        opt.Cursor = CursorType.RectangularCursor
        If kword <> "" Then opt.Keywords.Add(kword)
        opt.UserInputControls = (UserInputControls.NullResponseAccepted Or
                                  UserInputControls.Accept3dCoordinates)

        Dim myjig As New CopyJig(source, opt)
        Dim res As PromptResult = ed.Drag(myjig)
        If res.Status = PromptStatus.OK Then
            basePoint = myjig.dragPoint
            psret = res.Status
        ElseIf res.Status = PromptStatus.Keyword Then
            retkword = res.StringResult
        End If
        Return psret
    End Function


End Module
End Namespace
