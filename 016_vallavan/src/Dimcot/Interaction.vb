' Thin wrappers around the active document's Editor prompts that hide the PromptStatus. A single
' pick returns ObjectId.Null and a selection returns an empty array whenever the user does not
' finish with OK. Each call reads MdiActiveDocument afresh, so it works on whichever drawing is
' active at that moment. The string overload of GetSelection builds a type-name filter and
' forwards it to the ParamArray overload.
Imports Autodesk.AutoCAD

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Namespace Dimcot
    Public Module Interaction

        Public ReadOnly Property ActiveEditor() As Editor
            Get
                Return Core.Application.DocumentManager.MdiActiveDocument.Editor
            End Get
        End Property

        Public Function GetEntity(message As String, allowedType As Type, Optional exactMatch As Boolean = True) As ObjectId

            Dim doc As Editor = Core.Application.DocumentManager.MdiActiveDocument.Editor

            Dim entityOpts = New PromptEntityOptions(message)
            entityOpts.SetRejectMessage("Allowed type: " & allowedType.Name)
            ' With exactMatch True only that exact class is accepted; False also lets derived
            ' classes through.
            entityOpts.AddAllowedClass(allowedType, exactMatch)

            Dim result As PromptEntityResult = doc.GetEntity(entityOpts)

            If result.Status = PromptStatus.OK Then
                Return result.ObjectId
            End If

            ' Cancel and every other non-OK status end here, so callers must check IsNull.
            Return ObjectId.Null
        End Function

        Public Function GetSelection(Optional message As String = vbLf & "Select objects:") As ObjectId()

            Dim doc As Editor = Core.Application.DocumentManager.MdiActiveDocument.Editor
            Dim options = New PromptSelectionOptions()
            options.MessageForAdding = message

            ' The message is written to the command line once here and is also shown by the editor
            ' as MessageForAdding.
            doc.WriteMessage(message)

            Dim result As PromptSelectionResult = doc.GetSelection(options)

            If result.Status = PromptStatus.OK Then
                Return result.Value.GetObjectIds()
            End If

            ' ObjectId(-1) {} is a zero-length array, so callers can loop over the result without
            ' a null check.
            Return New ObjectId(-1) {}
        End Function


        Public Function GetSelection(message As String, ParamArray filterList As TypedValue()) As ObjectId()

            Dim doc As Editor = Core.Application.DocumentManager.MdiActiveDocument.Editor
            Dim options = New PromptSelectionOptions()
            options.MessageForAdding = message

            doc.WriteMessage(message)

            ' A Nothing or empty filter list falls back to an unfiltered selection.
            Dim result As PromptSelectionResult = If((filterList IsNot Nothing AndAlso filterList.Any()), doc.GetSelection(options, New SelectionFilter(filterList)), doc.GetSelection(options))

            If result.Status = PromptStatus.OK Then
                Return result.Value.GetObjectIds()
            End If

            Return New ObjectId(-1) {}
        End Function


        Public Function GetSelection(message As String, allowedType As String) As ObjectId()

            ' Group code 0 is the entity type name, so allowedType may be one name or a comma list
            ' such as LINE,INSERT.
            Return GetSelection(message, New TypedValue(0, allowedType))
        End Function

    End Module
End Namespace
