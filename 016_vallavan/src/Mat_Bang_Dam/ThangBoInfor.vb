Namespace Mat_Bang_Dam

    Friend Class ThangBoInfor
        Public Const XName As String = "THANG_BO"
        Public Const XNameUp As String = "THANG_BO.Sec.Up"
        Public Const XNameDown As String = "THANG_BO.Sec.Down"
        Public Const XNameMid As String = "THANG_BO.Sec.Mid"
        Public Const XNameMid1 As String = "THANG_BO.Sec.Mid1"
        Public Const SOLID As String = "MIVELIA.MBD.ThangBoInfor.3DSOLID" 'Đối tượng mặt bên
        Public Const Line3d As String = "MIVELIA.MBD.ThangBoInfor.3DLINE" 'Đối tượng mặt bên

        Public Property H1 As Double 'Độ sâu bỏ thang
        Public Property H2 As Double 'Chiều cao thang
        Public Property H3 As Double 'Chiều dày sàn trên
        Public Property Hbn As Double 'Chiều dày bản thang
        Public Property Hbc As Double 'Chiều dày bản chiếu

        Public Property B1 As Double 'Chiều rộng ô trống thang
        Public Property B2 As Double 'Chiều rộng cầu thang
        Public Property B3 As Double 'Chiều rộng bản chiếu

        Public Property L1 As Double 'Chiều dài vế thang 1
        Public Property L2 As Double 'Chiều dài bản phụ 1
        Public Property L22 As Double 'Chiều dài bản phụ 2
        Public Property L3 As Double 'Chiều dài vế thang 2
        Public Property Loai As Integer

        Public Property Curve As Autodesk.AutoCAD.DatabaseServices.Curve
        Public Property MBCoc As Autodesk.AutoCAD.DatabaseServices.Curve

        ''' <summary>
        ''' Rebuilds a staircase from the THANG_BO extended data on c. Returns Nothing when that
        ''' record is missing or has fewer than 12 entries.
        ''' </summary>
        Public Shared Function ReadFrom(ByVal c As Autodesk.AutoCAD.DatabaseServices.Curve) As ThangBoInfor
            Dim rb = c.GetXDataForApplication(XName)
            If rb IsNot Nothing Then
                Dim objects = rb.AsArray()
                If objects.Length < 12 Then Return Nothing
                ' Entry 0 of an extended data record is the registered application name, so the
                ' stored sizes start at entry 1.
                Dim Res As New ThangBoInfor With {
                    .L2 = Maths.ToDouble(objects(1).Value.ToString(), 0.0),
                    .L22 = Maths.ToDouble(objects(2).Value.ToString(), 0.0),
                    .L3 = Maths.ToDouble(objects(3).Value.ToString(), 0.0),
                    .B1 = Maths.ToDouble(objects(4).Value.ToString(), 0.0),
                    .B2 = Maths.ToDouble(objects(5).Value.ToString(), 0.0),
                    .B3 = Maths.ToDouble(objects(6).Value.ToString(), 0.0),
                    .H1 = Maths.ToDouble(objects(7).Value.ToString(), 0.0),
                    .H2 = Maths.ToDouble(objects(8).Value.ToString(), 0.0),
                    .H3 = Maths.ToDouble(objects(9).Value.ToString(), 0.0),
                     .Hbn = Maths.ToDouble(objects(10).Value.ToString(), 0.0),
                    .Hbc = 150.0}
                Res.Curve = c
                ' Hbc keeps the 150 set above unless a 13th entry exists, so a 12-entry record
                ' always yields a landing thickness of 150.
                If objects.Length > 12 Then
                    Res.Hbc = Maths.CInt(objects(12).Value.ToString(), 0)
                End If
                ' Loai is set only when a 14th entry exists. Otherwise it stays 0.
                If objects.Length > 13 Then
                    Res.Loai = Maths.CInt(StringExtensions.GetIncrement(objects(13).Value.ToString()), 0)
                End If
                Return Res
            End If
            Return Nothing
        End Function

    End Class
End Namespace
