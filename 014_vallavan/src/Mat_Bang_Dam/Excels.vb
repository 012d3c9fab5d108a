' Attaches to a running Excel instance or starts a new one, makes sure a workbook is open, and
' brings the Excel window to the front. StartExcel does all the work, using the two user32
' declarations to find the window by its caption and raise it.
Imports System.Windows
Namespace Mat_Bang_Dam
Public Class Excels
    ''' <summary>
    ''' Start an Excel and get Application object.
    ''' </summary>
    ''' <returns>Return Excel.Application object if successful, otherwise null</returns>
    Public Shared Function StartExcel() As Microsoft.Office.Interop.Excel.Application
        Dim excel As Microsoft.Office.Interop.Excel.Application = Nothing
        Try
            ' GetActiveObject throws COMException when no Excel instance is registered as running,
            ' so control moves to the catch branch, which creates one from its CLSID.
            excel = DirectCast(System.Runtime.InteropServices.Marshal.GetActiveObject("Excel.Application"), Microsoft.Office.Interop.Excel.Application)
        Catch ex As System.Runtime.InteropServices.COMException
            Dim ExcelType As Type = Type.GetTypeFromCLSID(New Guid("00024500-0000-0000-C000-000000000046"))
            excel = DirectCast(Activator.CreateInstance(ExcelType), Microsoft.Office.Interop.Excel.Application)
        End Try

        If excel IsNot Nothing Then
            Dim missing As Object = System.Reflection.Missing.Value
            ' A newly created instance has no workbooks, so one is added; this gives ActiveWindow
            ' below a window to return.
            If excel.Workbooks.Count = 0 Then
                Dim workbook As Microsoft.Office.Interop.Excel.Workbook = excel.Workbooks.Add(missing)
                workbook.Activate()
            End If

            ' Make visible
            excel.Visible = True
            excel.ActiveWindow.Activate()

            'Find and bring Excel to top.
            Dim nhwnd As IntPtr = FindWindow(Nothing, excel.Caption)
            SetForegroundWindow(nhwnd)
        Else
            MessageBox.Show("Excel is not properly installed!!")
        End If

        Return excel
    End Function

    <System.Runtime.InteropServices.DllImport("user32.dll", SetLastError:=True)>
    Private Shared Function FindWindow(ByVal lpClassName As String, ByVal lpWindowName As String) As IntPtr
    End Function

    <System.Runtime.InteropServices.DllImport("user32.dll")>
    Private Shared Function SetForegroundWindow(ByVal hWnd As IntPtr) As Boolean
    End Function

End Class
End Namespace
