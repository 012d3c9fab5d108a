''' <summary>
''' Reads and writes application settings in the Windows registry, by default under the current
''' user's hive. Each shared Regs function builds a fresh ModifyRegistry for the given path. Most
''' Get overloads write the caller's default when the value is absent, so the first read seeds the
''' registry and later reads return the stored value. Booleans are kept as 1 or 0, and dates as six
''' separate integer values in a child key. ModifyRegistry places relative paths under a fixed
''' SOFTWARE prefix and uppercases value names on read and write. It catches registry exceptions and
''' returns Nothing, zero or False instead.
''' </summary>
Public Class Regs
    ''' <summary>
    ''' Seeds the default when the value is missing, then rereads it; converting the stored object
    ''' is left to Maths.CDouble, with the default passed as its second argument.
    ''' </summary>
    Public Shared Function [Get](path As String, kname As String, value As Double) As Double
        Dim reg As New ModifyRegistry(path)
        If reg.Readobject(kname) Is Nothing Then reg.Write(kname, value)
        Return Maths.CDouble(reg.Readobject(kname), value)
    End Function
    Public Shared Function [Get](path As String, kname As String, value As Integer) As Integer
        Dim reg As New ModifyRegistry(path)
        If reg.Readobject(kname) Is Nothing Then reg.Write(kname, value)
        ' Covers a write that failed: if the reread is still Nothing, the default is returned
        ' rather than calling ToString on Nothing.
        If reg.Readobject(kname) Is Nothing Then Return value
        Return Maths.CInt(reg.Readobject(kname).ToString, value)
    End Function
    ''' <summary>
    ''' Unlike the other overloads this never writes. A missing value, or one outside the inclusive
    ''' bounds, yields the default; with min 1, max 10 and default 5, a stored 10 returns 10 while a
    ''' stored 15 or 0 returns 5.
    ''' </summary>
    Public Shared Function [Get](path As String, kname As String, value As Integer, min As Integer, max As Integer) As Integer
        Dim reg As New ModifyRegistry(path)
        If reg.Readobject(kname) Is Nothing Then 
          Return value
        End If
        Dim valTmp As Integer = Maths.CInt(reg.Readobject(kname).ToString, value)
        If valTmp > max OrElse valTmp < min Then 
          Return value
        End If
        Return Maths.CInt(reg.Readobject(kname).ToString, value)

    End Function
    ''' <summary>
    ''' Works like the string Get, but an empty stored string also falls back to the default. A
    ''' failed write gives an empty string here too, since Convert.ToString of Nothing is empty, so
    ''' it also returns value.
    ''' </summary>
    Public Shared Function GetNotNull(path As String, kname As String, value As String) As String
        Dim reg As New ModifyRegistry(path)
        If reg.Readobject(kname) Is Nothing Then reg.Write(kname, value)
        Dim str As String = Convert.ToString(reg.Readobject(kname))
        If str = "" Then str = value
        Return str
    End Function
    Public Shared Function [Get](path As String, kname As String, value As String) As String
        Dim reg As New ModifyRegistry(path)
        If reg.Readobject(kname) Is Nothing Then reg.Write(kname, value)
        ' Returns an empty string, not Nothing, if the value is still missing after the seeding
        ' write.
        Return Convert.ToString(reg.Readobject(kname))
    End Function
    Public Shared Function GetTrueFalse(path As String, kname As String, value As Boolean) As Boolean
        Dim reg As New ModifyRegistry(path)
        Dim ret As Integer = 1
        ' Booleans are stored as integers, so a missing or non-integer value, such as the text
        ' "yes", is overwritten with 1 or 0 from the default. The initial 1 in ret is discarded by
        ' TryParse.
        If reg.Readobject(kname) Is Nothing OrElse Not Integer.TryParse(reg.Readobject(kname).ToString, ret) Then
            reg.Write(kname, If(value, 1, 0))
        End If
        Dim stored = reg.Readobject(kname)
        If stored Is Nothing Then Return value
        ' Only a stored 1 reads as True; any other integer, for example 2, reads as False.
        Return Convert.ToInt16(stored) = 1
    End Function
    ''' <summary>
    ''' Treats the string stored under kname (seeded with "C:\") as a file system path and takes
    ''' that item's last write time. It stores the parts under the child key path\kname, so the same
    ''' kname names both a string value and a child key of path.
    ''' </summary>
    Public Shared Function SetDateTime(path As String, kname As String) As DateTime
        Dim dt As DateTime = System.IO.File.GetLastWriteTime(Regs.Get(path, kname, "C:\"))
        Dim str As String = path & "\" & kname
        Regs.Set(str, "Year", dt.Year)
        Regs.Set(str, "Month", dt.Month)
        Regs.Set(str, "Day", dt.Day)
        Regs.Set(str, "Hour", dt.Hour)
        Regs.Set(str, "Minute", dt.Minute)
        Regs.Set(str, "Second", dt.Second)
        Return dt
    End Function
    ''' <summary>
    ''' Stores each component as a separate integer value; milliseconds are dropped, so reading them
    ''' back restores the time only to the second.
    ''' </summary>
    Public Shared Sub SetDateTime(path As String, kname As String, dt As DateTime)
        Dim str As String = path & "\" & kname
        Regs.Set(str, "Year", dt.Year)
        Regs.Set(str, "Month", dt.Month)
        Regs.Set(str, "Day", dt.Day)
        Regs.Set(str, "Hour", dt.Hour)
        Regs.Set(str, "Minute", dt.Minute)
        Regs.Set(str, "Second", dt.Second)
    End Sub
    Public Shared Sub SetTrueFalse(path As String, kname As String, val As Boolean)
        Dim reg As New ModifyRegistry(path)
        reg.Write(kname, If(val, 1, 0))
    End Sub
    ''' <summary>
    ''' The registry data type follows the runtime type of value; for example, an Integer becomes a
    ''' DWORD and a String becomes a string value.
    ''' </summary>
    Public Shared Sub [Set](path As String, kname As String, value As Object)
        Dim reg As New ModifyRegistry(path)
        reg.[Write](kname, value)
    End Sub
    Public Class ModifyRegistry
        Property ShowError As Boolean
        Public Sub New(sKey As String)
            ' A key that already contains SOFTWARE\ anywhere, in any case, is used as given.
            ' Otherwise it is nested beneath the fixed prefix, so "App\Settings" ends up as the
            ' prefix followed by "App\Settings".
            If Not sKey.ToUpper.Contains("SOFTWARE\") Then
                SubKey = ("SOFTWARE\TallaVio\DotNet\") & sKey
            Else
                SubKey = sKey
            End If
        End Sub
        ''' <summary>
        ''' Sub Key to work with
        ''' </summary>
        Property SubKey As String
        ''' <summary>
        ''' Base Registry Key to work with
        ''' </summary>
        Property BaseRegistryKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser
        ''' <summary>
        ''' read the subkey value
        ''' </summary>
        ''' <param name="KeyName">Name of Key</param>
        Function Read(KeyName As String) As String
            Dim rk As Microsoft.Win32.RegistryKey = Me.BaseRegistryKey
            Dim sk1 As Microsoft.Win32.RegistryKey = rk?.OpenSubKey(Me.SubKey)
            ' A missing subkey returns Nothing, which the Regs callers treat as an unset value.
            If sk1 Is Nothing Then Return Nothing
            Try
                Return CStr(sk1.GetValue(KeyName.ToUpper))
            Catch e As Exception
                ShowErrorMessage(e, "Reading registry " & KeyName.ToUpper())
                Return Nothing
            End Try
        End Function
        Function Readobject(KeyName As String) As Object
            ' The key is opened read-only and disposed on every call, so each Readobject reopens
            ' it; the Get overloads open it several times per call.
            Using sk1 As Microsoft.Win32.RegistryKey = Me.BaseRegistryKey?.OpenSubKey(Me.SubKey)
                If sk1 Is Nothing Then Return Nothing
                Try
                    Return sk1.GetValue(KeyName.ToUpper)
                Catch e As Exception
                    ShowErrorMessage(e, "Reading registry " & KeyName.ToUpper())
                    Return Nothing
                End Try
            End Using
        End Function
        ''' <summary>
        ''' write a new subkey value
        ''' </summary>
        ''' <param name="KeyName">Name of Key</param>
        ''' <param name="Value">Value to be assigned to key</param>
        Function Write(KeyName As String, Value As Object) As Boolean
            Try
                Dim rk As Microsoft.Win32.RegistryKey = Me.BaseRegistryKey
                If rk Is Nothing Then Return False
                ' CreateSubKey opens the key for writing and creates any missing parts of the
                ' path, so the first write to a new setting does not need the key to exist.
                Using sk1 As Microsoft.Win32.RegistryKey = rk.CreateSubKey(Me.SubKey)
                    sk1.SetValue(KeyName.ToUpper, Value)
                End Using
                Return True
            Catch e As Exception
                ShowErrorMessage(e, "Writing registry " & KeyName.ToUpper())
            End Try
            Return False
        End Function
        ''' <summary>
        ''' delete key
        ''' </summary>
        ''' <param name="KeyName">Name of Key Value</param>
        Function DeleteKey(KeyName As String) As Boolean
            Try
                Dim rk As Microsoft.Win32.RegistryKey = Me.BaseRegistryKey
                ' CreateSubKey makes the subkey exist afterwards even if only a value delete was
                ' wanted. A value name that is absent makes DeleteValue throw, so the method
                ' returns False for it.
                Dim sk1 As Microsoft.Win32.RegistryKey = rk.CreateSubKey(Me.SubKey)
                If sk1 Is Nothing Then
                    Return True
                Else
                    sk1.DeleteValue(KeyName)
                End If
                Return True
            Catch e As Exception
                ShowErrorMessage(e, "Deleting SubKey " & Me.SubKey)
                Return False
            End Try
        End Function
        ''' <summary>
        ''' delete subkey tree 
        ''' </summary>
        Function DeleteSubKeyTree() As Boolean
            Try
                Dim rk As Microsoft.Win32.RegistryKey = Me.BaseRegistryKey
                Dim sk1 As Microsoft.Win32.RegistryKey = rk.OpenSubKey(Me.SubKey)
                ' An absent subkey is treated as success, so the result is True whether or not
                ' anything was deleted.
                If Not sk1 Is Nothing Then rk.DeleteSubKeyTree(Me.SubKey)
                Return True
            Catch e As Exception
                ShowErrorMessage(e, "Deleting SubKey " & Me.SubKey)
                Return False
            End Try
        End Function
        ''' <summary>
        ''' return count of subkeys
        ''' </summary>
        Function SubKeyCount() As Integer
            Try
                Dim rk As Microsoft.Win32.RegistryKey = Me.BaseRegistryKey
                Dim sk1 As Microsoft.Win32.RegistryKey = rk.OpenSubKey(Me.SubKey)
                ' A missing subkey counts as zero subkeys rather than an error.
                If sk1 Is Nothing Then
                    Return 0
                Else
                    Return sk1.SubKeyCount
                End If
            Catch e As Exception
                ShowErrorMessage(e, "Retriving subkeys of " & Me.SubKey)
                Return 0
            End Try
        End Function
        ''' <summary>
        ''' return array of subkey names
        ''' </summary>
        Function Subkeys() As String()
            Try
                Dim rk As Microsoft.Win32.RegistryKey = Me.BaseRegistryKey
                Dim sk1 As Microsoft.Win32.RegistryKey = rk.OpenSubKey(Me.SubKey)
                If Not sk1 Is Nothing Then
                    Return sk1.GetSubKeyNames
                Else
                    ' Returns Nothing, not an empty array, when the subkey is missing, so callers
                    ' must test for it before iterating.
                    Return Nothing
                End If
            Catch e As Exception
                ShowErrorMessage(e, "Retriving subkeys of " & Me.SubKey)
                Return Nothing
            End Try
        End Function
        ''' <summary>
        ''' return array of value names
        ''' </summary>
        Function Subvalues() As String()
            Try
                Dim rk As Microsoft.Win32.RegistryKey = Me.BaseRegistryKey
                Dim sk1 As Microsoft.Win32.RegistryKey = rk.OpenSubKey(Me.SubKey)
                If Not sk1 Is Nothing Then
                    ' Lists value names as stored; names written through Write appear uppercased.
                    Return sk1.GetValueNames
                Else
                    Return Nothing
                End If
            Catch e As Exception
                ShowErrorMessage(e, "Retriving subkeys of " & Me.SubKey)
                Return Nothing
            End Try
        End Function
        ''' <summary>
        ''' return count of values in a certain key
        ''' </summary>
        Function ValueCount() As Integer
            Try
                Dim rk As Microsoft.Win32.RegistryKey = Me.BaseRegistryKey
                Dim sk1 As Microsoft.Win32.RegistryKey = rk.OpenSubKey(Me.SubKey)
                If Not sk1 Is Nothing Then
                    Return sk1.ValueCount
                Else
                    ' A missing subkey counts as holding zero values.
                    Return 0
                End If
            Catch e As Exception
                ShowErrorMessage(e, "Retriving keys of " & Me.SubKey)
                Return 0
            End Try
        End Function
        Private Sub ShowErrorMessage(e As Exception, Title As String)

        End Sub
    End Class
End Class
