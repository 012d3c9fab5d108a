' Rebuilds a MongCocInfor from the extended data attached to an AutoCAD curve. ReadFrom reads the
' MONGCOC_VALLAVAN.TH entries by position into the dimension and layout fields. It keeps any
' trailing entries as raw text in Datas. If a MONGCOC_VALLAVAN record is also present, it takes
' two more values from it. The result holds a reference to the source curve in Curve.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput

Namespace Mat_Bang_Dam
    Friend Class MongCocInfor
        Public Const XName As String = "MONGCOC_VALLAVAN"
        Public Const XName1 As String = "MONGCOC_VALLAVAN.TH"
        Public Const XNameText As String = "MONGCOC_VALLAVAN.TEXT"
        Public Datas As New List(Of String)
        Public Const SOLID As String = "MIVELIA.MBD.MongCocInfor.3DSOLID" 'Đối tượng mặt bên
        Public Const Line3d As String = "MIVELIA.MBD.MongCocInfor.3DLINE" 'Đối tượng mặt bên
        Public Property Hcot As Double
        Public Property Hm As Double
        Public Property Hdm As Double
        ''' <summary>
        ''' These starting values apply only to instances created directly. ReadFrom overwrites
        ''' So_canh, Phuong_Ve, Lx, Ly and the later fields from entries 2 to 10, so a read instance
        ''' does not take these defaults.
        ''' </summary>
        Public So_canh As Integer = 4
        Public Phuong_Ve As Integer = 1
        Public Lx As Decimal = 1500
        Public Ly As Decimal = 1500
        Public cxs As String = ""
        Public cys As String = ""
        Public Tong_thep As Decimal = 200
        Public vx As Decimal = 300
        Public vy As Decimal = 200
        Public Property Curve As Curve

        Public MBCoc As New List(Of Curve)
        ''' <summary>
        ''' The MONGCOC_VALLAVAN.TH record is required and must hold at least 11 entries, or the result
        ''' is Nothing even if a MONGCOC_VALLAVAN record exists. The second record only adds Hm and
        ''' Hcot.
        ''' </summary>
        Public Shared Function ReadFrom(ByVal c As Curve) As MongCocInfor

            ' Entry 0 of the returned buffer is the application name, so the fields start at index
            ' 1.
            Dim rb = c.GetXDataForApplication(XName1)
            If rb IsNot Nothing Then
                Dim objects = rb.AsArray()
                If objects.Length < 11 Then Return Nothing
                Dim Res As New MongCocInfor With {
                     .Hdm = Maths.ToDouble(objects(1).Value.ToString(), 0.0),
                     .So_canh = Maths.ToInt(objects(2).Value.ToString(), 0),
                     .Phuong_Ve = Maths.ToInt(objects(3).Value.ToString(), 0),
                     .Lx = Maths.ToDouble(objects(4).Value.ToString(), 0.0),
                     .Ly = Maths.ToDouble(objects(5).Value.ToString(), 0.0),
                     .cxs = objects(6).Value.ToString(),
                     .cys = objects(7).Value.ToString(),
                     .Tong_thep = objects(8).Value.ToString(),
                     .vx = objects(9).Value.ToString(),
                     .vy = objects(10).Value.ToString()
                    }

                ' A Hdm under 1, for example 0 or 0.5 from entry 1, becomes 800. The same rule
                ' runs again after the second record is read.
                If Res.Hdm < 1 Then Res.Hdm = 800
                Res.Curve = c
                If objects.Length >= 12 Then
                    ' Entries past index 10 are kept in order as text; a 14-entry record adds
                    ' entries 11, 12 and 13 to Datas.
                    For i = 11 To objects.Length - 1
                        Res.Datas.Add(objects(i).Value.ToString())
                    Next
                End If

                rb = c.GetXDataForApplication(XName)
                If rb IsNot Nothing Then
                    objects = rb.AsArray()
                    ' With fewer than 10 entries here, Res is still returned from the first record
                    ' alone, leaving Hm and Hcot at 0.
                    If objects.Length < 10 Then Return Res
                    With Res
                        .Hm = Maths.ToDouble(objects(4).Value.ToString(), 0.0)
                        .Hcot = Maths.ToDouble(objects(9).Value.ToString(), 0.0)
                    End With
                    If Res.Hdm < 1 Then Res.Hdm = 800
                    Res.Curve = c
                    Return Res
                Else
                    Return Res
                End If
            End If
            Return Nothing
        End Function

        Friend Property Name As String = ""

        Friend Property Count As Integer = 1

        Friend Property Items As List(Of MongCocInfor)

    End Class
End Namespace
