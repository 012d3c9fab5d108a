Imports System.IO
Imports System.Xml.Serialization
Public Class FormSettingsManager

    ''' <summary>
    ''' Each save replaces the whole file with a one-element list whose ID is 1 and whose Name is
    ''' KYHIEU plus "1" (KYHIEU "AB" gives "AB1"), so only one state per form is ever kept.
    ''' </summary>
    Sub SaveFormSertting(MyForm As Form, KYHIEU As String)
        Dim FileName As String
        Dim FormName As String
        Dim ListStateControl As List(Of StateControl)
        Dim xmlString As String
        Dim lstVersion As New List(Of VerisonState)
        Dim objVersion As New VerisonState
        FormName = MyForm.Name
        ' The file name comes only from the form's Name, so two forms with the same Name share one
        ' settings file.
        FileName = PATH_FORM_SETTINGS & FormName & EXTENSION_FILE
        ListStateControl = GetStringFromControlState(MyForm)
        objVersion.ListVerison = ListStateControl
        objVersion.Name = KYHIEU & "1"
        objVersion.ID = 1
        objVersion.FormName = FormName
        objVersion.KyHieu = KYHIEU
        lstVersion.Add(objVersion)
        xmlString = Me.SerializeObjectToXmlString(lstVersion)
        File.WriteAllText(FileName, xmlString)
    End Sub
    Sub RestoreFormSetting(MyForm As Form)
        Dim FileName As String
        Dim FormName As String
        Dim xmlString As String
        ' The settings folder is created here before the file is looked up.
        If Directory.Exists(PATH_FORM_SETTINGS) = False Then
            Directory.CreateDirectory(PATH_FORM_SETTINGS)
        End If
        FormName = MyForm.Name
        FileName = PATH_FORM_SETTINGS & FormName & EXTENSION_FILE

        If File.Exists(FileName) Then

            xmlString = File.ReadAllText(FileName)
            Dim VersionS = Me.DeserializeXmlStringToObject(Of List(Of VerisonState))(xmlString)
            ' Nothing comes back when the XML cannot be read, and an empty list has no first item;
            ' in both cases the form is left unchanged, and only the first version is applied.
            If VersionS IsNot Nothing AndAlso VersionS.FirstOrDefault IsNot Nothing Then
                RestoreSettingsToForm(MyForm, VersionS.FirstOrDefault.ListVerison)
            End If
        End If
    End Sub
    ' Hàm serialize
    Public Function SerializeObjectToXmlString(obj As Object) As String
        ' The serializer is built from the runtime type, so a Nothing argument throws before
        ' anything is written.
        Dim xmlSerializer As New XmlSerializer(obj.GetType())
        Dim stringWriter As New StringWriter()
        xmlSerializer.Serialize(stringWriter, obj)
        Return stringWriter.ToString()
    End Function
    ' Hàm deserialize
    Public Function DeserializeXmlStringToObject(Of T As Class)(xmlString As String) As T
        Dim xmlSerializer As New XmlSerializer(GetType(T))
        Using stringReader As New StringReader(xmlString)
            Try
                ' Any failure while reading the XML is swallowed and turned into Nothing for the
                ' caller to check.
                Return CType(xmlSerializer.Deserialize(stringReader), T)
            Catch ex As Exception
                ' Xử lý ngoại lệ nếu có lỗi khi deserialize
                Return Nothing
            End Try
        End Using
    End Function

End Class

<Serializable>
Public Class StateControl
    ''' <summary>
    ''' XmlSerializer writes these public read/write properties; the Serializable attribute plays no
    ''' part in that.
    ''' </summary>
    Public Property ControlType As ControlType
    Public Property Name As String
    Public Property Data As Object
End Class
<Serializable>
Public Class VerisonState
    Property Name As String
    Property KyHieu As String
    Property FormName As String
    Property ID As Integer
    Property ListVerison As List(Of StateControl)
End Class
