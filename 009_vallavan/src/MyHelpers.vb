' Implements machine-bound licensing, where this PC's identity is its disk serial numbers, read
' once through WMI and joined with '|'. A licence record is an ItemLicense serialized to XML,
' AES-encrypted with MY_KEY and Base64-encoded. The server's key2 list holds one such line per
' licence, and the same form is cached in the current user's registry through RegistryManager.
' CheckLicenseOnlineAndOffline matches against the server list when online and caches the first
' match; offline, it decrypts the cached record and compares disk serials. Other functions check a
' serial key against the key1 and key2 lists, build a record for this PC and post it to the
' server.
Imports System.IO
Imports Microsoft.Win32
Imports System.Management
Imports System.Text
Imports System.Security.Cryptography
Imports System.Xml.Serialization
Imports System.Net

Module MyHelpers
    Public PC_NAME As String = System.Environment.MachineName
    ''' <summary>
    ''' key1 is read as a plain list of serial keys and key2 as one encrypted licence record per
    ''' line; URL_SAVE receives new records as a form post.
    ''' </summary>
    Public URL_KEY1 As String = "http://license-server.example/sxcad/active/key1.txt"
    Public URL_KEY2 As String = "http://license-server.example/sxcad/active/lic_key/key2.txt"
    Public URL_SAVE As String = "http://license-server.example/sxcad/active/lic_key/key2.php"
    ''' <summary>
    ''' Passphrase for every AES_Encrypt and AES_Decrypt call here; changing it makes existing
    ''' registry caches and server records undecryptable.
    ''' </summary>
    Public Const MY_KEY As String = "YOUR_LICENSE_ENCRYPTION_KEY"


    ''' <summary>
    ''' Computed once when the module is first used: two disks with serials S1 and S2 give "S1|S2".
    ''' Comparisons split on '|' again, so a licence matches when any one disk is shared.
    ''' </summary>
    Public HDD_SERIAL As String = GetHDDFromString(GetHddSerialNumbers())

    ''' <summary>
    ''' An exception ends in the empty Catch, so the function falls through to the default Boolean
    ''' value False.
    ''' </summary>
    Function CheckLicenseOnlineAndOffline() As Boolean
        Try
            'bat buoc checklencese online truoc

            If CheckInternetConnection() = False Then 'khong co internet, check offline
                'read tu registerty
                Dim strKeyCrypted As String = RegistryManager.ReadKey()
                ' No cached record means this machine was never validated online, so the offline
                ' check fails.
                If strKeyCrypted Is Nothing Then Return False
                Dim strKey As String = AES_Decrypt(strKeyCrypted, MY_KEY)
                ' If the decrypted text is not valid XML this gives Nothing, and reading imem.HDD
                ' then throws, which the outer Catch turns into False.
                Dim imem As ItemLicense = DeserializeXmlStringToObject(Of ItemLicense)(strKey)

                Dim strHDD As String = imem.HDD
                Return CompareTwoHDDSerial(strHDD, HDD_SERIAL)

            End If
            'neu online
            Dim status As LicenseStatus = CheckLicenseFromServer()
            ' The cache is written only when no registry value exists; an existing record is not
            ' replaced here, so offline checks keep using the disks stored at the first online
            ' success.
            If status.IsValid = True Then
                Dim strKey As String = RegistryManager.ReadKey()
                If strKey Is Nothing Then
                    Dim strJson As String = SerializeObjectToXmlString(status.License)
                    Dim strValueCrypted As String = AES_Encrypt(strJson, MY_KEY)
                    RegistryManager.WriteKey(strValueCrypted)
                End If

            End If

            Return status.IsValid
        Catch ex As Exception
        End Try

    End Function

    ''' <summary>
    ''' True when the two '|'-joined lists share at least one serial; for example "A|B" and "C|B"
    ''' match on B. The match is exact and case-sensitive, and empty segments are ignored.
    ''' </summary>
    Function CompareTwoHDDSerial(ByVal strhdd1 As String, ByVal strhdd2 As String) As Boolean
        'tach ra cac so hdd rieng biet
        Dim array1() As String = strhdd1.Split(New String() {"|"}, StringSplitOptions.RemoveEmptyEntries)
        Dim array2() As String = strhdd2.Split(New String() {"|"}, StringSplitOptions.RemoveEmptyEntries)
        For Each s1 As String In array1
            For Each s2 As String In array2
                If s1 = s2 Then Return True
            Next
        Next

        Return False
    End Function

    Function CheckLicenseFromServer() As LicenseStatus
        Return CheckLicenseOnlineForLogin(HDD_SERIAL)
    End Function

    'Ham check online lics
    'tra ve licencestatus
    Function CheckLicenseOnlineForLogin(ByVal serialHDD As String) As LicenseStatus
        ' Downloads and decrypts the whole key2 list on every call. The first record sharing any
        ' disk serial with serialHDD is returned as License; otherwise IsValid stays False and
        ' License stays Nothing.
        Dim alic As List(Of ItemLicense) = GetAllLicenseFromServer()
        Dim result As LicenseStatus = New LicenseStatus
        result.IsValid = False
        For Each vlic As ItemLicense In alic
            Dim arrHdd1() As String = vlic.HDD.Split(New String() {"|"}, StringSplitOptions.RemoveEmptyEntries)
            Dim arrHDD2() As String = serialHDD.Split(New String() {"|"}, StringSplitOptions.RemoveEmptyEntries)

            For Each h1 As String In arrHdd1
                For Each h2 As String In arrHDD2
                    If h1 = h2 Then
                        result.IsValid = True
                        result.License = vlic
                        Return result
                    End If
                Next
            Next


        Next

        Return result
    End Function


    ''' <summary>
    ''' An unknown key gives IsValid True, meaning it is free to register. A known key gives True if
    ''' its record shares a disk with this PC; otherwise it gives False, with License set to the
    ''' record that owns the key.
    ''' </summary>
    Function CheckLicenseOnlineForRegister(ByVal key As String) As LicenseStatus
        'hàm check đăng ký 
        Dim alic As List(Of ItemLicense) = GetAllLicenseFromServer()
        Dim existKey As Boolean = alic.Any(Function(x) x.SERIAL_KEY = key)
        Dim result As New LicenseStatus
        If existKey Then
            Dim item As ItemLicense = alic.Where(Function(x) x.SERIAL_KEY = key).FirstOrDefault

            Dim strHDD As String = item.HDD
            'tach ra cac so hdd rieng biet
            Dim array1() As String = strHDD.Split(New String() {"|"}, StringSplitOptions.RemoveEmptyEntries)
            Dim array2() As String = HDD_SERIAL.Split(New String() {"|"}, StringSplitOptions.RemoveEmptyEntries)
            For Each s1 As String In array1
                For Each s2 As String In array2
                    If s1 = s2 Then
                        'khop HDD
                        result.IsValid = True

                        ' License is left unset on this path.
                        Return result


                    End If
                Next
            Next
            result.IsValid = False
            result.License = item

            Return result
        Else
            result.IsValid = True
            Return result
        End If

    End Function

    Function GetAllLicenseFromServer() As List(Of ItemLicense)
        Dim result As New List(Of ItemLicense)
        '1.doc key2
        Dim sdata As String = GetDataKey2()
        ' An empty download gives an empty list; network errors raised by ReadTextFromUrl are not
        ' caught here.
        If sdata.Length = 0 Then Return result

        '2. Giai ma AES -> get text so many items
        Dim arrResponse() As String = sdata.Split(New String() {vbLf, vbCr}, StringSplitOptions.RemoveEmptyEntries)
        For Each strKey As String In arrResponse
            If strKey Is Nothing Then Continue For
            Dim vjson As String = AES_Decrypt(strKey, MY_KEY)
            'phan tich deserial to class
            Dim item As ItemLicense = DeserializeXmlStringToObject(Of ItemLicense)(vjson)
            ' Lines whose decrypted text does not deserialize to an ItemLicense are skipped.
            If Not item Is Nothing Then result.Add(item)
        Next

        ' VB compares a string with Nothing as if it were empty, so records with a null or empty
        ' ID are dropped.
        Return result.Where(Function(x) x.ID <> Nothing).ToList

    End Function

    ''' <summary>
    ''' Encrypts the record the same way as the registry cache and posts it as form field w. Success
    ''' is judged only by whether the response text contains OK.
    ''' </summary>
    Function SaveLicenseKeyToServer(ByVal key As ItemLicense) As Boolean
        Dim strJson As String = SerializeObjectToXmlString(key)
        Dim strValueCrypted As String = AES_Encrypt(strJson, MY_KEY)
        'Post len server
        Dim formData As Dictionary(Of String, String) = New Dictionary(Of String, String)
        formData.Add("w", strValueCrypted)
        Dim results As String = PostFormData(URL_SAVE, formData)
        If results.Contains("OK") Then Return True

        Return False
    End Function

    Public Function PostFormData(ByVal url As String, _
                                 ByVal formData As Dictionary(Of String, String)) As String
        Using webClient As New WebClient()
            Dim nameValueCollection As New Specialized.NameValueCollection()
            For Each item As KeyValuePair(Of String, String) In formData
                nameValueCollection.Add(item.Key, item.Value)
            Next

            ' UploadValues sends the collection URL-encoded in the request body; an HTTP error
            ' status raises a WebException to the caller.
            Dim responseBytes As Byte() = webClient.UploadValues(url, "POST", nameValueCollection)
            Dim responseText As String = Encoding.UTF8.GetString(responseBytes)
            Return responseText
        End Using
    End Function

    ''' <summary>
    ''' '|' characters are stripped from each key1 line and the line is trimmed, which also removes
    ''' a trailing CR, before an exact, case-sensitive match with key.
    ''' </summary>
    Function CheckKeyHasExistedServer(ByVal key As String) As Boolean
        '1.doc key1
        Dim sdata As String = GetDataKey1()
        If String.IsNullOrEmpty(sdata) Then Return False
        Dim arr() As String = sdata.Split(New String() {vbLf}, StringSplitOptions.RemoveEmptyEntries)
        Dim arrkey As List(Of String) = New List(Of String)
        For Each i As String In arr
            arrkey.Add(i.Replace("|", "").Trim)
        Next
        Return arrkey.Any(Function(x) x = key)


    End Function

    Function GetDataKey1() As String
        Return ReadTextFromUrl(URL_KEY1)
    End Function

    Function GetDataKey2() As String
        Return ReadTextFromUrl(URL_KEY2)
    End Function

    ''' <summary>
    ''' Builds the record to register for this PC; ID comes from the fresh GUID set by the
    ''' ItemLicense initializer.
    ''' </summary>
    Function GetAllPCInfo(ByVal SerialKey As String) As ItemLicense
        Dim item As ItemLicense = New ItemLicense
        item.PCNAME = PC_NAME
        item.SERIAL_KEY = SerialKey
        item.HDD = HDD_SERIAL
        item.CREATED_DATE = DateTime.Now
        Return item
    End Function

    ''' <summary>
    ''' Returns the whole response body as text; exceptions from OpenRead propagate to the caller.
    ''' </summary>
    Function ReadTextFromUrl(ByVal url As String) As String
        Dim objClient = New WebClient()
        Dim strmDataServers As Stream = objClient.OpenRead(url)
        Dim objReader As New StreamReader(strmDataServers)
        Dim sdata As String = objReader.ReadToEnd()
        objReader.Close()
        strmDataServers.Close()
        Return sdata
    End Function

    Function ValidateSerialKey(ByVal key As String) As Boolean
        ' Only the shape is checked: 19 characters split by exactly three dashes, as in four
        ' groups of 4 plus 3 dashes. Group lengths and characters are not checked.
        If key.Length <> 19 Then Return False
        Dim arr() As String = key.Split("-"c)
        If arr.Length <> 4 Then Return False
        Return True
    End Function

    Public Function SerializeObjectToXmlString(ByVal obj As Object) As String
        ' The serializer is built for the runtime type, so obj must be a public type with a
        ' parameterless constructor. Writing through a StringWriter makes the XML declaration say
        ' utf-16.
        Dim xmlSerializer As XmlSerializer = New XmlSerializer(obj.GetType())
        Dim sb As New StringWriter
        xmlSerializer.Serialize(sb, obj)

        Return sb.ToString
    End Function

    Public Function DeserializeXmlStringToObject(Of T As Class)(xmlString As String) As T

        Dim resultingMessage As T = Nothing
        Dim ser As XmlSerializer = New XmlSerializer(GetType(T))
        Using tr As StringReader = New StringReader(xmlString)
            Try
                ' Malformed XML or a mismatched root element is swallowed, and Nothing is returned
                ' instead.
                resultingMessage = ser.Deserialize(tr)
            Catch
            End Try
        End Using

        Return resultingMessage

    End Function

    Function GetHDDFromString(ByVal listSerialHDD As List(Of String)) As String
        ' '|' is the separator that every comparison splits on again; with no disks the result
        ' contains no serials, so no comparison can succeed.
        Return String.Join("|", listSerialHDD.ToArray)

    End Function

    Function GetHddSerialNumbers() As List(Of String)
        Dim result As New List(Of String)
        Try

            ' Each physical disk's SerialNumber is trimmed, and non-blank values are kept in
            ' enumeration order.
            Dim searcher As ManagementObjectSearcher = New ManagementObjectSearcher("SELECT * FROM Win32_DiskDrive")
            Dim driveCollection As ManagementObjectCollection = searcher.Get()

            For Each drive As ManagementObject In driveCollection
                Dim strSerialHDD As String = Convert.ToString(drive("SerialNumber")).Trim
                If Not String.IsNullOrEmpty(strSerialHDD) Then result.Add(strSerialHDD)
            Next
        Catch ex As Exception
            ' Nothing, not an empty list, signals that the WMI query itself failed.
            Return Nothing
        End Try

        Return result

    End Function

    ''' <summary>
    ''' Any response from a public web site within 1.5 seconds counts as online; any exception, such
    ''' as a timeout or name-resolution failure, means offline.
    ''' </summary>
    Private Function CheckInternetConnection() As Boolean

        Dim hURL As Uri = New System.Uri("http://www.google.com")

        ' Create the web request
        Dim hWebRequest As System.Net.WebRequest

        ' Get Web request
        hWebRequest = WebRequest.Create(hURL)

        ' Set a 1.5 second timeout
        hWebRequest.Timeout = 1500

        Try
            ' Read the response
            Dim hWebResponse As WebResponse
            hWebResponse = hWebRequest.GetResponse()

            ' Dispose
            hWebResponse.Close()
            hWebRequest = Nothing

            Return True

        Catch

            ' Dispose
            hWebRequest = Nothing
            Return False
        End Try

    End Function

    Public Function AES_Encrypt(ByVal input As String, Optional ByVal pass As String = MY_KEY) As String
        Dim AES As New System.Security.Cryptography.RijndaelManaged
        Dim Hash_AES As New System.Security.Cryptography.MD5CryptoServiceProvider
        Dim encrypted As String = ""
        Try
            ' The 32-byte key comes from the 16-byte MD5 digest: bytes 0–14 get digest bytes 0–14,
            ' bytes 15–30 get the whole digest (the second copy overwrites byte 15), and byte 31
            ' stays zero. AES_Decrypt must derive it identically.
            Dim hash(31) As Byte
            Dim temp As Byte() = Hash_AES.ComputeHash(System.Text.Encoding.ASCII.GetBytes(pass))
            Array.Copy(temp, 0, hash, 0, 16)
            Array.Copy(temp, 0, hash, 15, 16)
            AES.Key = hash
            ' ECB with the default PKCS7 padding uses no IV, so the same input and pass always
            ' give the same Base64 output.
            AES.Mode = Security.Cryptography.CipherMode.ECB
            Dim DESEncrypter As System.Security.Cryptography.ICryptoTransform = AES.CreateEncryptor
            Dim Buffer As Byte() = System.Text.Encoding.UTF8.GetBytes(input)
            encrypted = Convert.ToBase64String(DESEncrypter.TransformFinalBlock(Buffer, 0, Buffer.Length))
            Return encrypted
        Catch ex As Exception
            ' Any failure gives Nothing rather than an exception.
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Reverses AES_Encrypt with the same key derivation and mode.
    ''' </summary>
    Public Function AES_Decrypt(ByVal input As String, Optional ByVal pass As String = MY_KEY) As String
        Dim AES As New System.Security.Cryptography.RijndaelManaged
        Dim Hash_AES As New System.Security.Cryptography.MD5CryptoServiceProvider
        Dim decrypted As String = ""
        Try
            Dim hash(31) As Byte
            Dim temp As Byte() = Hash_AES.ComputeHash(System.Text.Encoding.ASCII.GetBytes(pass))
            Array.Copy(temp, 0, hash, 0, 16)
            Array.Copy(temp, 0, hash, 15, 16)
            AES.Key = hash
            AES.Mode = Security.Cryptography.CipherMode.ECB
            Dim DESDecrypter As System.Security.Cryptography.ICryptoTransform = AES.CreateDecryptor
            Dim Buffer As Byte() = Convert.FromBase64String(input)
            decrypted = System.Text.Encoding.UTF8.GetString(DESDecrypter.TransformFinalBlock(Buffer, 0, Buffer.Length))
            Return decrypted
        Catch ex As Exception
            ' Invalid Base64, a wrong pass or bad padding all give Nothing.
            Return Nothing
        End Try
    End Function

End Module
