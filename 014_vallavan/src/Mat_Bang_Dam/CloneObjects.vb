' Copies public instance property values from one object to another by reflection, matching the
' properties by name. The property lists come from the generic types T and TU rather than from the
' runtime types. Because of that, properties that exist only on a subclass are not copied.
Imports System.Reflection
Namespace Mat_bang_dam
Module CloneObjects
    Public Sub CopyPropertiesTo(Of T, TU)(ByVal source As T, ByVal dest As TU,
                                          princ As Boolean, ParamArray excepts As String())
        Dim sourceProperties = GetType(T).GetProperties(
            BindingFlags.Instance Or BindingFlags.Public).Where(Function(x) x.CanRead).ToList()
        Dim destProperties = GetType(TU).GetProperties(
            BindingFlags.Instance Or BindingFlags.Public).Where(
            Function(x) x.CanWrite).ToList()
        For Each sourceProp In sourceProperties.Where(Function(x) destProperties.Any(
            Function(x1) x1.Name = x.Name))
            Dim val = sourceProp.GetValue(source, Nothing)
            ' Properties whose name passes the Any check against excepts are left unchanged on
            ' dest, and so are properties whose source value is Nothing.
            If sourceProp.Name.Any(excepts) OrElse val Is Nothing Then
                Continue For
            End If
            Try
                Dim p = destProperties.First(Function(x) x.Name = sourceProp.Name)
                Dim valdest = p.GetValue(dest, Nothing)
                ' When the types differ and dest is String, the value is converted with ToString.
                ' Any other mismatch is passed to SetValue as it is, and a failure is caught
                ' below.
                If p.PropertyType <> sourceProp.PropertyType Then
                    If p.PropertyType Is GetType(String) Then
                        val = val.ToString
                    End If
                End If
                p.SetValue(dest, val, Nothing)
                ' When princ is set, each copy prints the source value and the dest value before
                ' and after.
                If princ Then
                    EDs.Princ("sourceProp.Name=" & sourceProp.Name & "=" &
                          sourceProp.GetValue(source, Nothing) & " dest=" & valdest & "/" & p.GetValue(dest, Nothing) & "(" & p.PropertyType & ")", "")
                End If
            Catch ex As Exception
                ' A failing property is printed only when princ is set, and the loop goes on with
                ' the next property.
                If princ Then
                    EDs.Princ("Error at: " & sourceProp.Name & " " & sourceProp.GetValue(source, Nothing) & vbLf &
                         ex.Message, "")
                End If
            End Try
        Next
    End Sub
End Module
End Namespace
