' Keeps a shared list of vmd records, writes it to disk and reads it back with
' DataContractSerializer, and can flatten one record into a "$"-separated string. SaveDataToFile
' serializes all of SYS_LIST_VMD to a temporary file and only then puts it in place of the target.
' LoadDataFromFile assigns a newly deserialized list object, so a reference to the old list held
' elsewhere stops seeing the current data.
Imports System.Runtime.Serialization
Imports System.IO
Imports System.Windows.Forms
Module mdl_Them_sua_xoa
    ''' <summary>
    ''' Nothing until assigned. LoadDataFromFile replaces it only when the whole file deserializes.
    ''' </summary>
    Public SYS_LIST_VMD As List(Of vmd)

    ''' <summary>
    ''' Appended after every field in TongHopDuLieu, including the last one.
    ''' </summary>
    Public Const SYS_SEPARATOR As String = "$"
    Public Sub SaveDataToFile(filePath As String)
            ' The data is written to a temporary file first, which then replaces any existing file at this path.
            Dim tempPath As String = filePath & ".tmp"
            ' FileMode.Create truncates any .tmp file left behind by an earlier interrupted save.
            Using stream As New FileStream(tempPath, FileMode.Create)
                Dim serializer As New DataContractSerializer(GetType(List(Of vmd)))
                serializer.WriteObject(stream, SYS_LIST_VMD)
            End Using
            ' File.Replace needs the destination to exist, hence the Move branch for a first save.
            ' Passing Nothing keeps no backup copy.
            If File.Exists(filePath) Then
                File.Replace(tempPath, filePath, Nothing)
            Else
                File.Move(tempPath, filePath)
            End If
    End Sub

    ' Deserialize data from file
    Public Sub LoadDataFromFile(filePath As String)
        ' Any failure, such as a missing file, malformed content or a wrong root type, is
        ' swallowed. SYS_LIST_VMD then keeps its previous value, because the assignment only
        ' happens after ReadObject returns.
        Try
            Using stream As New FileStream(filePath, FileMode.Open)
                Dim serializer As New DataContractSerializer(GetType(List(Of vmd)))
                SYS_LIST_VMD = DirectCast(serializer.ReadObject(stream), List(Of vmd))
            End Using
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' As a Serializable type, the record is stored by DataContractSerializer field by field under
    ''' the field names. Renaming or retyping a field affects reading files saved earlier.
    ''' </summary>
    <Serializable>
    Public Class vmd
        Public Ten_vmd As String
        Public Xmong As Decimal
        Public Ymong As Decimal
        Public Xcc1 As Decimal
        Public Ycc1 As Decimal
        Public Btl As Decimal
        Public Hdm1 As Decimal
        Public Hcm As Decimal
        Public Hcom As Decimal
        Public Hg As Decimal
        Public Xcot1 As Decimal
        Public Ycot1 As Decimal
        Public x1m As Decimal
        Public y1m As Decimal
        Public FaX As Decimal
        Public a_X As Decimal
        Public FaY As Decimal
        Public a_y As Decimal
        Public SL_Thep_Cx1 As Decimal
        Public SL_Thep_Cy1 As Decimal
        Public DK_Thep1 As Decimal
        Public FaDai As Decimal
        Public aDai As Decimal
        Public Loai_vmd As Decimal

        Sub New(Ten_vmd_ As String, Xmong_ As Decimal, Ymong_ As Decimal, Xcc1_ As Decimal, Ycc1_ As Decimal, Btl_ As Decimal, Hdm1_ As Decimal, Hcm_ As Decimal, Hcom_ As Decimal, Hg_ As Decimal, Xcot1_ As Decimal, Ycot1_ As Decimal, x1m_ As Decimal, y1m_ As Decimal, FaX_ As Decimal, a_X_ As Decimal, FaY_ As Decimal, a_y_ As Decimal, SL_Thep_Cx1_ As Decimal, SL_Thep_Cy1_ As Decimal, DK_Thep1_ As Decimal, FaDai_ As Decimal, aDai_ As Decimal, Loai_vmd_ As Decimal)
            Ten_vmd = Ten_vmd_
            Xmong = Xmong_
            Ymong = Ymong_
            Xcc1 = Xcc1_
            Ycc1 = Ycc1_
            Btl = Btl_
            Hdm1 = Hdm1_
            Hcm = Hcm_
            Hcom = Hcom_
            Hg = Hg_
            Xcot1 = Xcot1_
            Ycot1 = Ycot1_
            x1m = x1m_
            y1m = y1m_
            FaX = FaX_
            a_X = a_X_
            FaY = FaY_
            a_y = a_y_
            SL_Thep_Cx1 = SL_Thep_Cx1_
            SL_Thep_Cy1 = SL_Thep_Cy1_
            DK_Thep1 = DK_Thep1_
            FaDai = FaDai_
            aDai = aDai_
            Loai_vmd = Loai_vmd_
        End Sub

        Public Sub KL_VMD()

        End Sub

        ''' <summary>
        ''' Concatenates the 24 fields in declaration order, each followed by SYS_SEPARATOR, so the
        ''' result ends with a separator. For example, Ten_vmd "M1" and Xmong 1200 start it as
        ''' "M1$1200$". A Nothing name gives an empty first field.
        ''' </summary>
        Function TongHopDuLieu() As String

            Dim Ds As String = ""
            Ds &= Ten_vmd & SYS_SEPARATOR
            Ds &= Xmong & SYS_SEPARATOR
            Ds &= Ymong & SYS_SEPARATOR
            Ds &= Xcc1 & SYS_SEPARATOR
            Ds &= Ycc1 & SYS_SEPARATOR
            Ds &= Btl & SYS_SEPARATOR
            Ds &= Hdm1 & SYS_SEPARATOR
            Ds &= Hcm & SYS_SEPARATOR
            Ds &= Hcom & SYS_SEPARATOR
            Ds &= Hg & SYS_SEPARATOR
            Ds &= Xcot1 & SYS_SEPARATOR
            Ds &= Ycot1 & SYS_SEPARATOR
            Ds &= x1m & SYS_SEPARATOR
            Ds &= y1m & SYS_SEPARATOR
            Ds &= FaX & SYS_SEPARATOR
            Ds &= a_X & SYS_SEPARATOR
            Ds &= FaY & SYS_SEPARATOR
            Ds &= a_y & SYS_SEPARATOR
            Ds &= SL_Thep_Cx1 & SYS_SEPARATOR
            Ds &= SL_Thep_Cy1 & SYS_SEPARATOR
            Ds &= DK_Thep1 & SYS_SEPARATOR
            Ds &= FaDai & SYS_SEPARATOR
            Ds &= aDai & SYS_SEPARATOR
            Ds &= Loai_vmd & SYS_SEPARATOR

            Return Ds

        End Function
    End Class
End Module
