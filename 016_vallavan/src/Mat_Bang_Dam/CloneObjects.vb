' Copies public property values between objects by reflection. CloneObj creates a new T and copies
' same-named properties from the source into it. CopyPropertiesTo copies readable source
' properties into writable destination properties of the same name, skipping null values and
' excluded names. It turns values into text when the target is String, and can log each copy or
' failure through EDs.Princ.
Imports System.Reflection

Namespace Mat_Bang_Dam
Module CloneObjects
    Public Function CloneObj(Of T)(ByVal S As T) As T
        ' Activator.CreateInstance needs T to have a public parameterless constructor, or it
        ' throws.
        Dim d As Object = Activator.CreateInstance(GetType(T))
        For Each NewProp As PropertyInfo In S.GetType.GetProperties
            For Each p As PropertyInfo In d.GetType.GetProperties
                ' Properties are matched by name only, not by type, so a type mismatch makes
                ' Invoke throw out of CloneObj.
                If p.Name <> NewProp.Name OrElse p.GetSetMethod Is Nothing Then Continue For
                p.GetSetMethod.Invoke(d, {NewProp.GetGetMethod.Invoke(S, Nothing)})
            Next
        Next
        Return d
    End Function
    <System.Runtime.CompilerServices.Extension>
    Public Sub CopyPropertiesTo(Of T, TU)(ByVal source As T, ByVal dest As TU, ByVal princ As Boolean, ParamArray excepts As String())

        Dim sourceProperties = GetType(T).GetProperties(BindingFlags.Public Or BindingFlags.Instance).Where(Function(x) x.CanRead).ToList()
        Dim destProperties = GetType(TU).GetProperties(BindingFlags.Public Or BindingFlags.Instance).Where(Function(x) x.CanWrite).ToList()

        For Each sourceProp In sourceProperties.Where(Function(x) destProperties.Any(Function(x1) x1.Name = x.Name))


            Dim value = sourceProp.GetValue(source)

            ' Null source values are skipped, so they never clear an existing destination value.
            If sourceProp.Name.Any(excepts) OrElse value Is Nothing Then Continue For

            Try
                Dim dstProp = destProperties.First(Function(x) x.Name = sourceProp.Name)
                ' The old destination value is kept only for the log line.
                Dim predmet = dstProp.GetValue(dest)
                ' For example, an Integer 5 copied into a String property becomes "5". Other
                ' mismatches are tried as they are, and the Catch absorbs failures so the
                ' remaining properties still copy.
                If dstProp.PropertyType <> sourceProp.PropertyType Then
                    If dstProp.PropertyType Is GetType(String) Then
                        value = value.ToString
                    ElseIf sourceProp.PropertyType Is GetType(String) Then

                    End If
                End If
                dstProp.SetValue(dest, value)
                If princ Then
                    EDs.Princ("sourceProp.Name=" & sourceProp.Name & "=" & sourceProp.GetValue(source) & " dest=" & predmet & "/" & dstProp.GetValue(dest) & "(" & dstProp.PropertyType & ")", "")
                End If

            Catch ex As Exception
                ' Any exception here is either 1) translates to failure in casting from source to target Property or 2) the source property value cannot be directly written to the target property
                If princ Then
                    EDs.Princ("Error at: " & sourceProp.Name & " " & sourceProp.GetValue(source) & vbLf & ex.Message, "")
                End If
            End Try
        Next

    End Sub
End Module
End Namespace
