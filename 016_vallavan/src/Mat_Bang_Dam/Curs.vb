' Provides shared AutoCAD helpers: opening transactions on a given or the working database,
' reaching the active document, working database and editor, and listing sorted layer and text
' style names from the application's UI data bindings. The module keeps no state, so each member
' reads the current host state on every call.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Windows.Data
Imports System.ComponentModel

Namespace Mat_Bang_Dam
Module Curs
    <System.Runtime.CompilerServices.Extension>
    Function StartTransaction(db As Database) As Transaction
        ' A Nothing database falls back to the working database. The caller owns the returned
        ' transaction and must commit or dispose it.
        Return (If(db, HostApplicationServices.WorkingDatabase)).TransactionManager.StartTransaction()
    End Function

    Public Function Start(Optional db As Database = Nothing) As Transaction
        Return (If(db, HostApplicationServices.WorkingDatabase)).TransactionManager.StartTransaction
    End Function

    Public ReadOnly Property Document As Document
        Get
            Return Core.Application.DocumentManager.MdiActiveDocument
        End Get
    End Property

    Public ReadOnly Property Database As Database
        Get
            Return HostApplicationServices.WorkingDatabase
        End Get
    End Property

    Public ReadOnly Property Editor As Editor
        Get
            ' When no drawing is open, this returns Nothing instead of throwing, so callers must
            ' check the result.
            If Core.Application.DocumentManager.MdiActiveDocument Is Nothing Then
                Return Nothing
            End If
            Return Core.Application.DocumentManager.MdiActiveDocument.Editor
        End Get
    End Property

    Public Function GetLayerNames() As List(Of String)
        Dim resourceKey As DataItemCollection = Application.UIBindings.Collections.Layers
        Dim sList As New List(Of String)
        For Each dataitem As ICustomTypeDescriptor In resourceKey
            ' Each item's Name is read through its type descriptor. Duplicate names are kept.
            sList.Add(dataitem.GetProperties()("Name").GetValue(dataitem))
        Next
        sList.Sort()
        Return sList
    End Function

    Public Function GetTextstyles() As List(Of String)
        Dim resourceKey As DataItemCollection = Application.UIBindings.Collections.TextStyles
        Dim sList As New List(Of String)
        For Each dataitem As ICustomTypeDescriptor In resourceKey
            sList.Add(dataitem.GetProperties()("Name").GetValue(dataitem))
        Next
        ' This uses the default string comparer, the same as for layer names.
        sList.Sort()
        Return sList
    End Function

End Module
End Namespace
