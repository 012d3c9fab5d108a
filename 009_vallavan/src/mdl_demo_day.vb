' Implements a trial-license check that ties a registration record to this machine's network
' adapter addresses and to a date fetched from a remote time server. SaveLicenseInfo stamps a
' record with the server date and posts its "$"-joined text to the write endpoint. GetListLicense
' downloads the stored text and parses one record per line. CheckAppHasRegister and
' CheckAppHasExpired both look up the record that shares an address with this machine; the expiry
' check compares its start date with the server's current date against NUM_DATE.
Imports System.Net
Imports System.Globalization
Imports System.Management
Imports System.Text.RegularExpressions

Module mdl_demo_day

    Public URL_TIMESERVER As String = "http://worldtimeapi.org/api/timezone/Asia/Ho_Chi_Minh"
    Public URL_WRITE As String = "http://license-server.example/sxcad/active/date.php"
    Public URL_READ As String = "http://license-server.example/sxcad/active/date.txt"
    ''' <summary>
    ''' Trial length in days. Expiry requires the elapsed days to exceed this value, so with 14 the
    ''' fourteenth day after the start is still valid and the fifteenth is expired.
    ''' </summary>
    Public NUM_DATE As Integer = 14

    ''' <summary>
    ''' Field separator shared by ToString and ParseTextToObject. A field that itself contains "$"
    ''' splits into more than five columns, and that record is then dropped when parsed.
    ''' </summary>
    Public SEPERATE_CHAR As Char = "$"

    Public Function GetStringMacAddress00() As String

        Dim mng_objs As New System.Management.ManagementObjectSearcher("Select * From Win32_BIOS")
        Dim macADD As String = ""

        ' Returns the serial number of the first BIOS object the query yields; the empty string
        ' comes back only when the query yields nothing, since macADD is never changed.
        For Each produitProperty As ManagementObject In mng_objs.Get()

            If macADD = "" Then
                Return produitProperty("SerialNumber").ToString()
            End If
        Next

        Return macADD
    End Function
    Public Function GetStringMacAddress() As String

        Dim list = GetMacAddress()

        ' Produces one "|"-separated string, e.g. "001122AABBCC|001122DDEEFF", which is the form
        ' stored in LicenseInfo.macAddress and split again during lookup.
        Dim result = String.Join("|", list.ToArray)

        Return result
    End Function

    Public Function GetMacAddress() As List(Of String)
        Dim list As New List(Of String)
        For Each nic As System.Net.NetworkInformation.NetworkInterface In System.Net.NetworkInformation.NetworkInterface.GetAllNetworkInterfaces()
            ' Adapters with no hardware address, such as loopback, are skipped.
            If nic.GetPhysicalAddress().ToString.Length > 0 Then
                list.Add(nic.GetPhysicalAddress().ToString)
            End If
        Next
        list.RemoveAll(Function(item) String.IsNullOrEmpty(item))
        Return list
    End Function
    Public Function GetServerTime() As Date
        Dim wc As New WebClient
        Try
            Dim result As String = wc.DownloadString(URL_TIMESERVER)

            'We want to convert the result to Date Type
            Dim date_start = result.Split(",")(2).Split(":")(1).ToString().Replace("""", "").Split("T")(0)

            Return Convert.ToDateTime(date_start)
        Catch ex As Exception
            ' Year 1 is the failure marker that SaveLicenseInfo checks before saving.
            Return New Date(1, 1, 1)
        End Try
    End Function
    Public Function SaveLicenseInfo(licenseInfo As LicenseInfo) As Boolean


        Dim theDate = GetServerTime()
        If theDate.Year = 1 Then
            Return False
        End If
        ' This format must stay in step with the ParseExact pattern in CheckAppHasExpired.
        licenseInfo.dateStart = theDate.ToString("dd/MM/yyyy")
        Try
            Dim webClient As New WebClient()
            webClient.Encoding = Text.Encoding.UTF8

            Dim nvc As New System.Collections.Specialized.NameValueCollection()
            nvc.Add("w", licenseInfo.ToString)
            ' Sends the record as form field "w". The reply is not inspected, so True means only
            ' that the upload did not throw.
            Dim byteReturn As Byte() = webClient.UploadValues(URL_WRITE, "POST", nvc)
            Dim stringReturn As String = Text.Encoding.UTF8.GetString(byteReturn)

            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    Public Function GetListLicense() As List(Of LicenseInfo)

        Dim newList As New List(Of LicenseInfo)
        Dim wc As New WebClient
        Try

            ' Content: dateStart$fullName$email$phone$MAC|MAC|MAC
            Dim result As String = wc.DownloadString(URL_READ)

            ' Splitting on both CR and LF and dropping empty entries handles either line ending
            ' and ignores blank lines.
            Dim arrText = result.Split(Environment.NewLine.ToCharArray, StringSplitOptions.RemoveEmptyEntries)

            For Each text As String In arrText

                Dim itemInfo = New LicenseInfo().ParseTextToObject(text)
                If itemInfo IsNot Nothing Then
                    newList.Add(itemInfo)
                End If
            Next
            ' Lines later in the file come first, so the first match in GetLicenseByMacAddress is
            ' the last matching line.
            newList.Reverse()
            Return newList
        Catch ex As Exception
            Return newList
        End Try
    End Function
    Public Function GetLicenseByMacAddress(macAddress As String, listLicense As List(Of LicenseInfo)) As LicenseInfo
        Dim newLicense = New LicenseInfo
        Dim listMac = macAddress.Split("|")
        For Each itemLicense In listLicense
            Dim listMacSaved = itemLicense.macAddress.Split("|")
            ' One shared address is enough, so a record still matches after adapters are added or
            ' removed.
            Dim hasMacAddress = listMacSaved.Intersect(listMac).Any()
            If hasMacAddress Then
                Return itemLicense
            End If
        Next
        Return Nothing
    End Function
    Public Function CheckAppHasRegister() As Boolean
        Dim result As Boolean = True
        Dim macAddress = mdl_demo_day.GetStringMacAddress()

        Dim listLicense = mdl_demo_day.GetListLicense()
        ' An empty list means either the download failed or no line parsed; both are treated as
        ' unregistered.
        If listLicense.Count = 0 Then
            'We have incorrect with Internet connection
            Return False
        End If

        Dim licenseInfo = mdl_demo_day.GetLicenseByMacAddress(macAddress, listLicense)

        If Not licenseInfo Is Nothing Then
            Return result
        Else
            Return False
        End If
    End Function

    Public Function CheckAppHasExpired() As Boolean
        Dim macAddress = mdl_demo_day.GetStringMacAddress()
        Dim listLicense = mdl_demo_day.GetListLicense

        Dim licenseInfo = mdl_demo_day.GetLicenseByMacAddress(macAddress, listLicense)
        Dim today = mdl_demo_day.GetServerTime()
        ' Drops the time of day so the subtraction counts whole calendar days.
        today = New Date(today.Year, today.Month, today.Day)
        Dim dateStart = Date.ParseExact(licenseInfo.dateStart, "dd/MM/yyyy", CultureInfo.InvariantCulture)

        ' Example: start on day 1 and today on day 16 gives 15, which exceeds 14, so the check
        ' returns True.
        Dim howDays = today.Subtract(dateStart).Days
        If howDays > NUM_DATE Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Function IsEmail(email As String) As Boolean
        ' A Static local is built once and reused across calls.
        Static rgEmail As New Regex("^[_a-z0-9-]+(.[a-z0-9-]+)@[a-z0-9-]+(.[a-z0-9-]+)*(.[a-z]{2,4})$")
        Return rgEmail.IsMatch(email)
    End Function

    Public Function IsPhoneNumber(number As String) As Boolean
        ' Accepts 9 to 12 ASCII digits and nothing else; spaces or a leading plus sign fail.
        Return Regex.Match(number, "^([0-9]{9,12})$").Success
    End Function

    Public Class ServerTime
        Public Property client_ip As String
        Public Property datetime As Date
    End Class
    Public Class LicenseInfo
        Property fullName As String
        Property email As String
        Property phone As String
        Property dateStart As String
        Property macAddress As String
        Public Overrides Function ToString() As String
            ' Field order here must match the column indexes used in ParseTextToObject.
            Return dateStart + SEPERATE_CHAR + fullName + SEPERATE_CHAR +
                email + SEPERATE_CHAR +
                phone + SEPERATE_CHAR +
                macAddress
        End Function
        ''' <summary>
        ''' Ignores the instance it is called on and returns a new object, or Nothing unless the
        ''' text has exactly five columns.
        ''' </summary>
        Public Function ParseTextToObject(text As String) As LicenseInfo

            Dim cols = text.Split(SEPERATE_CHAR)
            If cols.Length = 5 Then
                Dim itemRow = New LicenseInfo
                itemRow.dateStart = cols(0)
                itemRow.fullName = cols(1)
                itemRow.email = cols(2)
                itemRow.phone = cols(3)
                itemRow.macAddress = cols(4)

                Return itemRow
            Else
                Return Nothing
            End If

        End Function
    End Class
End Module
