' Keeps the per-column data in four parallel arrays in step when columns are reordered or
' duplicated: Data_Column_List is indexed by column, Data_Column_Properties_List by column and
' story group, and the stirrup X and Y lists by column, story group and stirrup slot. SwapColumn
' exchanges two columns in every array, and CopyColumnFrom overwrites column j with column i. Both
' walk story groups 1 to Data_Story_Group_Num and stirrup slots 1 to Stirrup_Max_Num, so index 0
' of those dimensions is never touched.
Imports Microsoft.Office.Interop.Excel
Imports ExcelDataReader
Imports System.Data.OleDb
Imports Microsoft.Office.Interop
Imports Microsoft.Win32
Imports System.Web
Imports System.Management
Imports Microsoft.Office.Core
Imports System.Security.Cryptography
Namespace Ve_Cot
Module AddAndEditColumns
    ''' <summary>
    ''' Exchanges the entries of columns first and second within one story group and stirrup slot;
    ''' if first equals second, the array is left as it was.
    ''' </summary>
    Public Sub Swap(ByRef swapArray As STIRRUP_INFO(,,), ByVal first As Integer, ByVal second As Integer, ByVal Story_ID As Integer, ByVal STR_X_ID As Integer)
        Dim tmp As STIRRUP_INFO = swapArray(first, Story_ID, STR_X_ID)
        swapArray(first, Story_ID, STR_X_ID) = swapArray(second, Story_ID, STR_X_ID)
        swapArray(second, Story_ID, STR_X_ID) = tmp
    End Sub
    Public Sub Swap(ByRef swapArray As DATA_COLUMN_PROPERTIES_INFO(,), ByVal first As Integer, ByVal second As Integer, ByVal Story_ID As Integer)
        Dim tmp As DATA_COLUMN_PROPERTIES_INFO = swapArray(first, Story_ID)
        swapArray(first, Story_ID) = swapArray(second, Story_ID)
        swapArray(second, Story_ID) = tmp
    End Sub
    Public Sub Swap(ByRef swapArray As DATA_COLUMN_INFO(), ByVal first As Integer, ByVal second As Integer)
        Dim tmp As DATA_COLUMN_INFO = swapArray(first)
        swapArray(first) = swapArray(second)
        swapArray(second) = tmp
    End Sub
    Public Sub SwapColumn(ByVal frm As frmMain, ByVal i As Integer, ByVal j As Integer)
        ' The column list is swapped once, and the per-story and per-stirrup arrays are swapped
        ' per group, so every array still agrees on which index holds which column.
        Swap(Data_Column_List, i, j)
        For Story_ID = 1 To Data_Story_Group_Num
            Swap(Data_Column_Properties_List, i, j, Story_ID)
            For STR_X_ID = 1 To Stirrup_Max_Num
                Swap(Data_Column_Stirrup_X_List, i, j, Story_ID, STR_X_ID)
            Next
            For STR_Y_ID = 1 To Stirrup_Max_Num
                Swap(Data_Column_Stirrup_Y_List, i, j, Story_ID, STR_Y_ID)
            Next
        Next
    End Sub
    Public Sub CopyColumnFrom(ByVal frm As frmColumn_Add, ByVal i As Integer, ByVal j As Integer)
        ' Column i is the source and is left unchanged; whatever column j held before is lost in
        ' every array.
        Data_Column_List(j) = Data_Column_List(i)
        For Story_ID = 1 To Data_Story_Group_Num
            Data_Column_Properties_List(j, Story_ID) = Data_Column_Properties_List(i, Story_ID)

            For STR_X_ID = 1 To Stirrup_Max_Num
                Data_Column_Stirrup_X_List(j, Story_ID, STR_X_ID) = Data_Column_Stirrup_X_List(i, Story_ID, STR_X_ID)
            Next
            For STR_Y_ID = 1 To Stirrup_Max_Num
                Data_Column_Stirrup_Y_List(j, Story_ID, STR_Y_ID) = Data_Column_Stirrup_Y_List(i, Story_ID, STR_Y_ID)
            Next
        Next
    End Sub
End Module
End Namespace
