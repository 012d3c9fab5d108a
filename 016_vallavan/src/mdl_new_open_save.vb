' Saves and restores the state of Windows Forms controls as XML files holding a list of
' VerisonState entries, each wrapping the StateControl records captured from one form. GetAll and
' GetAllControlFromForm gather the controls, GetStringFromControlState turns them into
' StateControl records, and SerializeObjectToXmlString writes the list. On the way back,
' DeserializeXmlStringToObject parses the file and RestoreSettingsToForm pushes the values into
' controls found by name. The version functions read the whole list, add, replace or remove one
' entry, and rewrite the whole file. Per-form default files live under PATH_FORM_SETTINGS and are
' named after the form plus EXTENSION_FILE.
Imports System.IO
Imports System.Text
Imports System.Windows.Forms
Imports System.Xml.Serialization

Partial Module mdl_new_open_save

    ''' <summary>
    ''' Built once when the module is first used; the trailing backslash lets callers append a file
    ''' name directly.
    ''' </summary>
    Public PATH_FORM_SETTINGS As String = molFunc.Return_App_Path() & "\Settings\"
    Public EXTENSION_FILE As String = ".sxc"

    ''' <summary>
    ''' Works on the raw XML rather than the deserialized list, and removes only the first direct
    ''' child whose Name element matches exactly, case included. Returns True only when a node was
    ''' removed, but the file is saved again either way.
    ''' </summary>
    Public Function DeleteVerisonStateByName(filePath As String, Name As String) As Boolean
        Dim res As Boolean = False
        ' Tạo đối tượng XmlDocument
        Dim doc As New Xml.XmlDocument()

        ' The reader is closed in Finally before doc.Save reopens the same path for writing, so
        ' the file is not still held open when it is overwritten.
        Dim reader As New StreamReader(filePath)
        Try
            ' Load dữ liệu XML từ file vào đối tượng XmlDocument
            doc.Load(reader)
        Finally
            ' Đóng file XML
            reader.Close()
        End Try

        ' Lấy thẻ gốc (root node)
        Dim rootNode As Xml.XmlNode = doc.DocumentElement

        ' XmlSerializer names each list element after its item type, so the entries written by
        ' SerializeObjectToXmlString appear as VerisonState children of the root.
        Dim verisonStateNodes As Xml.XmlNodeList = rootNode.SelectNodes($"VerisonState")

        For Each verisonStateNode As Xml.XmlNode In verisonStateNodes
            Dim nameNode As Xml.XmlNode = verisonStateNode.SelectSingleNode("Name")
            If nameNode IsNot Nothing AndAlso nameNode.InnerText = Name Then
                rootNode.RemoveChild(verisonStateNode)
                res = True
                Exit For
            End If
        Next

        ' Lưu lại file XML 
        doc.Save(filePath)
        Return res
    End Function

    ''' <summary>
    ''' Returns an empty list when the file is missing, but Nothing when the file exists and cannot
    ''' be parsed, so callers must handle both. The settings folder is created here as a side
    ''' effect.
    ''' </summary>
    Public Function OpenSettingAsVersion(Path_File As String) As List(Of VerisonState)

        'Need Import module molFunc

        'Function: Mở Setting dưới dạng Version

        If Not Directory.Exists(PATH_FORM_SETTINGS) Then Directory.CreateDirectory(PATH_FORM_SETTINGS)

        Dim res As New List(Of VerisonState)

        If File.Exists(Path_File) Then
            Dim xmlString = File.ReadAllText(Path_File)
            Dim result As List(Of VerisonState) = DeserializeXmlStringToObject(Of List(Of VerisonState))(xmlString)
            Return result
        End If


        Return res
    End Function

    ''' <summary>
    ''' Overwrites the captured controls of the first version whose name matches TenVersion after
    ''' trimming and lower-casing. If no name matches, the list is still serialized and written back
    ''' unchanged, and "OK" is returned.
    ''' </summary>
    Public Function UpdateSettingAsVersion(MyForm As Form, Path_File As String, KYHIEU As String, TenVersion As String) As String
        Dim res As New List(Of VerisonState) 'để lưu  trong file Setting
        Dim verLoad = File.ReadAllText(Path_File)
        Dim lisVerLoad As List(Of VerisonState) = DeserializeXmlStringToObject(Of List(Of VerisonState))(verLoad)

        Dim NewID As Integer = 1
        ' A Nothing list means DeserializeXmlStringToObject caught a parse error; the message
        ' string is returned instead of "OK".
        If lisVerLoad Is Nothing Then Return "Không đọc được dữ liệu version trong file: " & Path_File
        Dim ktraTontai = lisVerLoad.Any(Function(x) x.Name.Trim.ToLower.Equals(TenVersion.ToLower.Trim)) 'kiểm tra tên version đã tồn tại
        Dim resStr As String
        If ktraTontai Then
            Dim lisCtrl As List(Of StateControl) = GetStringFromControlState(MyForm)
            For Each v In lisVerLoad
                If v.Name.Trim.ToLower.Equals(TenVersion.ToLower.Trim) Then
                    v.ListVerison = lisCtrl
                    Exit For
                End If
            Next
        End If

        res.AddRange(lisVerLoad)
        resStr = SerializeObjectToXmlString(res)

        File.WriteAllText(Path_File, resStr)
        Return "OK"
    End Function

    ''' <summary>
    ''' Appends a new version to an existing file and returns either an error message or "OK|n",
    ''' where n is the next free number suffix for KYHIEU. The file must already exist, for example
    ''' one written by SaveFormMBKC.
    ''' </summary>
    Public Function SaveSettingAsVersion(MyForm As Form, Path_File As String, KYHIEU As String, TenVersion As String) As String

        'Need Import module molFunc

        'Function: Save FORM to File  

        If String.IsNullOrEmpty(Path_File) Then
            Return "Bạn chưa lưu file"
        End If

        If Not File.Exists(Path_File) Then
            Return "Đường dẫn file: " & Path_File & " chưa được tạo, vui lòng ấn SAVE trước"
        End If

        Dim res As New List(Of VerisonState) 'để lưu  trong file Setting
        Dim verLoad = File.ReadAllText(Path_File)
        Dim lisVerLoad As List(Of VerisonState) = DeserializeXmlStringToObject(Of List(Of VerisonState))(verLoad)

        Dim NewID As Integer = 1
        ' An existing but blank file is allowed and starts a fresh list with ID 1; only non-blank
        ' text that fails to parse is rejected.
        If lisVerLoad Is Nothing AndAlso verLoad.Trim.Length > 0 Then Return "Không đọc được dữ liệu version trong file: " & Path_File
        If lisVerLoad IsNot Nothing Then
            ' Names are compared after Trim and ToLower on both sides, so " V2" and "v2" count as
            ' the same version.
            Dim ktraTontai = lisVerLoad.Any(Function(x) x.Name.Trim.ToLower.Equals(TenVersion.ToLower.Trim)) 'kiểm tra tên version đã tồn tại
            If ktraTontai Then
                Return "Tên version " & TenVersion & " đã tồn tại."
            Else
                res.AddRange(lisVerLoad)
                ' The new ID is one more than the last entry's ID, not the largest: with IDs 1, 2,
                ' 5 in file order, NewID is 6.
                NewID = (lisVerLoad.LastOrDefault.ID) + 1
            End If
        End If

        Dim FormName As String = MyForm.Name
        Dim filePathNeedSave As String = Path_File
        Dim data As List(Of StateControl) = GetStringFromControlState(MyForm)

        Dim verState As New VerisonState
        verState.ListVerison = data
        verState.Name = TenVersion
        verState.ID = NewID
        verState.FormName = FormName
        verState.KyHieu = KYHIEU
        res.Add(verState)

        Dim resStr = SerializeObjectToXmlString(res)

        ' Finds the highest integer suffix among names that start with KYHIEU. With KYHIEU "V" and
        ' names V1, V3 and Vx, "Vx" fails TryParse and is skipped, so SUBNAME ends at 3.
        Dim SUBNAME As Integer = 0
        For Each s In res
            Dim ss = s.Name
            Dim indexKYHIEU As Integer = KYHIEU.Length
            Dim indexSubK As Integer = s.Name.Length - KYHIEU.Length
            Dim SS3 As Integer
            If s.Name.StartsWith(KYHIEU) AndAlso Integer.TryParse(ss.Substring(indexKYHIEU, indexSubK), SS3) Then
                If SS3 > SUBNAME Then
                    SUBNAME = SS3
                End If
            End If
        Next

        File.WriteAllText(filePathNeedSave, resStr)
        ' In VB, + binds tighter than &, so SUBNAME + 1 is computed first; with SUBNAME 3 the
        ' result is "OK|4".
        Return "OK" & "|" & SUBNAME + 1
    End Function

    '--------------------------------GO COOD------------------------------------------------------------------------------
    Public Sub SaveFormMBKC(MyForm As Form, KYHIEU As String, filePath As String)
        Dim data As List(Of StateControl) = GetStringFromControlState(MyForm)
        Dim lisVerison As New List(Of VerisonState)
        Dim res As New VerisonState
        res.ListVerison = data
        res.Name = KYHIEU & "1"
        res.ID = 1
        res.FormName = MyForm.Name
        res.KyHieu = KYHIEU
        lisVerison.Add(res)
        Dim resStr = SerializeObjectToXmlString(lisVerison)
        File.WriteAllText(filePath, resStr)
    End Sub

    ''' <summary>
    ''' Restores only the first entry in the file; later versions are ignored. A missing or
    ''' unparsable file leaves the form untouched.
    ''' </summary>
    Public Sub OpenFormMBKC(MyForm As Form, filePath As String)
        If File.Exists(filePath) Then
            Dim xmlString = File.ReadAllText(filePath)
            Dim result As List(Of VerisonState) = DeserializeXmlStringToObject(Of List(Of VerisonState))(xmlString)
            If result IsNot Nothing AndAlso result.FirstOrDefault IsNot Nothing Then RestoreSettingsToForm(MyForm, result.FirstOrDefault.ListVerison)
        End If
    End Sub

    ''' <summary>
    ''' Same single-entry layout as SaveFormMBKC, but the path comes from the form's Name, so each
    ''' form has one default settings file.
    ''' </summary>
    Public Sub SaveFormSertting(MyForm As Form, KYHIEU As String)
        Dim FormName As String = MyForm.Name
        Dim filePath As String = PATH_FORM_SETTINGS & "" & FormName & EXTENSION_FILE
        Dim data As List(Of StateControl) = GetStringFromControlState(MyForm)
        Dim lisVerison As New List(Of VerisonState)
        Dim res As New VerisonState
        res.ListVerison = data
        res.Name = KYHIEU & "1"
        res.ID = 1
        res.FormName = FormName
        res.KyHieu = KYHIEU
        lisVerison.Add(res)

        Dim resStr = SerializeObjectToXmlString(lisVerison)
        File.WriteAllText(filePath, resStr)
    End Sub

    ''' <summary>
    ''' Reads the file written by SaveFormSertting for this form's Name and applies its first entry.
    ''' </summary>
    Public Sub RestoreFormSetting(MyForm As Form)
        If Not Directory.Exists(PATH_FORM_SETTINGS) Then Directory.CreateDirectory(PATH_FORM_SETTINGS)
        Dim FormName As String = MyForm.Name
        Dim filePath As String = PATH_FORM_SETTINGS & "" & FormName & EXTENSION_FILE
        If File.Exists(filePath) Then
            Dim xmlString = File.ReadAllText(filePath)
            Dim result As List(Of VerisonState) = DeserializeXmlStringToObject(Of List(Of VerisonState))(xmlString)
            If result IsNot Nothing AndAlso result.FirstOrDefault IsNot Nothing Then RestoreSettingsToForm(MyForm, result.FirstOrDefault.ListVerison)
        End If
    End Sub

    ''' <summary>
    ''' Builds the same records as GetStringFromControlState but returns them already serialized as
    ''' an XML string. Each control in the list still produces a record even if no case matches,
    ''' leaving that record's fields at their defaults.
    ''' </summary>
    Public Function GetStringFromControlStateNP(control As Control) As String
        Dim lis = GetAllControlFromForm(control)
        Dim res As New List(Of StateControl)
        For Each ctrl As Control In lis
            Dim ss = New StateControl

            ' Select Case True runs the first Case whose TypeOf test is True, so it picks a branch
            ' by control type.
            Dim flg = True : Select Case flg
                Case TypeOf ctrl Is TextBox
                    ss.ControlType = ControlType.TEXTBOX
                    ss.Name = ctrl.Name
                    ss.Data = CType(ctrl, TextBox).Text
                Case TypeOf ctrl Is RadioButton
                    ss.ControlType = ControlType.RADIOBUTTON
                    ss.Name = ctrl.Name
                    ss.Data = CType(ctrl, RadioButton).Checked
                Case TypeOf ctrl Is CheckBox
                    ss.ControlType = ControlType.CHECKBOX
                    ss.Name = ctrl.Name
                    ss.Data = CType(ctrl, CheckBox).Checked

                Case TypeOf ctrl Is ListBox
                    ss.ControlType = ControlType.LISTBOX
                    ss.Name = ctrl.Name
                    Dim sb As New StringBuilder
                    For Each item In CType(ctrl, ListBox).Items
                        sb.AppendLine(item.ToString)
                    Next
                    ss.Data = sb.ToString

                Case TypeOf ctrl Is ComboBox
                    ss.ControlType = ControlType.COMBOBOX
                    ss.Name = ctrl.Name
                    ss.Data = CType(ctrl, ComboBox).Text

                Case TypeOf ctrl Is ListView
                    ss.ControlType = ControlType.LISTVIEW
                    ss.Name = ctrl.Name
                    Dim sb As New StringBuilder()
                    ' Each row is written as its sub-item texts, each followed by a tab, then a
                    ' line break. Sub-item 0 is the item's own text, so the first column is
                    ' included.
                    For Each item As ListViewItem In CType(ctrl, ListView).Items
                        For Each subItem As ListViewItem.ListViewSubItem In item.SubItems
                            sb.Append(subItem.Text)
                            sb.Append(vbTab)
                        Next
                        sb.Append(vbNewLine)
                    Next
                    ss.Data = sb.ToString()

            End Select
            res.Add(ss)
        Next
        Return SerializeObjectToXmlString(res)
    End Function

    ''' <summary>
    ''' Uses the runtime type of obj, so a List(Of VerisonState) is written with the list's root
    ''' element. obj must not be Nothing, since GetType is called on it.
    ''' </summary>
    Public Function SerializeObjectToXmlString(obj As Object) As String
        ' Khởi tạo đối tượng XmlSerializer với kiểu đối tượng đầu vào
        Dim serializer As New XmlSerializer(obj.GetType())

        ' Khởi tạo đối tượng StringWriter để chứa dữ liệu XML
        Dim stringWriter As New StringWriter()

        ' Serialize đối tượng thành chuỗi XML và lưu vào đối tượng StringWriter
        serializer.Serialize(stringWriter, obj)

        ' Trả về chuỗi XML kết quả
        Return stringWriter.ToString()
    End Function

    ''' <summary>
    ''' Any exception during parsing, including malformed or empty text, is caught and turned into
    ''' Nothing. Callers treat Nothing as "file could not be read".
    ''' </summary>
    Public Function DeserializeXmlStringToObject(Of T As Class)(xmlString As String) As T
        Dim serializer As New XmlSerializer(GetType(T))

        ' Khởi tạo đối tượng StringReader để đọc chuỗi chứa dữ liệu XML
        Using stringReader As New StringReader(xmlString)
            Try
                ' Deserialize chuỗi XML thành đối tượng kiểu T
                Dim result = CType(serializer.Deserialize(stringReader), T)

                ' Trả về kết quả deserialize
                Return result
            Catch ex As Exception
                Return Nothing
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Recurses into every child container, putting deeper descendants before direct children. Only
    ''' controls whose runtime type is exactly type are kept, so a class derived from TextBox is not
    ''' matched by GetType(TextBox).
    ''' </summary>
    Public Function GetAll(control As Control, type As Type) As IEnumerable(Of Control)
        Dim controls = control.Controls.Cast(Of Control)
        Return controls _
    .SelectMany(Function(ctrl) GetAll(ctrl, type)) _
    .Concat(controls) _
    .Where(Function(c) c.GetType() Is type)
    End Function

    Public Function GetAllControlFromForm(control As Control) As List(Of Control)
        Dim lis1 = GetAll(control, GetType(TextBox)).ToList
        ' TextBoxes and ListViews whose Tag is "NOTSAVE" are left out; the other control types
        ' have no such filter.
        Dim lis111 = lis1.Where(Function(s) s.Tag <> "NOTSAVE").ToList
        Dim lis2 = GetAll(control, GetType(CheckBox)).ToList
        Dim lis3 = GetAll(control, GetType(ComboBox)).ToList
        Dim lis33 = GetAll(control, GetType(ListView)).ToList
        Dim lis333 = lis33.Where(Function(s) s.Tag <> "NOTSAVE").ToList
        Dim lis44 = GetAll(control, GetType(RadioButton)).ToList

        ' The group order here (text boxes, check boxes, combo boxes, list views, radio buttons)
        ' becomes the record order and so the order in which RestoreSettingsToForm applies values.
        Dim lis = New List(Of Control)
        lis.AddRange(lis111)
        lis.AddRange(lis2)
        lis.AddRange(lis3)
        lis.AddRange(lis333)
        lis.AddRange(lis44)
        Return (lis)
    End Function

    ''' <summary>
    ''' Produces one StateControl per collected control, with Name set to the control's Name so
    ''' RestoreSettingsToForm can find it again. Booleans are stored for check and radio buttons,
    ''' and text for the rest.
    ''' </summary>
    Public Function GetStringFromControlState(control As Control) As List(Of StateControl)
        Dim lis = GetAllControlFromForm(control)
        Dim res As New List(Of StateControl)
        For Each ctrl As Control In lis
            Dim ss = New StateControl

            Dim flg = True : Select Case flg
                Case TypeOf ctrl Is TextBox
                    ss.ControlType = ControlType.TEXTBOX
                    ss.Name = ctrl.Name
                    ss.Data = ctrl.Text
                Case TypeOf ctrl Is RadioButton
                    ss.ControlType = ControlType.RADIOBUTTON
                    ss.Name = ctrl.Name
                    ss.Data = CType(ctrl, RadioButton).Checked
                Case TypeOf ctrl Is CheckBox
                    ss.ControlType = ControlType.CHECKBOX
                    ss.Name = ctrl.Name
                    ss.Data = CType(ctrl, CheckBox).Checked
                Case TypeOf ctrl Is ComboBox
                    ss.ControlType = ControlType.COMBOBOX
                    ss.Name = ctrl.Name
                    ss.Data = ctrl.Text
                Case TypeOf ctrl Is ListView
                    ss.ControlType = ControlType.LISTVIEW
                    ss.Name = ctrl.Name
                    Dim sb As New StringBuilder()
                    For Each item As ListViewItem In CType(ctrl, ListView).Items
                        For Each subItem As ListViewItem.ListViewSubItem In item.SubItems
                            sb.Append(subItem.Text)
                            sb.Append(vbTab)
                        Next
                        sb.Append(vbNewLine)
                    Next
                    ss.Data = sb.ToString()
            End Select
            res.Add(ss)
        Next
        Return res
    End Function

    ''' <summary>
    ''' On Error Resume Next makes each failing statement skip on to the next one. A name that no
    ''' longer exists yields Nothing from Find, and the assignment that follows simply fails without
    ''' stopping the loop.
    ''' </summary>
    Public Sub RestoreSettingsToForm(form As Control, data As List(Of StateControl))
        On Error Resume Next
        For Each s In data
            Select Case s.ControlType
                Case ControlType.TEXTBOX
                    ' Find with True searches all nested containers and takes the first control
                    ' with that name.
                    Dim tb1 As TextBox = form.Controls.Find(s.Name, True).FirstOrDefault
                    tb1.Text = s.Data.ToString
                Case ControlType.RADIOBUTTON
                    Dim tb1 As RadioButton = form.Controls.Find(s.Name, True).FirstOrDefault
                    tb1.Checked = Convert.ToBoolean(s.Data)
                Case ControlType.CHECKBOX
                    Dim tb1 As CheckBox = form.Controls.Find(s.Name, True).FirstOrDefault
                    tb1.Checked = Convert.ToBoolean(s.Data)
                Case ControlType.COMBOBOX
                    Dim tb1 As ComboBox = form.Controls.Find(s.Name, True).FirstOrDefault
                    tb1.Text = s.Data.ToString
                Case ControlType.LISTVIEW
                    Dim listView1 As ListView = form.Controls.Find(s.Name, True).FirstOrDefault
                    listView1.Items.Clear()

                    ' Splitting on both CRLF and LF accepts either line ending, and empty entries
                    ' are dropped, so a trailing line break adds no blank row.
                    Dim lines As String() = s.Data.Split(New String() {vbCrLf, vbLf}, StringSplitOptions.RemoveEmptyEntries)
                    For Each line As String In lines
                        ' One trailing tab is removed before splitting, so a saved row
                        ' "a<tab>b<tab>" becomes columns "a" and "b". Column 0 becomes the item
                        ' text and the rest become sub-items.
                        Dim column As String() = If(line.EndsWith(vbTab), line.Substring(0, line.Length - 1), line).Split(vbTab)
                        Dim item As New ListViewItem(column(0))
                        For i As Integer = 1 To column.Length - 1
                            item.SubItems.Add(column(i))
                        Next
                        listView1.Items.Add(item)
                    Next

            End Select
        Next
    End Sub
End Module
