' Resolves type names during binary deserialization so saved data loads into types of the running
' assembly. Generic lists of MongBangNew or CoCot go straight to lists of the TrucHelper types.
' Framework types are bound in their own assembly. Any other name has the stored assembly name
' swapped for the executing one before lookup.
Imports System.Runtime.Serialization


Friend NotInheritable Class CustomizedBinder
    Inherits SerializationBinder
    Public Overrides Function BindToType(assemblyName As String, typeName As String) As Type
        Dim typeToDeserialize As Type = Nothing

        Dim oldName As String = "vallaVan2015_2024, Version=1.0.0.2, Culture=neutral, PublicKeyToken=null"
        Dim newName As String = System.Reflection.Assembly.GetExecutingAssembly().FullName

        ' Đổi tên lớp chứa các bản vẽ mới

        If typeName.Contains("List`1") Then

            If typeName.Contains("MongBangNew") Then
                Return GetType(List(Of TrucHelper.MongBangNew))
            End If
            If typeName.Contains("CoCot") Then
                Return GetType(List(Of TrucHelper.CoCot))
            End If

        End If


        ' Framework names must keep their own assembly, because appending the executing assembly
        ' name would make the lookup fail.
        If assemblyName IsNot Nothing AndAlso (assemblyName.StartsWith("mscorlib") OrElse assemblyName.StartsWith("System")) Then
            Return Type.GetType(String.Format("{0}, {1}", typeName, assemblyName))
        End If

        ' Nếu có tên tổ hợp cũ thì thay thế bằng tên tổ hợp mới
        typeName = typeName.Replace(oldName, newName)

        ' Type.GetType returns Nothing rather than throwing when this name cannot be found.
        typeToDeserialize = Type.GetType(String.Format("{0}, {1}", typeName, newName))

        Return typeToDeserialize
    End Function
End Class
