' Writes an object's public instance fields as tab-separated "name=value" text, skipping null
' fields and wrapping the text of any non-simple value in parentheses, which ToStringPublic builds
' by calling itself; IsSimple decides which values are printed directly.
Imports System.Reflection
Imports System.Runtime.CompilerServices

Namespace Ve_Cot
Module Exports
    <Extension()>
    Public Function ToStringPublic(ByVal foo As Object) As String
        Dim resultList As New List(Of String)

        Dim fields As FieldInfo() = foo.[GetType]().GetFields(BindingFlags.Instance Or BindingFlags.[Public])

        For Each field As FieldInfo In fields
            If field.GetValue(foo) Is Nothing Then
                Continue For
            ElseIf IsSimple(field.GetValue(foo).[GetType]()) Then
                resultList.Add(field.Name + "=" + field.GetValue(foo).ToString().Trim)
            Else
                resultList.Add(field.Name + "=(" + ToStringPublic(field.GetValue(foo)) + ")")
            End If

        Next

        ' With no non-null fields the result is an empty string.
        Return String.Join(vbTab, resultList)
    End Function

    Public Function IsSimple(ByVal type As Type) As Boolean
        ' A Nullable(Of T) is judged by its T.
        If type.IsGenericType AndAlso type.GetGenericTypeDefinition() Is GetType(Nullable(Of )) Then
            Return IsSimple(type.GetGenericArguments()(0))
        End If

        ' String and Decimal are not primitive types, so they are listed separately.
        Return type.IsPrimitive OrElse type.IsEnum OrElse type.Equals(GetType(String)) OrElse type.Equals(GetType(Decimal))
    End Function
End Module
End Namespace
