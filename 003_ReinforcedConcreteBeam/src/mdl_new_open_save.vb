' Captures the values of text boxes, check boxes, radio buttons, combo boxes and list views on a
' form as StateControl lists and writes them back by control name. Each captured list is wrapped
' in a VerisonState and stored with XmlSerializer. Per-form settings go to PATH_FORM_SETTINGS plus
' the form name and EXTENSION_FILE, and hold a single record. Named version files hold a list of
' records that is added to, updated or pruned. Invalid XML deserializes to Nothing, and each
' caller decides whether that is an error or an empty list.
Imports System.Text
Imports System.Xml.Serialization


Module mdl_new_open_save
    ''' <summary>
    ''' Shared by SaveFormSertting, RestoreFormSetting and OpenSettingAsVersion to build the
    ''' settings folder and file names.
    ''' </summary>
    Public PATH_FORM_SETTINGS As String = molFunc.Return_App_Path() & "\Settings\"
    Public EXTENSION_FILE As String = ".sxc"

Public Function DeleteVerisonStateByName(ByVal filePath As String, ByVal Name As String) As Boolean
    Dim result As Boolean = False
    Dim xmlDoc As New Xml.XmlDocument()
    Dim fs As New System.IO.StreamReader(filePath)
    Try
        xmlDoc.Load(fs)
    Finally
        ' The reader is closed before Save writes to the same path, so the file is no longer held
        ' open.
        fs.Close()
    End Try

    Dim rootNode As Xml.XmlNode = xmlDoc.DocumentElement
    ' Serialized lists have the records as direct children of the root, which this relative XPath
    ' selects.
    Dim verisonStateNodes As Xml.XmlNodeList = rootNode.SelectNodes("VerisonState")

    For Each verisonStateNode As Xml.XmlNode In verisonStateNodes
        Dim nameNode As Xml.XmlNode = verisonStateNode.SelectSingleNode("Name")
        ' Name matching here is exact and case-sensitive, unlike the trimmed, lower-cased matching
        ' in the save and update methods. Only the first match is removed, and the file is
        ' rewritten even when nothing matched.
        If nameNode IsNot Nothing AndAlso nameNode.InnerText = Name Then
            rootNode.RemoveChild(verisonStateNode)
            result = True
            Exit For
        End If
    Next
    xmlDoc.Save(filePath)
    Return result

End Function

Public Function OpenSettingAsVersion(ByVal Path_File As String) As List(Of VerisonState)
    If (Not IO.Directory.Exists(PATH_FORM_SETTINGS)) Then
        IO.Directory.CreateDirectory(PATH_FORM_SETTINGS)
    End If


    Dim result As List(Of VerisonState)

    If (IO.File.Exists(Path_File)) Then
        ' Malformed content yields Nothing here, while a missing file yields an empty list.
        result = mdl_new_open_save.DeserializeXmlStringToObject(Of List(Of VerisonState))(IO.File.ReadAllText(Path_File))
    Else
        result = New List(Of VerisonState)
    End If
    Return result
End Function
Public Function UpdateSettingAsVersion(ByVal MyForm As System.Windows.Forms.Form, ByVal Path_File As String, ByVal KYHIEU As String, ByVal TenVersion As String) As String
    'LƯU
    Dim r_TenVersion = TenVersion
    Dim result As Integer = 1
    Dim RESERVED_DATA As New List(Of VerisonState)
    Dim OLD_RESERVED_DATA = DeserializeXmlStringToObject(Of List(Of VerisonState))(System.IO.File.ReadAllText(Path_File))
    If OLD_RESERVED_DATA Is Nothing Then Return "Không đọc được dữ liệu version trong file: " & Path_File
    ' When no name matches, the file is rewritten with its records unchanged and "OK" is still
    ' returned.
    If OLD_RESERVED_DATA.Any(Function(x) x.Name.Trim.ToLower.Equals(r_TenVersion.ToLower.Trim)) Then
        Dim a = GetStringFromControlState(MyForm)
        For Each item In OLD_RESERVED_DATA
            If item.Name.Trim.ToLower.Equals(r_TenVersion.ToLower.Trim) Then
                ' Only the first matching record gets a fresh capture of the form's current state.
                item.ListVerison = a ' Thay đổi giá trị ở đây
                Exit For
            End If
        Next
        ' Thêm OLD_RESERVED_DATA vào RESERVED_DATA
    End If
    RESERVED_DATA.AddRange(OLD_RESERVED_DATA)


    Dim serializedData = SerializeObjectToXmlString(RESERVED_DATA)

    System.IO.File.WriteAllText(Path_File, serializedData)
    Return "OK"

