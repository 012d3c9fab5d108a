Imports AcApp = Autodesk.AutoCAD.ApplicationServices.Core.Application

''' <summary>
''' Sets a system variable for the length of a Using block and gives it back its old value at the end.
''' </summary>
Public Class SysVarChanger
    Implements IDisposable

    Private ReadOnly _name As String
    Private ReadOnly _oldValue As Object

    Public Sub New(name As String, value As Object)
        _name = name
        _oldValue = AcApp.GetSystemVariable(name)
        AcApp.SetSystemVariable(name, value)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If _oldValue IsNot Nothing Then AcApp.SetSystemVariable(_name, _oldValue)
    End Sub
End Class
