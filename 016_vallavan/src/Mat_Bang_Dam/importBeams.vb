' Rebuilds beams from the text files in the Beams folder beside the assembly. The folder holds the
' layout written by ExportKLDamWPF. Each name.txt that has a matching name.1.txt becomes a parent
' BeamInfor named after the file. Its Items are segments read line by line: length, B, H and Dx
' from name.txt, with supports taken from lines i and i+1 of name.1.txt. The result is sorted by
' the number derived from each name.
Imports System.IO
Imports Autodesk.AutoCAD.Geometry

Namespace Mat_Bang_Dam
Module ImportBeams
    Function ReadFromFolders() As List(Of BeamInfor)
        Dim pa = Reflection.Assembly.GetExecutingAssembly.Location
        pa = System.IO.Path.GetDirectoryName(pa)
        Dim ss = pa.Substring(pa.Length - 1) = "\"
        If Not ss Then pa = pa & "\Beams\" Else pa = pa & "Beams\"

        Dim di = New DirectoryInfo(pa)
        Dim fts = di.GetFiles("*.txt")

        Dim results As New List(Of BeamInfor)

        For Each t In fts
            Dim n = Path.GetFileNameWithoutExtension(t.Name)
            ' name.1.txt and name.Count.txt also match "*.txt", but their partners (name.1.1,
            ' name.Count.1) do not exist, so they are skipped here.
            Dim bn = fts.FirstOrDefault(Function(x) Path.GetFileNameWithoutExtension(x.Name) = n & ".1")
            If bn Is Nothing Then Continue For
            Dim l1 = File.ReadAllLines(t.FullName)
            Dim l2 = File.ReadAllLines(bn.FullName)

            Dim bki As New BeamInfor With {.Name = n, .Items = New List(Of BeamInfor)}
            For i = 0 To l1.Length - 1
                Dim l11 = l1(i).Split(vbTab)
                If l11.Length < 4 Then Continue For

                'Khởi tạo đối tượng l
                Dim l As New BeamInfor With {.Name = n}

                l.L = ToDouble(l11(0), 0) 'Chiều dài đoạn dầm
                l.B = ToDouble(l11(1), 0) 'Chiều rộng đoạn dầm
                l.H = ToDouble(l11(2), 0) 'Chiều cao đoạn dầm
                l.Dx = l11(3) 'Vị trí dầm chính giữa hay biên

                ' Segment i needs support lines i and i+1; for example, a four-line name.1.txt
                ' serves segments 0 to 2 only.
                If i >= l2.Length - 1 Then Continue For
                Dim l21 = l2(i).Split(vbTab)
                Dim l2n1 = l2(i + 1).Split(vbTab)

                If l21.Length <= 1 OrElse l2n1.Length <= 1 Then Continue For

                l.BA = ToDouble(l21(0), 0) 'Bề rộng gối 1: là gối đầu của đoạn dầm
                l.B1A = ToDouble(l21(1), 0) 'Chiều dài gối nối giữa 2 nhịp
                l.BB = ToDouble(l2n1(0), 0)
                l.B1B = ToDouble(l2n1(1), 0)

                ' Segments with a non-positive length, width, height or support width are dropped.
                ' B1A and B1B may be zero.
                If l.L <= 0 OrElse l.B <= 0 OrElse l.H <= 0 OrElse l.BA <= 0 OrElse l.BB <= 0 Then Continue For
                ' The segment is laid along the X axis from the origin, so its geometric length
                ' equals L.
                l.P01 = Point3d.Origin
                l.P02 = New Point3d(l.L, 0, 0)
                bki.Items.Add(l)
            Next
            results.Add(bki)
        Next
        ' The key is a string padded to three digits, so 2 gives "002" and 10 gives "010".
        ' Ordering is numeric only up to 999.
        Return results.OrderBy(Function(x) ToInt(x.Name.GetIncrement, 0).ToString("000")).ToList
    End Function
End Module
End Namespace