End Function

Public Function SaveSettingAsVersion(ByVal MyForm As System.Windows.Forms.Form, ByVal Path_File As String, ByVal KYHIEU As String, ByVal TenVersion As String) As String
    'LƯU
    Dim r_TenVersion = TenVersion
    If String.IsNullOrEmpty(Path_File) Then Return "Bạn chưa lưu file"
    ' A file that exists but is empty is accepted and starts a new list. Non-empty content that
    ' fails to parse is rejected below.
    If Not IO.File.Exists(Path_File) Then Return "Đường dẫn file: " & Path_File & " chưa được tạo, vui lòng ấn SAVE trước"
    Dim result As Integer = 1
    Dim RESERVED_DATA As New List(Of VerisonState)
    Dim oldXml As String = System.IO.File.ReadAllText(Path_File)
    Dim OLD_RESERVED_DATA = DeserializeXmlStringToObject(Of List(Of VerisonState))(oldXml)
    If OLD_RESERVED_DATA Is Nothing AndAlso oldXml.Trim.Length > 0 Then Return "Không đọc được dữ liệu version trong file: " & Path_File
    If OLD_RESERVED_DATA IsNot Nothing Then
        ' Duplicates are detected ignoring case and surrounding spaces.
        If OLD_RESERVED_DATA.Any(Function(x) x.Name.Trim.ToLower.Equals(r_TenVersion.ToLower.Trim)) Then
            Return "Tên version " & TenVersion & " đã tồn tại."
        End If
        ' Thêm OLD_RESERVED_DATA vào RESERVED_DATA
        RESERVED_DATA.AddRange(OLD_RESERVED_DATA)
        If OLD_RESERVED_DATA.Count > 0 Then
            ' The new ID is the last record's ID plus one, so it follows list order rather than
            ' the largest ID.
            result = OLD_RESERVED_DATA.LastOrDefault().ID + 1
        End If
    End If
    Dim fn As String = MyForm.Name
    Dim apf = Path_File
    Dim lst_state = mdl_new_open_save.GetStringFromControlState(MyForm)
    Dim VerisonState = New VerisonState
    VerisonState.ListVerison = lst_state
    VerisonState.Name = r_TenVersion
    VerisonState.ID = result
    VerisonState.FormName = fn
    VerisonState.KyHieu = KYHIEU
    RESERVED_DATA.Add(VerisonState)

    Dim serializedData = SerializeObjectToXmlString(RESERVED_DATA)
    Dim maxNumber As Integer = 0

    For Each version In RESERVED_DATA
        Dim versionName As String = version.Name
        Dim indexStart As Integer = KYHIEU.Length
        Dim indexEnd As Integer = versionName.Length - KYHIEU.Length

        ' StartsWith runs first so that names shorter than KYHIEU never reach Substring with a
        ' negative length. Suffixes that are not a valid Integer are skipped.
        Dim currentNumber As Integer = 0
        ' With KYHIEU "V" and names "V1", "V3" and "Va", maxNumber ends at 3 and the method
        ' returns "OK|4".
        If versionName.StartsWith(KYHIEU) AndAlso Integer.TryParse(versionName.Substring(indexStart, indexEnd), currentNumber) Then
            If currentNumber > maxNumber Then
                maxNumber = currentNumber
            End If
        End If
    Next

    System.IO.File.WriteAllText(apf, serializedData)
    Return "OK|" & (maxNumber + 1)
End Function

