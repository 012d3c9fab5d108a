' Helpers for driving Excel through COM interop: attaching to or starting Excel and bringing its
' window to the front, fetching or adding worksheets, building sheet-qualified cell addresses, and
' drawing range borders. Two user32 functions are declared so that StartExcel can find Excel's
' main window by its caption.
Imports Xls = Microsoft.Office.Interop.Excel
Imports System.Runtime.InteropServices
Imports System.Windows.Forms

Namespace DuToan
Module Excels
    <DllImport("user32.dll", EntryPoint:="SetForegroundWindow")>
    Private Function SetForegroundWindow(ByVal hWnd As IntPtr) As Boolean
    End Function

    <DllImport("user32.dll", EntryPoint:="FindWindow", SetLastError:=True)>
    Private Function FindWindow(ByVal lpClassName As String, ByVal lpWindowName As String) As IntPtr
    End Function

    ''' <summary>
    ''' Returns the sheet with this name if it exists; otherwise adds a sheet before the given one,
    ''' or at Excel's default position if that fails. An added sheet keeps the name Excel gives it.
    ''' </summary>
    Public Function GetWS(ByVal wb As Xls.Workbook, sheetname As String, ByVal before As Xls.Worksheet) As Xls.Worksheet
        Dim ws As Xls.Worksheet = Nothing
        Try
            ws = wb.Sheets.Item(sheetname)
        Catch ex As Exception
            Try
                If ws Is Nothing Then ws = wb.Sheets.Add(, before)
            Catch ex2 As Exception
                If ws Is Nothing Then ws = wb.Sheets.Add()
            End Try
        End Try
        Return ws
    End Function

    ''' <summary>
    ''' Builds a reference such as 'Sheet1'!$A$1; the quotes keep sheet names with spaces valid in
    ''' formulas, and Address gives absolute references by default.
    ''' </summary>
    Function GetAddress(ByVal cell As Xls.Range) As String
        Return ("'" & cell.Parent.Name & "'" & "!") & cell.Address(ReferenceStyle:=Xls.XlReferenceStyle.xlA1)
    End Function

    ''' <summary>
    ''' Attaches to a running Excel instance and falls back to starting a new one when that throws a
    ''' COMException. If no instance is obtained, a message box is shown and Nothing is returned.
    ''' </summary>
    Public Function StartExcel(ByRef wb As Xls.Workbook) As Xls.Application
        Dim xlApp As Xls.Application = Nothing
        Try
            xlApp = sxCAD.Marshal2.GetActiveObject("Excel.Application")
        Catch ex As COMException
            xlApp = New Xls.Application
        End Try

        If xlApp IsNot Nothing Then
            Dim misValue As Object = System.Reflection.Missing.Value
            If xlApp.Workbooks.Count = 0 Then
            End If
            Dim strWinTitle As String
            Dim WindowHandle As IntPtr
            strWinTitle = xlApp.Caption
            ' Passing a null class name lets FindWindow match a window of any class whose title
            ' equals Excel's caption.
            WindowHandle = FindWindow(vbNullString, strWinTitle)
            SetForegroundWindow(WindowHandle)

        Else
            MessageBox.Show("Excel is not properly installed!!")
        End If
        Return xlApp
    End Function

    ''' <summary>
    ''' Draws continuous lines on the outer edges and on every inner grid line of the range.
    ''' </summary>
    Public Sub BorderAll(ByVal rgall As Xls.Range)
        With rgall.Borders
            .Item(Xls.XlBordersIndex.xlEdgeLeft).LineStyle = Xls.XlLineStyle.xlContinuous
            .Item(Xls.XlBordersIndex.xlEdgeTop).LineStyle = Xls.XlLineStyle.xlContinuous
            .Item(Xls.XlBordersIndex.xlEdgeBottom).LineStyle = Xls.XlLineStyle.xlContinuous
            .Item(Xls.XlBordersIndex.xlEdgeRight).LineStyle = Xls.XlLineStyle.xlContinuous
            .Item(Xls.XlBordersIndex.xlInsideVertical).LineStyle = Xls.XlLineStyle.xlContinuous
            .Item(Xls.XlBordersIndex.xlInsideHorizontal).LineStyle = Xls.XlLineStyle.xlContinuous
        End With
    End Sub

    ''' <summary>
    ''' Draws the outer edges only and clears any inner lines, so the range looks like one framed
    ''' block.
    ''' </summary>
    Public Sub BorderOutside(ByVal rgall As Xls.Range)
        With rgall.Borders
            .Item(Xls.XlBordersIndex.xlEdgeLeft).LineStyle = Xls.XlLineStyle.xlContinuous
            .Item(Xls.XlBordersIndex.xlEdgeTop).LineStyle = Xls.XlLineStyle.xlContinuous
            .Item(Xls.XlBordersIndex.xlEdgeBottom).LineStyle = Xls.XlLineStyle.xlContinuous
            .Item(Xls.XlBordersIndex.xlEdgeRight).LineStyle = Xls.XlLineStyle.xlContinuous
            .Item(Xls.XlBordersIndex.xlInsideVertical).LineStyle = Xls.XlLineStyle.xlLineStyleNone
            .Item(Xls.XlBordersIndex.xlInsideHorizontal).LineStyle = Xls.XlLineStyle.xlLineStyleNone
        End With
    End Sub
End Module
End Namespace
