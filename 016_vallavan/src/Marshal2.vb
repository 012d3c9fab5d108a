' Stand-in for the system's COM lookups by ProgId (Type.GetTypeFromProgID, Marshal.GetActiveObject, CreateObject), which Mono lacks.
Namespace sxCAD
    ''' <summary>
    ''' COM lookups by ProgId in their plainest form, over the classes of this process that carry the
    ''' ProgId (Mono implements neither Type.GetTypeFromProgID nor COM activation).
    ''' </summary>
    Public Class Marshal2
        ''' <summary>Marshal.GetActiveObject: the class's running instance (its Shared Running), else the system's error.</summary>
        Public Shared Function GetActiveObject(progID As String) As Object
            Dim t = GetTypeFromProgID(progID)
            Dim running = t?.GetProperty("Running", System.Reflection.BindingFlags.Public Or System.Reflection.BindingFlags.Static)?.GetValue(Nothing)
            If running IsNot Nothing Then Return running
            Throw New System.Runtime.InteropServices.COMException("Operation unavailable", &H800401E3)
        End Function

        ''' <summary>Type.GetTypeFromProgID: the class that carries the ProgId, among the assemblies loaded and those this
        ''' plug-in references (as the registry knows classes not loaded yet).</summary>
        Public Shared Function GetTypeFromProgID(progID As String, Optional throwOnError As Boolean = False) As Type
            For Each r In GetType(Marshal2).Assembly.GetReferencedAssemblies()
                Try
                    AppDomain.CurrentDomain.Load(r)
                Catch ex As System.IO.IOException
                End Try
            Next
            For Each asm As System.Reflection.Assembly In AppDomain.CurrentDomain.GetAssemblies()
                If asm.IsDynamic Then Continue For
                Dim types As Type()
                Try
                    types = asm.GetTypes()
                Catch ex As System.Reflection.ReflectionTypeLoadException
                    types = ex.Types.Where(Function(t) t IsNot Nothing).ToArray()
                End Try
                For Each t As Type In types
                    Dim att = CType(Attribute.GetCustomAttribute(t, GetType(System.Runtime.InteropServices.ProgIdAttribute)), System.Runtime.InteropServices.ProgIdAttribute)
                    If att IsNot Nothing AndAlso att.Value = progID Then Return t
                Next
            Next
            If throwOnError Then Throw New System.Runtime.InteropServices.COMException("Class not registered: " & progID, &H80040154)
            Return Nothing
        End Function
    End Class
End Namespace

''' <summary>The same lookup under the name the export dialogs call (vallaVan.Marshal2).</summary>
Public Class Marshal2
    Inherits sxCAD.Marshal2
End Class

''' <summary>
''' Visual Basic's CreateObject, which fails under Mono (it needs COM activation): a new instance of the
''' class that carries the ProgId.
''' </summary>
Module ComObjects
    Public Function CreateObject(ProgId As String, Optional ServerName As String = "") As Object
        Dim t = sxCAD.Marshal2.GetTypeFromProgID(ProgId)
        If t Is Nothing Then Throw New Exception("Cannot create ActiveX component.")
        Return Activator.CreateInstance(t)
    End Function
End Module