Public Sub SaveFormSertting(ByVal MyForm As System.Windows.Forms.Form, ByVal KYHIEU As String)
    'LƯU
    Dim r_TenVersion = "1"
    Dim fn As String = MyForm.Name
    ' This writes into PATH_FORM_SETTINGS without creating it. RestoreFormSetting and
    ' OpenSettingAsVersion are the calls here that create the folder.
    Dim Save_Path_File = PATH_FORM_SETTINGS & fn & EXTENSION_FILE
    Dim result As Integer = 1
    Dim lst_state = mdl_new_open_save.GetStringFromControlState(MyForm)
    Dim RESERVED_DATA As New List(Of VerisonState)
    Dim VerisonState = New VerisonState
    VerisonState.ListVerison = lst_state
    VerisonState.Name = KYHIEU & r_TenVersion
    VerisonState.ID = result
    VerisonState.FormName = fn
    VerisonState.KyHieu = KYHIEU
    ' The file is overwritten with this single record named KYHIEU & "1" with ID 1, so earlier
    ' content is lost.
    RESERVED_DATA.Add(VerisonState)

    Dim serializedData = SerializeObjectToXmlString(RESERVED_DATA)

    System.IO.File.WriteAllText(Save_Path_File, serializedData)
End Sub

Public Sub RestoreFormSetting(ByVal MyForm As System.Windows.Forms.Form)
    'KHÔI PHỤC 
    If (Not IO.Directory.Exists(PATH_FORM_SETTINGS)) Then
        IO.Directory.CreateDirectory(PATH_FORM_SETTINGS)
    End If


    Dim fn As String = MyForm.Name
    Dim PathFormCOnfig = PATH_FORM_SETTINGS & fn & EXTENSION_FILE

    Dim data As List(Of VerisonState)

    If (IO.File.Exists(PathFormCOnfig)) Then
        data = mdl_new_open_save.DeserializeXmlStringToObject(Of List(Of VerisonState))(IO.File.ReadAllText(PathFormCOnfig))
        ' Only the first stored record is applied.
        If data IsNot Nothing AndAlso data.FirstOrDefault() IsNot Nothing Then mdl_new_open_save.RestoreSettingsToForm(MyForm, data.FirstOrDefault().ListVerison)
    End If

End Sub

Public Function SerializeObjectToXmlString(obj As Object) As String
    ' The runtime type sets the XML root, so a List(Of VerisonState) becomes an array element with
    ' VerisonState children.
    Dim xmlSerializer As New XmlSerializer(obj.GetType())

    Dim stringWriter As New System.IO.StringWriter()
    xmlSerializer.Serialize(stringWriter, obj)
    Return stringWriter.ToString()
End Function

Public Function DeserializeXmlStringToObject(Of T As Class)(xmlString As String) As T
    Dim xmlSerializer As New XmlSerializer(GetType(T))

    Using stringReader As New System.IO.StringReader(xmlString)
        Try
            Dim obj As T = CType(xmlSerializer.Deserialize(stringReader), T)
            Return obj
        Catch ex As Exception
            Return Nothing
        End Try
    End Using
End Function

Public Function GetAll(ByVal control As Control, ByVal type As Type) As IEnumerable(Of Control)
    Dim controls = control.Controls.Cast(Of Control)()
    ' The search is recursive. It returns descendants before direct children and matches the exact
    ' type, so classes derived from these controls are not collected.
    Return controls.SelectMany(Of Control)(Function(ctrl) GetAll(ctrl, type)).Concat(controls).Where(Function(c) c.GetType Is type)
End Function
Public Function GetAllControlFromForm(ByVal control As Control) As List(Of Control)
    ' Text boxes and list views whose Tag is "NOTSAVE" are left out of saving. Other control kinds
    ' are always included.
    Dim textboxes = GetAll(control, GetType(TextBox)).ToList().Where(Function(s) s.Tag <> "NOTSAVE").ToList
    Dim checkboxes = GetAll(control, GetType(CheckBox)).ToList
    Dim combos = GetAll(control, GetType(ComboBox)).ToList
    Dim listviews = GetAll(control, GetType(ListView)).ToList().Where(Function(s) s.Tag <> "NOTSAVE").ToList
    Dim RADIOBuTTon = GetAll(control, GetType(RadioButton)).ToList


    Dim arr As New List(Of Control)
    arr.AddRange(textboxes)
    arr.AddRange(checkboxes)
    arr.AddRange(combos)
    arr.AddRange(listviews)
    arr.AddRange(RADIOBuTTon)
    Return arr
