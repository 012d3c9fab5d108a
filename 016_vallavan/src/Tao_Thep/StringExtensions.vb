Imports System.Runtime.CompilerServices

Namespace Tao_Thep
''' <summary>
''' The text helpers of Mat_Bang_Dam.StringExtensions, as extensions of String for the Tao_Thep files, which do not
''' import Mat_Bang_Dam (Eq of two strings: Tao_Thep.Maths).
''' </summary>
Public Module StringExtensions
    <Extension()>
    Public Function Any(str As String, ParamArray strs As Object()) As Boolean
        Return Mat_Bang_Dam.StringExtensions.Any(str, strs)
    End Function

    <Extension()>
    Public Function [Rem](str As String, ParamArray strs As String()) As String
        Return Mat_Bang_Dam.StringExtensions.[Rem](str, strs)
    End Function

    <Extension()>
    Public Function SplitToDouble(str As String, ParamArray separators As String()) As List(Of Double)
        Return Mat_Bang_Dam.StringExtensions.SplitToDouble(str, separators)
    End Function
End Module
End Namespace
