' Keeps a module-wide list of mod1 records, each a name plus 27 decimal parameters, and moves that
' list to and from disk with BinaryFormatter. SaveDataToFile writes SYS_LIST_MOD as one object
' graph, and LoadDataFromFile reads it back through ModBinder, which accepts only the list, record
' and record-array types. Each record can also flatten itself into a single "$"-delimited string
' with TongHopDuLieu.
Imports System.IO
Imports System.Runtime.Serialization
Imports System.Runtime.Serialization.Formatters.Binary
Imports vallavan.mdl_Them_sua_xoa

Module mdl_them_sua_xoa_MOD
    ''' <summary>
    ''' The attribute is required so that BinaryFormatter can write the whole list of these records.
    ''' </summary>
    <Serializable()>
    Public Class mod1
        Public Ten_mod As String
        Public X1, X2, X3, X4, X5 As Decimal
        Public Y1, Y2, Y3 As Decimal
        Public Hg, Hcom, Hcm, Hdm, btl As Decimal
        Public SL_Cx3, SL_Cy3, DK_Thep3, DK_Thep4, a4 As Decimal
        Public SL_Cx5, SL_Cy5, DK_Thep5, DK_Thep6, a6 As Decimal
        Public FaX1, a_X1, Fay2, a_y2 As Decimal
        ''' <summary>
        ''' Parameters map one-to-one, in order, onto the public fields of the same name without the
        ''' trailing underscore.
        ''' </summary>
        Public Sub New(ByVal Ten_mod_ As String,
                      ByVal X1_ As Decimal, ByVal X2_ As Decimal, ByVal X3_ As Decimal, ByVal X4_ As Decimal, ByVal X5_ As Decimal,
                      ByVal Y1_ As Decimal, ByVal Y2_ As Decimal, ByVal Y3_ As Decimal,
                      ByVal Hg_ As Decimal, ByVal Hcom_ As Decimal, ByVal Hcm_ As Decimal, ByVal Hdm_ As Decimal,
                      ByVal btl_ As Decimal,
                Byval SL_Cx3_ AS decimal, ByVal SL_Cy3_ AS decimal, ByVal DK_Thep3_ AS decimal, ByVal DK_Thep4_ AS decimal, ByVal a4_ AS decimal,
                ByVal SL_Cx5_ AS decimal, ByVal SL_Cy5_ AS decimal, ByVal DK_Thep5_ AS decimal, ByVal DK_Thep6_ AS decimal, ByVal a6_ AS decimal,
                ByVal FaX1_ As Decimal, ByVal a_X1_ As Decimal, ByvaL Fay2_ As Decimal, ByVal a_y2_ As Decimal)
            Ten_mod = Ten_mod_
            X1 = X1_ : X2 = X2_ : X3 = X3_ : X4 = X4_ : X5 = X5_
            Y1 = Y1_ : Y2 = Y2_ : Y3 = Y3_
            Hg = Hg_ : Hcom = Hcom_ : Hcm = Hcm_ : Hdm = Hdm_
            btl = btl_
            SL_Cx3 = SL_Cx3_ : SL_Cy3 = SL_Cy3_ : DK_Thep3 = DK_Thep3_ : DK_Thep4 = DK_Thep4_ : a4 = a4_
            SL_Cx5 = SL_Cx5_ : SL_Cy5 = SL_Cy5_ : DK_Thep5 = DK_Thep5_ : DK_Thep6 = DK_Thep6_ : a6 = a6_
            FaX1 = FaX1_ : a_X1 = a_X1_ : Fay2 = Fay2_ : a_y2 = a_y2_
        End Sub
        Public Sub KL_MOD()
        End Sub
        ''' <summary>
        ''' Appends the name and then the 27 decimals, each followed by "$", in constructor order.
        ''' For example, Ten_mod "M1" with X1 = 1.5 starts "M1$1.5$". Splitting the result on "$"
        ''' therefore gives 29 pieces, the last of them empty. Decimals are turned into text using
        ''' the current culture's formatting.
        ''' </summary>
        Public Function TongHopDuLieu() As String
            Dim thong_tin As String = ""
            thong_tin = thong_tin + Ten_mod + "$"
            thong_tin = thong_tin & X1 & "$"
            thong_tin = thong_tin & X2 & "$"
            thong_tin = thong_tin & X3 & "$"
            thong_tin = thong_tin & X4 & "$"
            thong_tin = thong_tin & X5 & "$"
            thong_tin = thong_tin & Y1 & "$"
            thong_tin = thong_tin & Y2 & "$"
            thong_tin = thong_tin & Y3 & "$"
            thong_tin = thong_tin & Hg & "$"
            thong_tin = thong_tin & Hcom & "$"
            thong_tin = thong_tin & Hcm & "$"
            thong_tin = thong_tin & Hdm & "$"
            thong_tin = thong_tin & btl & "$"
            thong_tin = thong_tin & SL_Cx3 & "$"
            thong_tin = thong_tin & SL_Cy3 & "$"
            thong_tin = thong_tin & DK_Thep3 & "$"
            thong_tin = thong_tin & DK_Thep4 & "$"
            thong_tin = thong_tin & a4 & "$"
            thong_tin = thong_tin & SL_Cx5 & "$"
            thong_tin = thong_tin & SL_Cy5 & "$"
            thong_tin = thong_tin & DK_Thep5 & "$"
            thong_tin = thong_tin & DK_Thep6 & "$"
            thong_tin = thong_tin & a6 & "$"
            thong_tin = thong_tin & FaX1 & "$"
            thong_tin = thong_tin & a_X1 & "$"
            thong_tin = thong_tin & Fay2 & "$"
            thong_tin = thong_tin & a_y2 & "$"
            Return thong_tin
        End Function

    End Class
    ''' <summary>
    ''' Shared by the save and load routines. It stays Nothing until something assigns it, and a
    ''' successful load replaces it with a new list.
    ''' </summary>
    Public SYS_LIST_MOD As List(Of mod1)
    Private Class ModBinder
        Inherits SerializationBinder
        ''' <summary>
        ''' Compares the requested type name with each allowed type's FullName and returns the first
        ''' match. Any other name throws, which stops deserialization.
        ''' </summary>
        Public Overrides Function BindToType(assemblyName As String, typeName As String) As Type
            Dim allowed() As Type = {GetType(List(Of mod1)), GetType(mod1), GetType(mod1())}
            For Each t As Type In allowed
                If t.FullName = typeName Then Return t
            Next
            Throw New SerializationException("Unexpected type: " & typeName)
        End Function
    End Class
    ' Ham luu du lieu vao file nhi phan
    Public Sub SaveDataToFile(filePath As String)
            ' FileMode.Create overwrites any existing file at this path.
            Using fs As New FileStream(filePath, FileMode.Create)
                Dim formatter As New BinaryFormatter()
                formatter.Serialize(fs, SYS_LIST_MOD)
            End Using
    End Sub

    ' Ham doc du lieu tu file nhi phan
    Public Sub LoadDataFromFile(filePath As String)
        Try
            Using fs As New FileStream(filePath, FileMode.Open)
                Dim formatter As New BinaryFormatter()
                formatter.Binder = New ModBinder()
                ' Deserialize returns Object and is converted implicitly to the list type. If the
                ' open, read or binding fails, the exception is caught below before this
                ' assignment runs, so the previous list is kept.
                SYS_LIST_MOD = formatter.Deserialize(fs)
            End Using
        Catch ex As Exception
        End Try
    End Sub

End Module
