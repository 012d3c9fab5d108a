' Finds or starts an ETABS instance through its COM API and caches it in a shared field for reuse.
' GetConnection tries the cached object first, then attaching to a running ETABS, then launching
' one by ProgID or by an executable path from FindEtabsPath. Each failure falls through to the
' next step, and a message box is shown when all fail. GetSapModel wraps this in attach mode and
' fixes the units, and Dispose empties the cache.
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports ETABSv1

Namespace ETABS
Public Class EtabsConnectionService
    ''' <summary>
    ''' Shared across all callers; it is cleared whenever a call on it throws, so a stale COM
    ''' reference is not handed out again.
    ''' </summary>
    Private Shared _instance As cOAPI = Nothing

    Public Shared Function GetConnection(Optional createNew As Boolean = False) As cOAPI
        ' The cached object is reused even when createNew is True, so a fresh launch happens only
        ' after the cache is empty.
        If _instance IsNot Nothing Then
            Try
                ' Reading SapModel serves as a liveness probe; if it throws, the cache is dropped
                ' and the search below runs.
                Dim sm = _instance.SapModel
                If sm IsNot Nothing Then Return _instance
            Catch ex As Exception
                _instance = Nothing
            End Try
        End If

        Dim helper As cHelper = Nothing
        Try
            helper = New Helper()
        Catch ex As Exception
            MessageBox.Show(
                "Không thể khởi tạo ETABS Helper." & vbCrLf &
                "Kiểm tra ETABS đã cài đặt chưa.",
                "vallaVan — ETABS", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return Nothing
        End Try

        If Not createNew Then
            Try
                _instance = helper.GetObject("CSI.ETABS.API.ETABSObject")
                If _instance IsNot Nothing Then
                    Return _instance
                End If
            Catch ex As Exception
                ' No running instance detected via GetObject
            End Try

            Try
                _instance = TryCast(Marshal2.GetActiveObject("CSI.ETABS.API.ETABSObject"), cOAPI)
                If _instance IsNot Nothing Then
                    Return _instance
                End If
            Catch ex As Exception
                ' No active ETABS object
            End Try

            ' Reached only when both attach attempts failed; a running ETABS process then ends the
            ' call with a permission warning instead of launching a second copy.
            Dim processes = Process.GetProcessesByName("ETABS")
            If processes.Length > 0 Then
                MessageBox.Show(
                    "Đã phát hiện ETABS đang mở, nhưng vallaVan không thể kết nối!" & vbCrLf &
                    "Nguyên nhân: Khác biệt quyền Administrator." & vbCrLf &
                    "" & vbCrLf &
                    "Cách khắc phục: Vui lòng mở MỚI CẢ DỰ ÁN AutoCAD và ETABS với CÙNG QUYỀN (cùng KHÔNG CÓ Run as Administrator, hoặc cùng CÓ Run as Administrator).",
                    "Lỗi Cấp Quyền UAC - vallaVan", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return Nothing
            End If
        End If

        Try
            _instance = helper.CreateObjectProgID("CSI.ETABS.API.ETABSObject")
            If _instance IsNot Nothing Then
                _instance.ApplicationStart()
                Return _instance
            End If
        Catch ex As Exception
            ' ProgID lookup failed
        End Try

        Dim etabsPath = FindEtabsPath()
        If Not String.IsNullOrEmpty(etabsPath) Then
            Try
                _instance = helper.CreateObject(etabsPath)
                If _instance IsNot Nothing Then
                    _instance.ApplicationStart()
                    Return _instance
                End If
            Catch ex As Exception
                MessageBox.Show(
                    "Không thể khởi chạy ETABS từ:" & vbCrLf & etabsPath,
                    "vallaVan — ETABS", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End If

        MessageBox.Show(
            "Không tìm thấy ETABS!" & vbCrLf &
            "Vui lòng mở ETABS trước hoặc kiểm tra cài đặt.",
            "vallaVan — ETABS", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Return Nothing
    End Function

    ''' <summary>
    ''' Always attaches rather than forcing a new instance, and sets units to newtons, millimetres
    ''' and degrees Celsius, so callers must supply and expect values in those units.
    ''' </summary>
    Public Shared Function GetSapModel() As cSapModel
        Dim etabs = GetConnection(False)
        If etabs Is Nothing Then
            Return Nothing
        End If
        Try
            Dim sap = etabs.SapModel
            sap.SetPresentUnits(eUnits.N_mm_C)
            Return sap
        Catch ex As Exception
            MessageBox.Show(
                "Lỗi khi kết nối tới ETABS SapModel:" & vbCrLf & ex.Message,
                "vallaVan — ETABS", MessageBoxButtons.OK, MessageBoxIcon.Error)
            _instance = Nothing
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Returns the first hit among a running ETABS executable, fixed install folders, a path saved
    ''' from an earlier pick and a file dialog; returns an empty string when the dialog is
    ''' cancelled.
    ''' </summary>
    Private Shared Function FindEtabsPath() As String
        Try
            Dim processes = Process.GetProcessesByName("ETABS")
            If processes.Length > 0 Then
                ' Reading MainModule can throw for some processes; the catch moves on to the other
                ' sources.
                Dim exePath = processes(0).MainModule.FileName
                If File.Exists(exePath) Then
                    Return exePath
                End If
            End If
        Catch ex As Exception
        End Try

        Dim candidates() As String = {
            "C:\Program Files\Computers and Structures\ETABS 21\ETABS.exe",
            "C:\Program Files\Computers and Structures\ETABS 20\ETABS.exe",
            "C:\Program Files\Computers and Structures\ETABS 19\ETABS.exe",
            "C:\Program Files\Computers and Structures\ETABS 22\ETABS.exe"
        }
        ' Checked in list order, so version 21 wins over 22 when both are installed.
        For Each path In candidates
            If File.Exists(path) Then
                Return path
            End If
        Next

        Try
            Dim settingPath = GetSetting("vallaVan", "ETABSPath", "FileSave", "")
            If Not String.IsNullOrEmpty(settingPath) AndAlso File.Exists(settingPath) Then
                Return settingPath
            End If
        Catch
        End Try

        Using dlg As New OpenFileDialog()
            dlg.Title = "Chọn file ETABS.exe"
            dlg.Filter = "ETABS (*.exe)|*.exe"
            dlg.FileName = "ETABS.exe"
            If dlg.ShowDialog() = DialogResult.OK Then
                ' The chosen path is stored so later calls find it in the saved-setting step
                ' without asking again.
                SaveSetting("vallaVan", "ETABSPath", "FileSave", dlg.FileName)
                Return dlg.FileName
            End If
        End Using

        Return ""
    End Function

    Public Shared Sub Dispose()
        If _instance IsNot Nothing Then
            Try
                ' Errors from releasing are ignored so the cache is always cleared.
                Marshal.ReleaseComObject(_instance)
            Catch
            End Try
            _instance = Nothing
        End If
    End Sub
End Class
End Namespace
