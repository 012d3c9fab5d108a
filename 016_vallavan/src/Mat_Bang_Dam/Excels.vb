' Gets an Excel instance that is visible and in the foreground. It attaches to a running Excel if
' there is one, or else starts a new one. Both StartExcel overloads do the same steps: they ensure
' a workbook is open, show the application, activate its window and bring its top-level window
' forward through user32. The overload with forceNew also adds a workbook even when some are
' already open.
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports System.Runtime.InteropServices
Imports System.Reflection
Imports sxcad.sxCAD
Namespace Mat_Bang_Dam
Public Class Excels
    ''' <summary>
    ''' These Win32 imports raise Excel's main window, which is looked up by its title.
    ''' </summary>
    <DllImport("user32.dll")>
    Private Shared Function SetForegroundWindow(ByVal hWnd As IntPtr) As Boolean
    End Function
    <DllImport("user32.dll", SetLastError:=True)>
    Private Shared Function FindWindow(ByVal lpClassName As String, ByVal lpWindowName As String) As IntPtr
    End Function

    Shared Function StartExcel(ByVal forceNew As Boolean) As Microsoft.Office.Interop.Excel.Application
        Dim xlApp As Microsoft.Office.Interop.Excel.Application = Nothing
        Try
            ' A COMException here means no running Excel instance is registered, so the Catch
            ' starts a new one.
            xlApp = CType(Marshal2.GetActiveObject("Excel.Application"), Microsoft.Office.Interop.Excel.Application)
        Catch ex As COMException
            xlApp = New Microsoft.Office.Interop.Excel.Application
        End Try
        If (Not xlApp Is Nothing) Then
            Dim missing As Object = System.Reflection.Missing.Value
            Dim xlBook As Workbook
            ' A new workbook is added when none is open, or always when forceNew is True.
            ' ActiveWindow then has a window to activate.
            If xlApp.Workbooks.Count = 0 OrElse forceNew Then
                xlBook = xlApp.Workbooks.Add(missing)
                xlBook.Activate()
            End If
            xlApp.Visible = True
            xlApp.ActiveWindow.Activate()
            ' FindWindow with a null class name matches any top-level window whose title equals
            ' Excel's caption. The handle is then passed to SetForegroundWindow.
            Dim hwnd As IntPtr = FindWindow(Nothing, xlApp.Caption)
            SetForegroundWindow(hwnd)
        Else
            System.Windows.MessageBox.Show("Excel is not properly installed!!")
        End If
        Return xlApp
    End Function
    ''' <summary>
    ''' This overload matches StartExcel(False): it adds a workbook only when Excel has none open.
    ''' </summary>
    Shared Function StartExcel() As Microsoft.Office.Interop.Excel.Application
        Dim xlApp As Microsoft.Office.Interop.Excel.Application = Nothing
        Try
            xlApp = CType(Marshal2.GetActiveObject("Excel.Application"), Microsoft.Office.Interop.Excel.Application)
        Catch ex As COMException
            xlApp = New Microsoft.Office.Interop.Excel.Application
        End Try
        If (Not xlApp Is Nothing) Then
            Dim missing As Object = System.Reflection.Missing.Value
            Dim xlBook As Workbook
            If xlApp.Workbooks.Count = 0 Then
                xlBook = xlApp.Workbooks.Add(missing)
                xlBook.Activate()
            End If
            xlApp.Visible = True
            xlApp.ActiveWindow.Activate()
            Dim hwnd As IntPtr = FindWindow(Nothing, xlApp.Caption)
            SetForegroundWindow(hwnd)
        Else
            System.Windows.MessageBox.Show("Excel is not properly installed!!")
        End If
        Return xlApp
    End Function
End Class
End Namespace
