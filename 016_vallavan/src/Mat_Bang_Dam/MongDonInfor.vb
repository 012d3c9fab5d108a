' Rebuilds a MongDonInfor from the MONGDON_VALLAVAN_MB extended data of an AutoCAD curve. ReadFrom
' maps entries 1 to 8 by position onto BaseOffset, B, H, H1, H2, Hdm, Hc and Bc, and keeps the
' source curve in Curve. It does not touch the other dimension properties or MBCoc.
Namespace Mat_Bang_Dam

    Friend Class MongDonInfor
        Public Const XName As String = "MONGDON_VALLAVAN_MB"
        Public Const SOLID As String = "MIVELIA.MBD.MongDonInfor.3DSOLID" 'Đối tượng mặt bên
        Public Const Line3d As String = "MIVELIA.MBD.MongDonInfor.3DLINE" 'Đối tượng mặt bên

        Public Property H As Double
        Public Property B As Double
        Public Property Hc As Double
        Public Property Bc As Double
        ''' <summary>
        ''' Dx, W, DWx and A are not set by ReadFrom, so a read instance has them at 0.
        ''' </summary>
        Public Property Dx As Double
        Public Property W As Double
        Public Property DWx As Double
        Public Property BaseOffset As Double
        Public Property H1 As Double
        Public Property H2 As Double
        Public Property Hdm As Double
        Public Property A As Double
        Public Property Curve As Autodesk.AutoCAD.DatabaseServices.Curve
        Public Property MBCoc As Autodesk.AutoCAD.DatabaseServices.Curve
        ''' <summary>
        ''' Rebuilds a single footing from MONGDON_VALLAVAN_MB extended data. Returns Nothing when the
        ''' record is missing or has fewer than 9 entries.
        ''' </summary>
        Public Shared Function ReadFrom(ByVal c As Autodesk.AutoCAD.DatabaseServices.Curve) As MongDonInfor
            ' Using disposes the result buffer on both returns inside the block. When the record
            ' is absent, rb is Nothing and no disposal is attempted.
            Using rb = c.GetXDataForApplication(XName)
            If rb IsNot Nothing Then
                Dim objects = rb.AsArray()
                If objects.Length < 9 Then Return Nothing
                ' Entry 0 is the application name, so position 1 maps to BaseOffset; any entries
                ' after index 8 are ignored.
                Dim Res As New MongDonInfor With {
                    .BaseOffset = Maths.ToDouble(objects(1).Value.ToString(), 0.0),
                    .B = Maths.ToDouble(objects(2).Value.ToString(), 0.0),
                    .H = Maths.ToDouble(objects(3).Value.ToString(), 0.0),
                    .H1 = Maths.ToDouble(objects(4).Value.ToString(), 0.0),
                    .H2 = Maths.ToDouble(objects(5).Value.ToString(), 0.0),
                    .Hdm = Maths.ToDouble(objects(6).Value.ToString(), 0.0),
                    .Hc = Maths.ToDouble(objects(7).Value.ToString(), 0.0),
                    .Bc = Maths.ToDouble(objects(8).Value.ToString(), 0.0)
                }
                Res.Curve = c
                Return Res
            End If
            End Using
            Return Nothing
        End Function
    End Class
End Namespace
