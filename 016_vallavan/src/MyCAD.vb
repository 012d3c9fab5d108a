' Keeps shared AutoCAD state for the plugin. It records the folder of the loaded assembly once,
' exposes the active document, database and editor, and keeps one shared transaction along with an
' open flag. acTrans_open starts the transaction only when none is open, and acTrans_close commits
' and disposes it. BlockTable_open opens that transaction on demand and returns model space for
' writing, so callers must later call acTrans_close to commit their changes. ThisDrawing returns
' the active document through the late-bound COM application object.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Public Class MyCAD
    Implements IExtensionApplication

    'Kh?i t?o m?c d?nh
    Private Shared _ThisPath As String
    ''' <summary>
    ''' Single transaction shared by every caller; it belongs to whichever database was active when
    ''' acTrans_open ran, and stays open until acTrans_close.
    ''' </summary>
    Private Shared _acTrans As Transaction
    ''' <summary>
    ''' Set only after StartTransaction succeeds and cleared only after Commit and Dispose, so it
    ''' blocks a second transaction from being started.
    ''' </summary>
    Private Shared _isOpen_acTrans As Boolean = False


    Public Sub Initialize() Implements IExtensionApplication.Initialize
        ' Runs once when the assembly is loaded; ThisPath stays empty until then.
        _ThisPath = IO.Path.GetDirectoryName(Reflection.Assembly.GetExecutingAssembly.Location)
    End Sub

    Public Sub Terminate() Implements IExtensionApplication.Terminate

    End Sub

    ' ------------------------------------------------------
    '          CAC BIEN XU LY TRONG CHUONG TRINH
    '  Lien quan qu?n ly document, processing AutoCAD
    ' ------------------------------------------------------
    Public Shared ReadOnly Property ThisPath() As String
        Get
            Return _ThisPath
        End Get
    End Property

    Public Shared ReadOnly Property acDoc() As Document
        Get
            ' Read again on every access, so it follows whichever drawing is currently active.
            Return Core.Application.DocumentManager.MdiActiveDocument
        End Get
    End Property

    Public Shared ReadOnly Property acCurDb() As Database
        Get
            Return acDoc.Database
        End Get
    End Property

    Public Shared ReadOnly Property acTrans() As Transaction
        Get
            Return _acTrans
        End Get
    End Property

    Public Shared ReadOnly Property isOpen_acTrans() As Boolean
        Get
            Return _isOpen_acTrans
        End Get
    End Property


    ''' <summary>
    ''' Returns True also when a transaction was already open, meaning one is available rather than
    ''' newly started; only AutoCAD runtime exceptions become False.
    ''' </summary>
    Public Shared Function acTrans_open() As Boolean
        Try
            If Not _isOpen_acTrans Then
                _acTrans = acCurDb.TransactionManager.StartTransaction
                _isOpen_acTrans = True
            End If
            Return True
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' With no open transaction this does nothing and still returns True.
    ''' </summary>
    Public Shared Function acTrans_close() As Boolean
        Try
            If _isOpen_acTrans Then
                _acTrans.Commit()
                _acTrans.Dispose()
                _acTrans = Nothing
                _isOpen_acTrans = False
            End If
            Return True
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            Return False
        End Try
    End Function

    Public Shared Function BlockTable_open() As BlockTableRecord
        Try
            If Not _isOpen_acTrans Then
                Call acTrans_open()
            End If
            Dim acBlkTbl As BlockTable
            ' Uses the shared transaction, so the returned record is usable only until
            ' acTrans_close runs.
            acBlkTbl = acTrans.GetObject(acDoc.Database.BlockTableId, OpenMode.ForRead)
            Dim acBlkTblRec As BlockTableRecord
            acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            Return acBlkTblRec
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Resolved from the active document each time it is read.
    ''' </summary>
    Public Shared ReadOnly Property acEd() As Editor
        Get
            Return acDoc.Editor
        End Get
    End Property

    Public Shared ReadOnly Property ThisDrawing As Object
        Get
            Dim acApp As Object = Application.AcadApplication
            Return acApp.ActiveDocument
        End Get
    End Property

End Class
