Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports CutSteelResultReporter
Imports vallavan.Mat_Bang_Dam

Namespace CatThep
    '''-----------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Đây là chi tiết thép sau khi cắt
    ''' </summary>
    Public Class BarDetail

#Region "Properties"
        Public cutinfor As String

        Public CK As String

        ''' <summary>
        ''' Ký mã thanh thép. Không yêu cầu hai thanh thép phải có mark khác nhau
        ''' </summary>
        Public Mark As String

        ''' <summary>
        ''' chiều dài chưa cắt
        ''' </summary>
        Public Length As Double

        ''' <summary>
        ''' Loại đường kính
        ''' </summary>
        Public Diameter As Byte

        ''' <summary>
        ''' Số thanh tối đa trong một cây đủ chiều dài nguyên liệu
        ''' </summary>
        Public MaxNum As Byte

        Public TotalNum As Integer

        Public CurrentNum As Integer

        ''' <summary>
        ''' Chiều dài đoạn thép nhỏ nhất chấp nhận thu hồi
        ''' </summary>
        Public MinLength As Double

        Public Quantity As Long

        Public No As Long

        ''' <summary>
        ''' Các mẩu cắt nhỏ
        ''' </summary>
        Public Cuts As List(Of Plank)
#End Region

    End Class

    ''' <summary>
    ''' Pairs one bar with how many times it repeats in a cutting layout; several of these are laid
    ''' end to end along one stock bar.
    ''' </summary>
    Public Class BarDetailNumber
#Region "Properties"
        Public Property Bar As BarDetail
        Public Property Quantity As Integer
#End Region

        Public Sub New(thanhthep As BarDetail, number As Integer)
            Bar = thanhthep
            Quantity = number
        End Sub

#Region "Calculate"
        ''' <summary>
        ''' Total length of the repeated pieces in the units of Bar.Length, e.g. 2.7 with Quantity 3
        ''' gives 8.1.
        ''' </summary>
        Public ReadOnly Property Length As Double
            Get
                Return Bar.Length * Quantity
            End Get
        End Property
#End Region

#Region "Function"
        ''' <summary>
        ''' Draws along y = 0 from x = from, scaling lengths by 1000. Each piece start gets a circle
        ''' of radius 50, but the end of the last piece does not, so the caller adds it.
        ''' </summary>
        Public Function Draw(from As Double, textsize As Double) As List(Of Entity)
            Dim lst As New List(Of Entity)
            For i As Integer = 0 To Quantity - 1
                Dim cir As New Circle(New Point3d(from + i * Bar.Length * 1000, 0, 0), Vector3d.ZAxis, 50)
                lst.Add(cir)
            Next

            Dim line As New Line(New Point3d(from, 0, 0), New Point3d(from + Length * 1000, 0, 0))
            lst.Add(line)
            Try
                ' The colour comes from the mark modulo 255, and values below 2 become 200. Any
                ' exception is swallowed, so the line keeps its default colour.
                Dim cle As Double = Bar.Mark.GetIncrement.ToString() Mod 255
                If cle < 2 Then cle = 200
                line.ColorIndex = cle
            Catch ex As Exception

            End Try

            ' Label example: Quantity 3 and Length 2.7 give "3*2700", with the mark on the next
            ' line.
            Dim txt As New MText With {.Location = New Point3d(from + Length * 1000 / 2, 0, 0), .Attachment = AttachmentPoint.MiddleCenter, .TextHeight = textsize, .Contents = Quantity.ToString() & "*" & (Bar.Length * 1000).ToString("0") & vbLf & Bar.Mark}
            lst.Add(txt)
            Return lst
        End Function
#End Region

    End Class
End Namespace
