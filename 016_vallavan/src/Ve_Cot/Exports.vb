' Turns an object's public instance fields into one tab-separated name=value string. Fields of
' non-simple types are rendered recursively inside parentheses.
Namespace Ve_Cot
Module Exports
    'Ham xuat du lieu public ra chuoi
    Public Function ToStringPublic(ByVal foo As Object) As String
        Dim values As New List(Of String)()
        For Each fi As System.Reflection.FieldInfo In foo.GetType().GetFields(Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public)
            ' Fields holding Nothing are left out of the output entirely.
            If fi.GetValue(foo) Is Nothing Then
                'can phai loai bo thay Nothing
            ElseIf IsSimple(fi.GetValue(foo).GetType()) Then
                values.Add(fi.Name & "=" + fi.GetValue(foo).ToString.Trim)
            Else
                ' A nested object yields, for example, P=(A=1<tab>B=x).
                values.Add(fi.Name & "=" + "(" & ToStringPublic(fi.GetValue(foo)) + ")")
            End If

        Next

        Return String.Join(vbTab, values)
    End Function

    Public Function IsSimple(ByVal type As Type) As Boolean
        ' A nullable such as Integer? counts as simple when its underlying type does.
        If type.IsGenericType AndAlso type.GetGenericTypeDefinition() = GetType(Nullable(Of)) Then
            Return IsSimple(type.GetGenericArguments()(0)) ' Use Nullable underlying type

        End If

        Return type.IsPrimitive OrElse type.IsEnum OrElse type.Equals(GetType(String)) OrElse type.Equals(GetType(Decimal))
    End Function

End Module
End Namespace
