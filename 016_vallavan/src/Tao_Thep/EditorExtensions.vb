' Lets the user pick one text entity on screen and returns its string, handing the read to
' Ents.Textstring through the ObjectId overload.
Imports System.Runtime.CompilerServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Namespace Tao_Thep
Module EditorExtensions
    <System.Runtime.CompilerServices.Extension()>
    Function GetText(ed As Editor, msg As String, Optional vie As Boolean = True) As String
        Dim pt2 As New PromptEntityOptions(msg)
        pt2.SetRejectMessage(If(vie, "Chỉ sử dụng Text", "Using Text only"))
        ' False accepts classes derived from DBText too, so attribute references and definitions
        ' pass the filter.
        pt2.AddAllowedClass(GetType(DBText), False)
        Dim re As PromptEntityResult = ed.GetEntity(pt2)
        If re.Status = PromptStatus.OK Then
            Return GetText(re.ObjectId)
        End If
        ' A cancelled or failed pick yields an empty string.
        Return ""
    End Function

    <System.Runtime.CompilerServices.Extension()>
    Function GetText(id As ObjectId) As String
        Return Ents.Textstring(id)
    End Function
End Module
End Namespace
