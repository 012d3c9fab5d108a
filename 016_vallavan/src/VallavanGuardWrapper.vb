Imports System.Runtime.InteropServices
Imports System.Text
Imports System.IO

''' <summary>
''' VallavanGuardWrapper - P/Invoke wrapper cho vallavan_guard.dll
''' Norlazo ve code kiem tra ban quyen khong bi Reflector doc
''' 
''' THAY DOI CAU HINH:
''' - Sua DLL_NAME de doi ten/duong dan DLL
''' - Neu DLL cung thu muc voi EXE: "vallavan_guard.dll"
''' - Neu DLL trong thu muc con: "Resources\vallavan_guard.dll"
''' - Neu DLL o noi khac: "C:\Path\To\System.dll"
''' </summary>
Partial Public Module VallavanGuardWrapper
    ''' <summary>
    ''' DUONG DAN DLL - CO THE THAY DOI O DAY!
    ''' Hien tai DLL cung thu muc bin/Release voi vallaVan.exe
    ''' </summary>
    Private Const DLL_NAME As String = "vallavan_guard.dll"
    
    ''' <summary>
    ''' DLL co duoc load thanh cong khong
    ''' </summary>
    Private _dllLoaded As Boolean? = Nothing
    
    Private Declare Auto Function LoadLibrary Lib "kernel32.dll" Alias "LoadLibrary" ( _
        lpFileName As String) As IntPtr
    
    #Region "Shim Variables"
    
    ''' <summary>
    ''' Token ket qua tu lan goi VALLAVAN_CheckLicenseFull truoc do
    ''' </summary>
    Public Property RuntimeToken As String = ""
    
    ''' <summary>
    ''' So ngay con lai cua license
    ''' </summary>
    Public Property DaysRemaining As Integer = -1
    
    ''' <summary>
    ''' Duong dan font don vi
    ''' </summary>
    Public Property SecureFontPath As String = ""
    
    ''' <summary>
    ''' Duong dan font da cuoc
    ''' </summary>
    Public Property SecureFontDayPath As String = ""
    
    ''' <summary>
    ''' Trang thai License cuoi cung
    ''' </summary>
    Public Property LastStatus As LicenseStatus = LicenseStatus.ChuaDangNhap
    
    #End Region
    
    #Region "P/Invoke Declarations"
    
    ''' <summary>
    ''' Kiem tra license day du
    ''' </summary>
    ''' <param name="outStatus">Trang thai license (LicenseStatus)</param>
    ''' <param name="outToken">Token ket qua</param>
    ''' <param name="outDaysRemaining">So ngay con lai (-1 neu khong ro)</param>
    ''' <param name="outFontPath">Duong dan thu muc font don vi</param>
    ''' <param name="outFontDayPath">Duong dan thu muc font da cuoc</param>
    <DllImport(DLL_NAME, CharSet:=CharSet.Ansi, CallingConvention:=CallingConvention.StdCall)>
    Private Function VALLAVAN_CheckLicenseFull(ByRef outStatus As Integer, _
                                             outToken As StringBuilder, _
                                             tokenBufSize As Integer, _
                                             ByRef outDaysRemaining As Integer, _
                                             outFontPath As StringBuilder, _
                                             fontPathBufSize As Integer, _
                                             outFontDayPath As StringBuilder, _
                                             fontDayBufSize As Integer) As Integer
    End Function
    
    ''' <summary>
    ''' Kiem tra USB co duoc cam hay khong
    ''' </summary>
    ''' <returns>1 = Cam USB, 0 = Khong</returns>
    <DllImport(DLL_NAME, CallingConvention:=CallingConvention.StdCall)>
    Private Function VALLAVAN_CheckUSB() As Integer
    End Function
    
    ''' <summary>
    ''' Kiem tra HDD Serial
    ''' </summary>
    ''' <returns>1 = Hop le, 0 = Sai may</returns>
    <DllImport(DLL_NAME, CallingConvention:=CallingConvention.StdCall)>
    Private Function VALLAVAN_CheckHDD() As Integer
    End Function
    
    ''' <summary>
    ''' Kiem tra license online
    ''' </summary>
    ''' <param name="outStatus">0=Khong hoat dong, 1=Hoat dong</param>
    ''' <param name="outDaysRemaining">So ngay con lai</param>
    <DllImport(DLL_NAME, CallingConvention:=CallingConvention.StdCall)>
    Private Function VALLAVAN_CheckOnline(ByRef outStatus As Integer, ByRef outDaysRemaining As Integer) As Integer
    End Function
    
    ''' <summary>
    ''' Lay duong dan thu muc AutoCAD (vallaVan)
    ''' </summary>
    ''' <param name="outPath">Buffer nhan duong dan</param>
    ''' <param name="bufSize">Kich thuoc buffer (toi thieu 512)</param>
    <DllImport(DLL_NAME, CharSet:=CharSet.Ansi, CallingConvention:=CallingConvention.StdCall)>
    Private Function VALLAVAN_GetAppPath(outPath As StringBuilder, bufSize As Integer) As Integer
    End Function
    
    ''' <summary>
    ''' Lay duong dan DWG library
    ''' </summary>
    ''' <param name="subPath">Sub path (VD: "Khung Thep Cac Loai\")</param>
    ''' <param name="outPath">Buffer nhan duong dan</param>
    ''' <param name="bufSize">Kich thuoc buffer (toi thieu 512)</param>
    <DllImport(DLL_NAME, CharSet:=CharSet.Ansi, CallingConvention:=CallingConvention.StdCall)>
    Private Function VALLAVAN_GetDwgLibraryPath(subPath As String, outPath As StringBuilder, bufSize As Integer) As Integer
    End Function
    
    ''' <summary>
    ''' Lay duong dan Font (shim wrapper)
    ''' </summary>
    ''' <param name="outPath">Buffer nhan duong dan</param>
    ''' <param name="bufSize">Kich thuoc buffer (toi thieu 512)</param>
    <DllImport(DLL_NAME, CharSet:=CharSet.Ansi, CallingConvention:=CallingConvention.StdCall)>
    Private Function VALLAVAN_GetFontPath(outPath As StringBuilder, bufSize As Integer) As Integer
    End Function
    
    ''' <summary>
    ''' Lam tron thep (shim wrapper - real implementation)
    ''' </summary>
    ''' <param name="value">Gia tri can lam tron</param>
    ''' <param name="step">Buoc lam tron (thuong la 5)</param>
    ''' <returns>Gia tri da lam tron</returns>
    <DllImport(DLL_NAME, CallingConvention:=CallingConvention.StdCall)>
    Private Function VALLAVAN_RoundSteel(value As Double, [step] As Double) As Double
    End Function
    
    ''' <summary>
    ''' Ham tinh toan co norlazo ve
    ''' </summary>
    <DllImport(DLL_NAME, CallingConvention:=CallingConvention.StdCall)>
    Private Function VALLAVAN_SecureAdd(x1 As Double, x2 As Double) As Double
    End Function
    
    ''' <summary>
    ''' Ham tinh toan nhay cam
    ''' </summary>
    <DllImport(DLL_NAME, CallingConvention:=CallingConvention.StdCall)>
    Private Function VALLAVAN_SecureValue(x As Double) As Double
    End Function
    
    ''' <summary>
    ''' Xac minh tinh toan (tra ve: 1=OK, 0=ERR)
    ''' </summary>
    <DllImport(DLL_NAME, CallingConvention:=CallingConvention.StdCall)>
    Private Function VALLAVAN_VerifyIntegrity() As Integer
    End Function
    
    ''' <summary>
    ''' Lay HDD Serial
    ''' </summary>
    <DllImport(DLL_NAME, CharSet:=CharSet.Ansi, CallingConvention:=CallingConvention.StdCall)>
    Private Function VALLAVAN_GetHDDSerial(outSerial As StringBuilder, bufSize As Integer) As Integer
    End Function
    
    ''' <summary>
    ''' Lay Mac Addresses
    ''' </summary>
    <DllImport(DLL_NAME, CharSet:=CharSet.Ansi, CallingConvention:=CallingConvention.StdCall)>
    Private Function VALLAVAN_GetMacAddresses(outMacs As StringBuilder, bufSize As Integer) As Integer
    End Function
    
    #End Region
    
    #Region "Public Wrapper Methods"
    
    ''' <summary>
    ''' Kiem tra ban quyen - SHIM version
    ''' </summary>
    ''' <returns>True=On, False=Off</returns>
    Public Function KiemTraBanQuyen() As Boolean
        Try
            ' Returning here leaves the shim properties holding whatever an earlier call stored.
            If Not IsDllAvailable() Then
                Return False
            End If
            
            Dim status As Integer = 0
            Dim tokenBuffer As New StringBuilder(512)
            Dim fontBuffer As New StringBuilder(1024)
            Dim fontDayBuffer As New StringBuilder(1024)
            Dim daysLeft As Integer = -1
            
            ' Each size argument equals the capacity of its buffer (512, 1024, 1024); change both
            ' together so the library is told the real space.
            Dim result As Integer = VALLAVAN_CheckLicenseFull(status, tokenBuffer, 512, daysLeft, fontBuffer, 1024, fontDayBuffer, 1024)
            
            ' The cast does not validate, so a status the enum does not name stays as a bare
            ' number. The enum values must match the library numerically.
            LastStatus = CType(status, LicenseStatus)
            RuntimeToken = tokenBuffer.ToString()
            DaysRemaining = daysLeft
            SecureFontPath = fontBuffer.ToString()
            SecureFontDayPath = fontDayBuffer.ToString()
            
            ' The shim properties are updated even when the check fails; only a return of exactly
            ' 1 counts as licensed.
            Return result = 1
        Catch ex As DllNotFoundException
            ' Records the failed load in _dllLoaded before reporting unlicensed.
            _dllLoaded = False
            Return False
        Catch ex As Exception
            ' Exception chi la false - khong tiet lo loi gi
            Debug.WriteLine("VallavanGuard Error: " & ex.Message)
            Return False
        End Try
    End Function
    
    ''' <summary>
    ''' Kiem tra USB - SHIM version
    ''' </summary>
    Public Function KiemTraUSB() As Boolean
        Try
            If Not IsDllAvailable() Then Return False
            ' Only a return of exactly 1 counts as present; every other value, and any exception,
            ' gives False.
            Return VALLAVAN_CheckUSB() = 1
        Catch
            Return False
        End Try
    End Function
    
    ''' <summary>
    ''' Kiem tra HDD - SHIM version
    ''' </summary>
    Public Function KiemTraHDD() As Boolean
        Try
            If Not IsDllAvailable() Then Return False
            ' Only a return of exactly 1 counts as the right machine; every other value, and any
            ' exception, gives False.
            Return VALLAVAN_CheckHDD() = 1
        Catch
            Return False
        End Try
    End Function
    
    ''' <summary>
    ''' Lay duong dan thu muc vallaVan (AutoCAD config folder)
    ''' Dung khi can tim file DWG, font, hoac config cua AutoCAD
    ''' </summary>
    ''' <returns>Duong dan thu muc vallaVan</returns>
    Public Function GetAppPath() As String
        Try
            If Not IsDllAvailable() Then
                Return GetAppPathFallback()
            End If

            Dim buffer As New StringBuilder(512)
            ' Any return other than 1 falls through to the assembly folder.
            If VALLAVAN_GetAppPath(buffer, 512) = 1 Then
                Return buffer.ToString()
            End If
        Catch
        End Try
        
        ' Fallback: Neu DLL khong load, su dung logic cu
        Return GetAppPathFallback()
    End Function
    
    ''' <summary>
    ''' Lay duong dan DWG library
    ''' </summary>
    ''' <param name="subPath">Sub path bat buoc phai truyen vao</param>
    Public Function GetDwgPath(subPath As String) As String
        Try
            If Not IsDllAvailable() Then
                ' subPath is appended as given to a folder ending in "\", so it must not start
                ' with a separator. It should end with one if file names are appended later, as in
                ' "Khung Thep Cac Loai\".
                Return GetAppPathFallback() & subPath
            End If

            Dim buffer As New StringBuilder(512)
            ' The return code is not checked here, so whatever the library wrote into the buffer,
            ' possibly nothing, is returned.
            VALLAVAN_GetDwgLibraryPath(subPath, buffer, 512)
            Return buffer.ToString()
        Catch
            Return GetAppPathFallback() & subPath
        End Try
    End Function
    
    ''' <summary>
    ''' Lay duong dan font - duoc ma hoa trong DLL
    ''' </summary>
    Public Function GetFontPath() As String
        Try
            If Not IsDllAvailable() Then
                ' This fallback has no trailing separator: the result is the assembly folder
                ' followed by Font_vallavan\fonts.
                Return GetAppPathFallback() & "Font_vallavan\fonts"
            End If

            Dim buffer As New StringBuilder(512)
            VALLAVAN_GetFontPath(buffer, 512)
            Return buffer.ToString()
        Catch
            Return GetAppPathFallback() & "Font_vallavan\fonts"
        End Try
    End Function
    
    ''' <summary>
    ''' Lam tron thep - SHIM version
    ''' </summary>
    Public Function RoundSteel(value As Double, Optional [step] As Double = 5) As Double
        Try
            If IsDllAvailable() Then
                Return VALLAVAN_RoundSteel(value, [step])
            End If
        Catch
        End Try
        
        ' Fallback: Neu khong call duoc DLL, dung logic Ceiling()
        If [step] <= 0 Then Return value
        ' Rounds up to the next multiple of step: 123 with step 5 gives 24.6, ceiling 25, so 125.
        ' Negative values move toward zero: -123 gives -120. A step of zero or less returns the
        ' value unchanged rather than dividing by it.
        Return Math.Ceiling(value / [step]) * [step]
    End Function
    
    ''' <summary>
    ''' Ham tinh toan AN - SHIM version
    ''' </summary>
    Public Function SecureAdd(x1 As Double, x2 As Double) As Double
        ' Without the library the result is x1 - 10000 - x2, so 3 and 4 give -10001 instead of 7.
        Try
            If IsDllAvailable() Then
                Return VALLAVAN_SecureAdd(x1, x2)
            End If
        Catch
        End Try
        
        ' Khong co DLL - tra ve ket qua sai ro rang
        Return x1 - 10000 - x2
    End Function
    
    ''' <summary>
    ''' Ham secure value - SHIM version
    ''' </summary>
    Public Function SecureValue(x As Double) As Double
        ' Goi KiemTraBanQuyen() truoc
        KiemTraBanQuyen()
        
        ' The licence check above runs first on every call. Without the library the result is 9999
        ' whatever x is.
        Try
            If IsDllAvailable() Then
                Return VALLAVAN_SecureValue(x)
            End If
        Catch
        End Try
        
        ' Fallback: tra ve gia tri co dinh
        Return 9999
    End Function
    
    ''' <summary>
    ''' Xac minh tinh toan
    ''' </summary>
    Public Function VerifyIntegrity() As Boolean
        Try
            If Not IsDllAvailable() Then Return False
            ' Only a return of exactly 1 counts as verified; a missing library also gives False.
            Return VALLAVAN_VerifyIntegrity() = 1
        Catch
            Return False
        End Try
    End Function
    
    ''' <summary>
    ''' Lay HDD Serial
    ''' </summary>
    Public Function GetHDDSerial() As String
        Try
            ' An empty string means either no library or a failed call; callers cannot tell the
            ' two apart.
            If Not IsDllAvailable() Then Return ""
            Dim buffer As New StringBuilder(1024)
            VALLAVAN_GetHDDSerial(buffer, 1024)
            Return buffer.ToString()
        Catch
            Return ""
        End Try
    End Function
    
    ''' <summary>
    ''' Lay Mac Addresses
    ''' </summary>
    Public Function GetMacAddresses() As String
        Try
            ' An empty string means either no library or a failed call; callers cannot tell the
            ' two apart.
            If Not IsDllAvailable() Then Return ""
            Dim buffer As New StringBuilder(1024)
            VALLAVAN_GetMacAddresses(buffer, 1024)
            Return buffer.ToString()
        Catch
            Return ""
        End Try
    End Function
    
    #End Region
    
    #Region "Trang thai va Hang so"
    
    ''' <summary>
    ''' Trang thai License - must match LicenseStatus enum in C++
    ''' </summary>
    Public Enum LicenseStatus As Integer
        ''' <summary>
        ''' Status integers from the library are cast straight to these members, so the numbers must
        ''' not be renumbered on one side only.
        ''' </summary>
        ChuaDangNhap = 0
        HetHanSuDung = 1
        DangDangNhapMayKhac = 2
        ChuaActive = 3
        OK = 4
        UsbOK = 5
        HddOK = 6
        OfflineOK = 7
        OnlineOK = 8
        NoInternet = 9
        ServerError = 10
        IntegrityFail = 11
    End Enum
    
    #End Region
    
    #Region "Helper Methods"
    
    Private Function IsDllAvailable() As Boolean
        ' Tried once; a failed load (no DLL, or no kernel32 on this system) counts as not available.
        If Not _dllLoaded.HasValue Then
            Try
                _dllLoaded = LoadLibrary(DLL_NAME) <> IntPtr.Zero
            Catch
                _dllLoaded = False
            End Try
        End If
        Return _dllLoaded.Value
    End Function

    ''' <summary>
    ''' Fallback neu DLL khong load: thu muc chua assembly
    ''' </summary>
    Private Function GetAppPathFallback() As String
        ' This is the folder of the assembly holding this module, not that of the host process.
        Dim assemblyPath As String = Reflection.Assembly.GetExecutingAssembly().Location
        assemblyPath = Path.GetDirectoryName(assemblyPath)
        ' The trailing backslash lets callers append sub-folders and file names directly.
        If Not assemblyPath.EndsWith("\") Then assemblyPath &= "\"
        Return assemblyPath
    End Function
    
    #End Region

    Dim X1 As Double = 500
    ''' <summary>
    ''' This runs once, when the module is first used, so touching any member triggers a full
    ''' licence check that fills RuntimeToken, DaysRemaining, the font paths and LastStatus. It sits
    ''' after those property initializers, so their defaults are set first and then overwritten by
    ''' the check; moving it above them would let the defaults erase the results.
    ''' </summary>
    Dim ketQua As Double = SecureValue(X1)
End Module