End Function

Public Function GetStringFromControlState(ByVal control As Control) As List(Of StateControl)
    Dim controls As List(Of Control) = GetAllControlFromForm(control)
    Dim RESERVED_DATA_BUILDER As New List(Of StateControl)


    For Each c As Control In controls
        Dim sc As New StateControl

        Select Case True

            Case TypeOf c Is TextBox
                sc.ControlType = ControlType.TEXTBOX
                sc.Name = c.Name
                sc.Data = c.Text
            Case TypeOf c Is RadioButton

                sc.ControlType = ControlType.RADIOBUTTON
                sc.Name = c.Name
                sc.Data = DirectCast(c, RadioButton).Checked
            Case TypeOf c Is CheckBox
                sc.ControlType = ControlType.CHECKBOX
                sc.Name = c.Name
                sc.Data = DirectCast(c, CheckBox).Checked
            Case TypeOf c Is ComboBox
                sc.ControlType = ControlType.COMBOBOX
                sc.Name = c.Name
                sc.Data = c.Text

            Case TypeOf c Is ListView
                sc.ControlType = ControlType.LISTVIEW
                sc.Name = c.Name
                ' Each row is every subitem's text (the first is the item text) followed by a tab,
                ' then CRLF. An item "A" with subitem "B" becomes "A", tab, "B", tab, CRLF.
                Dim retVal As New System.Text.StringBuilder
                For Each o As ListViewItem In DirectCast(c, ListView).Items
                    For Each o1 As ListViewItem.ListViewSubItem In o.SubItems
                        retVal.Append(o1.Text)
                        retVal.Append(vbTab)
                    Next
                    retVal.Append(vbCrLf)
                Next
                sc.Data = retVal.ToString
        End Select
        RESERVED_DATA_BUILDER.Add(sc)
    Next
    Return RESERVED_DATA_BUILDER

End Function
Public Sub RestoreSettingsToForm(ByVal form As Control, ByVal data As List(Of StateControl))
    ' A name with no matching control, or data that fails to convert, makes that statement fail
    ' silently and restoring continues.
    On Error Resume Next
    For Each dt In data
        Select Case dt.ControlType
            Case ControlType.TEXTBOX
                ' Find searches nested containers, and the first control with that name is used.
                Dim t1 As TextBox = form.Controls.Find(dt.Name, True).FirstOrDefault
                t1.Text = dt.Data.ToString
            Case ControlType.RADIOBUTTON
                Dim t1 As RadioButton = form.Controls.Find(dt.Name, True).FirstOrDefault
                t1.Checked = Convert.ToBoolean(dt.Data)
            Case ControlType.CHECKBOX
                Dim t1 As CheckBox = form.Controls.Find(dt.Name, True).FirstOrDefault
                t1.Checked = Convert.ToBoolean(dt.Data)
            Case ControlType.COMBOBOX
                Dim t1 As ComboBox = form.Controls.Find(dt.Name, True).FirstOrDefault
                t1.Text = dt.Data.ToString
            Case ControlType.LISTVIEW
                Dim t1 As ListView = form.Controls.Find(dt.Name, True).FirstOrDefault
                t1.Items.Clear()
                Dim ss = dt.Data
                ' Rows split on CRLF or LF with empty rows dropped, which matches the CRLF rows
                ' written by GetStringFromControlState.
                Dim arr As String() = ss.Split({vbCrLf, vbLf}, StringSplitOptions.RemoveEmptyEntries)

                For Each st In arr

                    ' One trailing tab is removed before splitting, so "A", tab, "B", tab gives
                    ' item "A" with subitem "B" and no empty extra subitem.
                    Dim t As String() = If(st.EndsWith(vbTab), st.Substring(0, st.Length - 1), st).Split(vbTab)
                    Dim lvi As New ListViewItem(t(0))
                    For i = 1 To t.Length - 1
                        lvi.SubItems.Add(t(i))
                    Next
                    t1.Items.Add(lvi)

                Next
        End Select

    Next
End Sub
End Module
