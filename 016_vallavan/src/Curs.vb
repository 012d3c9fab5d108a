' Shortcuts to the active document, its editor and the working database. The module also returns
' sorted name lists of layers and text styles, read through the UI bindings collections.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Public Module Curs

    ''' <summary>
    ''' Passing Nothing falls back to the working database. The caller owns the returned transaction
    ''' and must commit and dispose it.
    ''' </summary>
    Public Function StartTransaction(db As Database) As Transaction
        Return If(db, HostApplicationServices.WorkingDatabase).TransactionManager.StartTransaction()
    End Function
    Public Function Start(Optional db As Database = Nothing) As Transaction
        Return If(db, HostApplicationServices.WorkingDatabase).TransactionManager.StartTransaction()
    End Function
    Public ReadOnly Property Document As Document
        Get
            Return Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        End Get
    End Property
    Public ReadOnly Property Database As Database
        Get
            Return HostApplicationServices.WorkingDatabase
        End Get
    End Property
    ''' <summary>
    ''' Returns Nothing when no document is active, instead of failing on the missing document.
    ''' </summary>
    Public ReadOnly Property Editor As Editor
        Get
            If Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument Is Nothing Then
                Return Nothing
            End If
            Return Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor
        End Get
    End Property

    Public Function GetLayerNames() As List(Of String)
        Dim layers = Autodesk.AutoCAD.ApplicationServices.Application.UIBindings.Collections.Layers
        Dim e As New List(Of String)
        For Each layer In layers
            ' Each binding item's Name is read through its property descriptors rather than a
            ' typed property. The list is then sorted with the default string comparison.
            e.Add(layer.GetProperties().Item("Name").GetValue(layer))
        Next
        e.Sort()
        Return e
    End Function

    Public Function GetTextstyles() As List(Of String)
        Dim Textstyles = Autodesk.AutoCAD.ApplicationServices.Application.UIBindings.Collections.TextStyles
        Dim e As New List(Of String)
        For Each Textstyle In Textstyles
            ' Text styles are handled the same way as layers, sorted by name.
            e.Add(Textstyle.GetProperties().Item("Name").GetValue(Textstyle))
        Next
        e.Sort()
        Return e
    End Function

End Module
