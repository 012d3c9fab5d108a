' Stores per-user settings in the Windows registry and reads them back, falling back to a supplied
' default. Each shared Get or Set call builds a new ModifyRegistry for its path, which resolves
' the path under HKEY_CURRENT_USER and upper-cases value names on every read and write. Most Get
' overloads write the default the first time a value is missing, so later reads see a stored
' value. Booleans are kept as 1 or 0 integers. Timestamps are stored as six component values under
' a child key named after kname.
Imports Microsoft.Win32
Imports System.IO

Namespace Tao_Thep
Public Class Regs

    ''' <summary>
    ''' When the value is missing, the default is written and then read back. Maths.CDouble is also
    ''' given the default for the conversion.
    ''' </summary>
    Public Shared Function [Get](ByVal path As String, ByVal kname As String, ByVal value As Double) As Double
        Dim f As New Regs.ModifyRegistry(path)
        If f.Readobject(kname) Is Nothing Then
            f.Write(kname, value)
        End If

        Return Maths.CDouble(f.Readobject(kname), value)
    End Function

    ''' <summary>
    ''' Works like the Double overload: a missing value is first stored as the default, and the text
    ''' of the stored value is converted with the default as fallback.
    ''' </summary>
    Public Shared Function [Get](ByVal path As String, ByVal kname As String, ByVal value As Integer) As Integer
        Dim f As New Regs.ModifyRegistry(path)
        If f.Readobject(kname) Is Nothing Then
            f.Write(kname, value)
        End If

        Return Maths.CInt(f.Readobject(kname).ToString(), value)
    End Function
    ''' <summary>
    ''' Unlike the other overloads, a missing value is not written. A stored value outside min..max
    ''' also returns the default and stays in the registry unchanged. For example, with min 1 and
    ''' max 10, a stored 15 returns the default and 15 remains stored.
    ''' </summary>
    Public Shared Function [Get](ByVal path As String, ByVal kname As String, ByVal value As Integer, ByVal min As Integer, ByVal max As Integer) As Integer
        Dim f As New Regs.ModifyRegistry(path)

        If f.Readobject(kname) Is Nothing Then
            Return value
        End If

        Dim ret As Integer = Maths.CInt(f.Readobject(kname).ToString(), value)
        If ret > max OrElse ret < min Then
            Return value
        End If
        Return Maths.CInt(f.Readobject(kname).ToString(), value)
    End Function
    ''' <summary>
    ''' An empty stored string returns the default, but the registry keeps the empty value. A
    ''' missing value is first written as the default.
    ''' </summary>
    Public Shared Function GetNotNull(ByVal path As String, ByVal kname As String, ByVal value As String) As String
        Dim f As New Regs.ModifyRegistry(path)
        If f.Readobject(kname) Is Nothing Then
            f.Write(kname, value)
        End If

        Dim ret As String = f.Readobject(kname).ToString()
        If ret = "" Then
            ret = value
        End If
        Return ret
    End Function
    ''' <summary>
    ''' Returns the stored text as it is, empty or not. Convert.ToString gives an empty string for a
    ''' Nothing result.
    ''' </summary>
    Public Shared Function [Get](ByVal path As String, ByVal kname As String, ByVal value As String) As String
        Dim f As New Regs.ModifyRegistry(path)
        If f.Readobject(kname) Is Nothing Then
            f.Write(kname, value)
        End If

        Return Convert.ToString(f.Readobject(kname))
    End Function
    ''' <summary>
    ''' Rewrites the value from the default when it is missing or its text does not parse as an
    ''' integer. Only an exact 1 reads as True, so a stored 2 returns False. intBuf only receives
    ''' the TryParse result.
    ''' </summary>
    Public Shared Function GetTrueFalse(ByVal path As String, ByVal kname As String, ByVal value As Boolean) As Boolean
        Dim f As New Regs.ModifyRegistry(path)
        Dim intBuf As Integer = 1
        If f.Readobject(kname) Is Nothing OrElse Not Integer.TryParse(f.Readobject(kname).ToString(), intBuf) Then
            f.Write(kname, If(value, 1, 0))
        End If

        Return Convert.ToInt16(f.Readobject(kname)) = 1
    End Function

    ''' <summary>
    ''' The value under kname holds a file path, with "C:\" written as its default if missing. The
    ''' file's last write time is split into components under the child key path\kname and is also
    ''' returned.
    ''' </summary>
    Public Shared Function SetDateTime(ByVal path As String, ByVal kname As String) As DateTime
        Dim dt As DateTime = File.GetLastWriteTime(Regs.[Get](path, kname, "C:\"))
        Dim fullPath As String = path & "\" & kname
        Regs.[Set](fullPath, "Year", dt.Year)
        Regs.[Set](fullPath, "Month", dt.Month)
        Regs.[Set](fullPath, "Day", dt.Day)
        Regs.[Set](fullPath, "Hour", dt.Hour)
        Regs.[Set](fullPath, "Minute", dt.Minute)
        Regs.[Set](fullPath, "Second", dt.Second)
        Return dt
    End Function
    ''' <summary>
    ''' Writes the same six components as the other overload, but takes them from the given dt
    ''' rather than from a file.
    ''' </summary>
    Public Shared Sub SetDateTime(ByVal path As String, ByVal kname As String, ByVal dt As DateTime)
        Dim fullPath As String = path & "\" & kname
        Regs.[Set](fullPath, "Year", dt.Year)
        Regs.[Set](fullPath, "Month", dt.Month)
        Regs.[Set](fullPath, "Day", dt.Day)
        Regs.[Set](fullPath, "Hour", dt.Hour)
        Regs.[Set](fullPath, "Minute", dt.Minute)
        Regs.[Set](fullPath, "Second", dt.Second)
        Return
    End Sub
    ''' <summary>
    ''' Writes 1 or 0, the same encoding that GetTrueFalse reads.
    ''' </summary>
    Public Shared Sub SetTrueFalse(ByVal path As String, ByVal kname As String, ByVal val As Boolean)
        Dim f As New Regs.ModifyRegistry(path)
        f.Write(kname, If(val, 1, 0))
        Return
    End Sub
    ''' <summary>
    ''' Passes the object unchanged to RegistryKey.SetValue, which picks the registry value kind
    ''' from the runtime type, e.g. DWORD for an Integer and a string for a String.
    ''' </summary>
    Public Shared Sub [Set](ByVal path As String, ByVal kname As String, ByVal value As Object)
        Dim f As New Regs.ModifyRegistry(path)
        f.Write(kname, value)
    End Sub

    ''' <summary>
    ''' Wraps one subkey path under a base key. Each method opens the subkey again, so no handle is
    ''' kept between calls.
    ''' </summary>
    Public Class ModifyRegistry
        Private mshowError As Boolean
        Private msubKey As String
        Private mbaseRegistryKey As RegistryKey

        Public Property ShowError As Boolean
            Get
                Return mshowError
            End Get
            Set(ByVal value As Boolean)
                mshowError = value
            End Set
        End Property

        ''' <summary>
        ''' The "SOFTWARE\" test is case-insensitive. A bare name such as "Tao_Thep" is placed under
        ''' the fixed application branch, while "Software\X" is used as given. The base key starts
        ''' as CurrentUser and can be changed through BaseRegistryKey.
        ''' </summary>
        Public Sub New(ByVal sKey As String)
            mshowError = True
            mbaseRegistryKey = Registry.CurrentUser
            If Not sKey.ToUpper().Contains("SOFTWARE\") Then
                msubKey = "SOFTWARE\Velrirel\ObjectARX\" & sKey
            Else
                msubKey = sKey
            End If
        End Sub

        Public Property SubKey As String
            Get
                Return msubKey
            End Get
            Set(ByVal value As String)
                msubKey = value
            End Set
        End Property

        Public Property BaseRegistryKey As RegistryKey
            Get
                Return mbaseRegistryKey
            End Get
            Set(ByVal value As RegistryKey)
                mbaseRegistryKey = value
            End Set
        End Property

        ''' <summary>
        ''' Returns Nothing when the subkey does not exist. Otherwise CStr converts whatever value
        ''' is stored under the upper-cased name.
        ''' </summary>
        Public Function Read(ByVal KeyName As String) As String
            Dim rk As RegistryKey = mbaseRegistryKey
            Dim sk1 As RegistryKey = rk.OpenSubKey(msubKey)
            If sk1 Is Nothing Then
                Return Nothing
            Else
                Try
                    Return CStr(sk1.GetValue(KeyName.ToUpper()))
                Catch e As Exception
                    ShowErrorMessage(e, "Reading registry " & KeyName.ToUpper())
                    Return Nothing
                End Try
            End If
        End Function

        ''' <summary>
        ''' Returns the raw stored object, or Nothing when the subkey or the value is absent. The
        ''' Finally closes the opened key on both success and failure.
        ''' </summary>
        Public Function Readobject(ByVal KeyName As String) As Object
            Dim rk As RegistryKey = mbaseRegistryKey
            Dim sk1 As RegistryKey = rk.OpenSubKey(msubKey)
            If sk1 Is Nothing Then
                Return Nothing
            Else
                Try
                    Return sk1.GetValue(KeyName.ToUpper())
                Catch e As Exception
                    ShowErrorMessage(e, "Reading registry " & KeyName.ToUpper())
                    Return Nothing
                Finally
                    sk1.Close()
                End Try
            End If
        End Function

        ''' <summary>
        ''' CreateSubKey creates every missing level of the path, so the first write sets up the
        ''' whole branch. Failures return False instead of throwing.
        ''' </summary>
        Public Function Write(ByVal KeyName As String, ByVal Value As Object) As Boolean
            Try
                Dim rk As RegistryKey = mbaseRegistryKey
                Using sk1 As RegistryKey = rk.CreateSubKey(msubKey)
                    sk1.SetValue(KeyName.ToUpper(), Value)
                End Using
                Return True
            Catch e As Exception
                ShowErrorMessage(e, "Writing registry " & KeyName.ToUpper())
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Removes a named value, not a subkey, and creates the subkey if it is absent. The name is
        ''' not upper-cased here, but registry value names match without regard to case. A missing
        ''' value makes DeleteValue throw, and that returns False.
        ''' </summary>
        Public Function DeleteKey(ByVal KeyName As String) As Boolean
            Try
                Dim rk As RegistryKey = mbaseRegistryKey
                Dim sk1 As RegistryKey = rk.CreateSubKey(msubKey)
                If sk1 Is Nothing Then
                    Return True
                End If
                sk1.DeleteValue(KeyName)
                Return True
            Catch e As Exception
                ShowErrorMessage(e, "Deleting SubKey " & msubKey)
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Deletes the subkey with all its children. An absent subkey counts as success.
        ''' </summary>
        Public Function DeleteSubKeyTree() As Boolean
            Try
                Dim rk As RegistryKey = mbaseRegistryKey
                Dim sk1 As RegistryKey = rk.OpenSubKey(msubKey)
                If sk1 IsNot Nothing Then
                    rk.DeleteSubKeyTree(msubKey)
                End If
                Return True
            Catch e As Exception
                ShowErrorMessage(e, "Deleting SubKey " & msubKey)
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Returns 0 both when the subkey is absent and when reading it fails.
        ''' </summary>
        Public Function SubKeyCount() As Integer
            Try
                Dim rk As RegistryKey = mbaseRegistryKey
                Dim sk1 As RegistryKey = rk.OpenSubKey(msubKey)
                If sk1 IsNot Nothing Then
                    Return sk1.SubKeyCount
                End If
                Return 0
            Catch e As Exception
                ShowErrorMessage(e, "Retriving subkeys of " & msubKey)
                Return 0
            End Try
        End Function

        ''' <summary>
        ''' Returns Nothing rather than an empty array when the subkey is absent or cannot be read.
        ''' </summary>
        Public Function Subkeys() As String()
            Try
                Dim rk As RegistryKey = mbaseRegistryKey
                Dim sk1 As RegistryKey = rk.OpenSubKey(msubKey)
                If sk1 IsNot Nothing Then
                    Return sk1.GetSubKeyNames()
                End If
                Return Nothing
            Catch e As Exception
                ShowErrorMessage(e, "Retriving subkeys of " & msubKey)
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Lists value names, which are stored upper-cased by Write. Returns Nothing when the
        ''' subkey is absent or cannot be read.
        ''' </summary>
        Public Function Subvalues() As String()
            Try
                Dim rk As RegistryKey = mbaseRegistryKey
                Dim sk1 As RegistryKey = rk.OpenSubKey(msubKey)
                If sk1 IsNot Nothing Then
                    Return sk1.GetValueNames()
                End If
                Return Nothing
            Catch e As Exception
                ShowErrorMessage(e, "Retriving subkeys of " & msubKey)
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Returns 0 both when the subkey is absent and when reading it fails.
        ''' </summary>
        Public Function ValueCount() As Integer
            Try
                Dim rk As RegistryKey = mbaseRegistryKey
                Dim sk1 As RegistryKey = rk.OpenSubKey(msubKey)
                If sk1 IsNot Nothing Then
                    Return sk1.ValueCount
                End If
                Return 0
            Catch e As Exception
                ShowErrorMessage(e, "Retriving keys of " & msubKey)
                Return 0
            End Try
        End Function

        Private Sub ShowErrorMessage(ByVal e As Exception, ByVal Title As String)
        End Sub
    End Class
End Class
End Namespace
