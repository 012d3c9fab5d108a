' Gives short access to the active AutoCAD document, its editor, the working database and new
' transactions. It also gives sorted name lists of the layers and text styles in the current
' drawing. The transaction helpers fall back to the working database when no database is passed,
' so callers can leave it out. The name lists are read through the UI bindings collections rather
' than the symbol tables, so they need no transaction.
Imports System.ComponentModel
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Windows.Data
Namespace Tao_Thep
Module Curs
    ''' <summary>
    ''' Both transaction functions do the same thing: a Nothing db means the working database is
    ''' used, so the caller must commit or dispose the transaction it gets back.
    ''' </summary>
    Public Function StartTransaction(ByVal db As Database) As Transaction
        Return If(db, HostApplicationServices.WorkingDatabase).TransactionManager.StartTransaction
    End Function
    Public Function Start(Optional ByVal db As Database = Nothing) As Transaction
        Return If(db, HostApplicationServices.WorkingDatabase).TransactionManager.StartTransaction
    End Function
    ''' <summary>
    ''' Returns Nothing when no drawing is active.
    ''' </summary>
    Public ReadOnly Property Document As Document
        Get
            Return Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        End Get
    End Property
    Public ReadOnly Property Database As Database
        Get
            ' The working database can differ from the active document's database while a side
            ' database is set as working.
            Return HostApplicationServices.WorkingDatabase
        End Get
    End Property
    Public ReadOnly Property Editor As Editor
        Get
            ' The null-conditional call gives Nothing instead of throwing when no document is
            ' active.
            Return Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument?.Editor
        End Get
    End Property
    Public Function GetLayerNames() As List(Of String)
        Dim layerCollection As DataItemCollection = Autodesk.AutoCAD.ApplicationServices.Application.UIBindings.Collections.Layers
        Dim layerNames As New List(Of String)
        For Each layer As ICustomTypeDescriptor In layerCollection
            ' Each item is reached only through its type descriptor, so the name is read by
            ' looking up the "Name" property at run time.
            layerNames.Add(layer.GetProperties()("Name").GetValue(layer))
        Next
        ' Sorts with the default string comparer, which follows the current culture's ordering.
        layerNames.Sort()
        Return layerNames
    End Function
    Public Function GetTextstyles() As List(Of String)
        Dim textStyleCollection As DataItemCollection = Autodesk.AutoCAD.ApplicationServices.Application.UIBindings.Collections.TextStyles
        Dim textStyelNames As New List(Of String)
        For Each textStyle As ICustomTypeDescriptor In textStyleCollection
            textStyelNames.Add(textStyle.GetProperties()("Name").GetValue(textStyle))
        Next
        textStyelNames.Sort()
        Return textStyelNames
    End Function
End Module
End Namespace
