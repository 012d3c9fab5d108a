' Holds the shape data for the "TH.n" symbols and two helpers that read it: point outlines in
' BlockTHVector, fixed heights in BlockTHHeight and field tag lists in BlockTH. SumVis uses
' BlockTH to choose which TextBoxes to add up, and GetHeight reads BlockTHHeight before falling
' back to a block reference's extents. The tables are filled once, when the module's fields are
' initialised, and both helpers read that same shared state. Each outline begins at the origin
' with every Z at 0, so the points are offsets from the first one. TH.67 and TH.99 have identical
' point lists.
Imports Autodesk.AutoCAD
Imports Autodesk.AutoCAD.GraphicsInterface

Namespace Tao_Thep
''' <summary>
''' Shape tables keyed by block name in the form "TH.n". All three tables ignore case in their
''' keys, so a name that differs only in case finds its outline, fields and height alike.
''' All three are public, mutable fields shared by every caller, so a change made at runtime is seen
''' everywhere.
''' </summary>
Module Defs
    ''' <summary>
    ''' Being a Const, this value is copied into any assembly that references it. Changing it needs
    ''' those assemblies to be rebuilt as well.
    ''' </summary>
    Public Const kpath As String = "ByDemands\IXSATOR\TaoThep"
    ''' <summary>
    ''' This holds non-ASCII text, so the source file must be saved in an encoding that keeps those
    ''' characters.
    ''' </summary>
    Public Const Caption As String = "sxCAD | Thống kê thép | www.steelcad.example"
    'Các block để tạo ký hiệu thép
    Public BlockTHVector As New Dictionary(Of String, List(Of Autodesk.AutoCAD.Geometry.Point3d))(StringComparer.OrdinalIgnoreCase) From {{"TH.2", New List(Of Geometry.Point3d) From {New Geometry.Point3d(0, 0, 0), New Geometry.Point3d(360, 0, 0)}},
                                                                                                                                          {"TH.3", New List(Of Geometry.Point3d) From {New Geometry.Point3d(0, 0, 0), New Geometry.Point3d(-20, 0, 0), New Geometry.Point3d(-26.527, -3.805, 0), New Geometry.Point3d(-27.024, -10.13, 0), New Geometry.Point3d(-20, -15, 0), New Geometry.Point3d(-9.515, -15, 0), New Geometry.Point3d(385, -15, 0), New Geometry.Point3d(391.716, -10.839, 0), New Geometry.Point3d(392.119, -5.139, 0), New Geometry.Point3d(386.892, -0.243, 0), New Geometry.Point3d(365, 0, 0)}},
                                                                                                                                          {"TH.6", New List(Of Geometry.Point3d) From {New Geometry.Point3d(0, 0, 0), New Geometry.Point3d(0, 50, 0), New Geometry.Point3d(360, 50, 0)}},
                                                                                                                                          {"TH.7", New List(Of Geometry.Point3d) From {New Geometry.Point3d(0, 0, 0), New Geometry.Point3d(0, -20, 0), New Geometry.Point3d(-15, -20, 0), New Geometry.Point3d(-15, 30, 0), New Geometry.Point3d(405, 30, 0)}},
                                                                                                                                          {"TH.8", New List(Of Geometry.Point3d) From {New Geometry.Point3d(0, 0, 0), New Geometry.Point3d(-0.002, -20.189, 0), New Geometry.Point3d(-15, -20, 0), New Geometry.Point3d(-15, 30, 0), New Geometry.Point3d(397.5, 30, 0), New Geometry.Point3d(397.5, 15, 0), New Geometry.Point3d(377.5, 15, 0)}},
                                                                                                                                          {"TH.9", New List(Of Geometry.Point3d) From {New Geometry.Point3d(0, 0, 0), New Geometry.Point3d(0, 50, 0), New Geometry.Point3d(360, 50, 0), New Geometry.Point3d(360, 0, 0)}},
                                                                                                                                          {"TH.11", New List(Of Geometry.Point3d) From {New Geometry.Point3d(0, 0, 0), New Geometry.Point3d(0, -20, 0), New Geometry.Point3d(-15, -20, 0), New Geometry.Point3d(-15, 30, 0), New Geometry.Point3d(405, 30, 0), New Geometry.Point3d(405, -20, 0)}},
                                                                                                                                          {"TH.12", New List(Of Geometry.Point3d) From {New Geometry.Point3d(0, 0, 0), New Geometry.Point3d(0, -20, 0), New Geometry.Point3d(-15, -20, 0), New Geometry.Point3d(-15, 30, 0), New Geometry.Point3d(405, 30, 0), New Geometry.Point3d(405, -20, 0), New Geometry.Point3d(390, -20, 0), New Geometry.Point3d(390, 0, 0)}},
                                                                                                                                          {"TH.13", New List(Of Geometry.Point3d) From {New Geometry.Point3d(0, 0, 0), New Geometry.Point3d(16.711, 0, 0), New Geometry.Point3d(25.482, -2.381, 0), New Geometry.Point3d(26.093, -11.873, 0), New Geometry.Point3d(-340, -15, 0), New Geometry.Point3d(-340, 35, 0), New Geometry.Point3d(16.781, 35, 0), New Geometry.Point3d(25.599, 32.49, 0), New Geometry.Point3d(25.855, 22.812, 0), New Geometry.Point3d(0, 20, 0)}},
                                                                                                                                          {"TH.14", New List(Of Geometry.Point3d) From {New Geometry.Point3d(0, 0, 0), New Geometry.Point3d(-385, 0, 0), New Geometry.Point3d(-385, -50, 0), New Geometry.Point3d(-20, -50, 0), New Geometry.Point3d(-20, 20, 0)}},
                                                                                                                                          {"TH.15", New List(Of Geometry.Point3d) From {New Geometry.Point3d(0, 0, 0), New Geometry.Point3d(15, -10, 0), New Geometry.Point3d(15, 20, 0), New Geometry.Point3d(-405, 20, 0), New Geometry.Point3d(-405, -30, 0), New Geometry.Point3d(15, -30, 0), New Geometry.Point3d(-30.936, 20, 0), New Geometry.Point3d(-30.936, 5, 0)}},
                                                                                                                                          {"TH.16", New List(Of Geometry.Point3d) From {New Geometry.Point3d(0, 0, 0), New Geometry.Point3d(-4.798, -8.774, 0), New Geometry.Point3d(3.976, -13.572, 0), New Geometry.Point3d(-29.803, -33.6, 0), New Geometry.Point3d(-29.803, 43.4, 0), New Geometry.Point3d(3.976, 23.372, 0), New Geometry.Point3d(-4.798, 18.575, 0), New Geometry.Point3d(0, 9.801, 0)}},
                                                                                                                                          {"TH.17", New List(Of Geometry.Point3d) From {New Geometry.Point3d(0, 0, 0), New Geometry.Point3d(0, 50, 0), New Geometry.Point3d(241.354, 50, 0), New Geometry.Point3d(420, 0, 0)}},
                                                                                                                                          {"TH.18", New List(Of Geometry.Point3d) From {New Geometry.Point3d(0, 0, 0), New Geometry.Point3d(130.001, -50, 0), New Geometry.Point3d(420, -50, 0)}},
                                                                                                                                          {"TH.19", New List(Of Geometry.Point3d) From {New Geometry.Point3d(0, 0, 0), New Geometry.Point3d(-17.889, 8.944, 0), New Geometry.Point3d(-24.597, -4.472, 0), New Geometry.Point3d(101.258, -54.472, 0), New Geometry.Point3d(391.257, -54.472, 0)}},
                                                                                                                                          {"TH.20", New List(Of Geometry.Point3d) From {New Geometry.Point3d(0, 0, 0), New Geometry.Point3d(-17.889, 8.944, 0), New Geometry.Point3d(-24.597, -4.472, 0), New Geometry.Point3d(101.258, -54.472, 0), New Geometry.Point3d(383.818, -54.472, 0), New Geometry.Point3d(383.818, -39.472, 0), New Geometry.Point3d(363.818, -39.472, 0)}},
                                                                                                                                          {"TH.21", New List(Of Geometry.Point3d) From {New Geometry.Point3d(0, 0, 0), New Geometry.Point3d(-159.999, 0, 0), New Geometry.Point3d(-260, 50, 0), New Geometry.Point3d(-420, 50, 0)}},
                                                                                                                                          {"TH.22", New List(Of Geometry.Point3d) From {New Geometry.Point3d(0, 0, 0), New Geometry.Point3d(0, 50, 0), New Geometry.Point3d(140.26, 50, 0), New Geometry.Point3d(206.241, -16.885, 0), New Geometry.Point3d(296.241, -16.885, 0), New Geometry.Point3d(362.222, 50, 0), New Geometry.Point3d(420, 50, 0)}},
                                                                                                                                          {"TH.23", New List(Of Geometry.Point3d) From {New Geometry.Point3d(0, 0, 0), New Geometry.Point3d(20, 0, 0), New Geometry.Point3d(20, -15, 0), New Geometry.Point3d(-132.5, -15, 0), New Geometry.Point3d(-232.5, 35, 0), New Geometry.Point3d(-385, 35, 0), New Geometry.Point3d(-385, 20, 0), New Geometry.Point3d(-365, 20, 0)}},
                                                                                                                                          {"TH.24", New List(Of Geometry.Point3d) From {New Geometry.Point3d(0, 0, 0), New Geometry.Point3d(0, 37.228, 0), New Geometry.Point3d(-210, 76.05, 0), New Geometry.Point3d(-420, 43.969, 0), New Geometry.Point3d(-420, 6.741, 0)}},
                                                                                                                                          {"TH.25", New List(Of Geometry.Point3d) From {New Geometry.Point3d(0, 0, 0), New Geometry.Point3d(-159.999, 0, 0), New Geometry.Point3d(-260, 50, 0), New Geometry.Point3d(-420, 50, 0), New Geometry.Point3d(-420, 0, 0)}},
                                                                                                                                          {"TH.26", New List(Of Geometry.Point3d) From {New Geometry.Point3d(0, 0, 0), New Geometry.Point3d(20, 0, 0), New Geometry.Point3d(20, -15, 0), New Geometry.Point3d(-132.499, -15, 0), New Geometry.Point3d(-232.5, 35, 0), New Geometry.Point3d(-392.5, 35, 0), New Geometry.Point3d(-392.5, -15, 0), New Geometry.Point3d(-377.5, -15, 0), New Geometry.Point3d(-377.5, 5, 0)}},
                                                                                                                                          {"TH.27", New List(Of Geometry.Point3d) From {New Geometry.Point3d(0, 0, 0), New Geometry.Point3d(-18.831, 8.047, 0), New Geometry.Point3d(-25.635, -5.321, 0), New Geometry.Point3d(82.541, -47.814, 0), New Geometry.Point3d(270.085, -47.814, 0), New Geometry.Point3d(388.238, 11.644, 0), New Geometry.Point3d(377.12, 23.381, 0), New Geometry.Point3d(360.321, 15.265, 0)}},
                                                                                                                                          {"TH.28", New List(Of Geometry.Point3d) From {New Geometry.Point3d(0, 0, 0), New Geometry.Point3d(90.26, 0, 0), New Geometry.Point3d(156.241, -66.885, 0), New Geometry.Point3d(266.241, -66.885, 0), New Geometry.Point3d(332.222, 0, 0), New Geometry.Point3d(420, 0, 0)}},
                                                                                                                                          {"TH.29", New List(Of Geometry.Point3d) From {New Geometry.Point3d(0, 0, 0), New Geometry.Point3d(-11.886, 12.278, 0), New Geometry.Point3d(-22.493, 1.671, 0), New Geometry.Point3d(57.862, -86.248, 0), New Geometry.Point3d(138.218, 1.671, 0), New Geometry.Point3d(127.611, 12.278, 0), New Geometry.Point3d(115.725, 0, 0)}},
                                                                                                                                          {"TH.30", New List(Of Geometry.Point3d) From {New Geometry.Point3d(0, 0, 0), New Geometry.Point3d(16.048, 11.936, 0), New Geometry.Point3d(7.096, 23.972, 0), New Geometry.Point3d(-53.822, -18.305, 0), New Geometry.Point3d(11.533, -63.66, 0), New Geometry.Point3d(76.888, -18.305, 0), New Geometry.Point3d(15.97, 23.972, 0), New Geometry.Point3d(7.018, 11.936, 0), New Geometry.Point3d(23.066, 0, 0)}},
                                                                                                                                          {"TH.31", New List(Of Geometry.Point3d) From {New Geometry.Point3d(0, 0, 0), New Geometry.Point3d(17.559, -9.575, 0), New Geometry.Point3d(10.378, -22.744, 0), New Geometry.Point3d(-115.981, 46.156, 0), New Geometry.Point3d(-115.981, 100.1, 0), New Geometry.Point3d(54.334, 100.1, 0), New Geometry.Point3d(54.334, 85.1, 0), New Geometry.Point3d(34.334, 85.1, 0)}},
                                                                                                                                          {"TH.32", New List(Of Geometry.Point3d) From {New Geometry.Point3d(0, 0, 0), New Geometry.Point3d(17.559, -9.575, 0), New Geometry.Point3d(10.378, -22.744, 0), New Geometry.Point3d(-115.981, 46.156, 0), New Geometry.Point3d(-115.981, 100.1, 0), New Geometry.Point3d(54.334, 100.1, 0), New Geometry.Point3d(54.334, 50.1, 0), New Geometry.Point3d(39.334, 50.1, 0), New Geometry.Point3d(39.334, 70.1, 0)}},
                                                                                                                                          {"TH.33", New List(Of Geometry.Point3d) From {New Geometry.Point3d(0, 0, 0), New Geometry.Point3d(0, -20, 0), New Geometry.Point3d(15, -20, 0), New Geometry.Point3d(15, 30.581, 0), New Geometry.Point3d(-167.5, 30.581, 0), New Geometry.Point3d(-167.5, 78.581, 0), New Geometry.Point3d(15, 78.581, 0), New Geometry.Point3d(15, 129.163, 0), New Geometry.Point3d(0, 129.163, 0), New Geometry.Point3d(0, 109.163, 0)}},
                                                                                                                                          {"TH.34", New List(Of Geometry.Point3d) From {New Geometry.Point3d(0, 0, 0), New Geometry.Point3d(0, 40, 0), New Geometry.Point3d(-245, 40, 0), New Geometry.Point3d(-245, -11.991, 0), New Geometry.Point3d(-175, -11.991, 0), New Geometry.Point3d(-175, 48.009, 0), New Geometry.Point3d(-420, 48.009, 0), New Geometry.Point3d(-420, 8.009, 0)}},
                                                                                                                                          {"TH.35", New List(Of Geometry.Point3d) From {New Geometry.Point3d(0, 0, 0), New Geometry.Point3d(20, 0, 0), New Geometry.Point3d(20, -15, 0), New Geometry.Point3d(-217.5, -15, 0), New Geometry.Point3d(-217.5, 45, 0), New Geometry.Point3d(-147.5, 45, 0), New Geometry.Point3d(-147.5, -5, 0), New Geometry.Point3d(-385, -5, 0), New Geometry.Point3d(-385, 10, 0), New Geometry.Point3d(-365, 10, 0)}},
                                                                                                                                          {"TH.36", New List(Of Geometry.Point3d) From {New Geometry.Point3d(0, 0, 0), New Geometry.Point3d(-2.635, 8.86, 0), New Geometry.Point3d(-16.436, -17.468, 0), New Geometry.Point3d(50.41, 110.053, 0), New Geometry.Point3d(118.103, -17.468, 0), New Geometry.Point3d(18.328, -17.468, 0), New Geometry.Point3d(11.972, -10.215, 0)}},
                                                                                                                                          {"TH.37", New List(Of Geometry.Point3d) From {New Geometry.Point3d(0, 0, 0), New Geometry.Point3d(0, 37.228, 0), New Geometry.Point3d(-135.11, 76.05, 0), New Geometry.Point3d(-275.686, 76.05, 0), New Geometry.Point3d(-275.686, 38.822, 0)}},
                                                                                                                                          {"TH.38", New List(Of Geometry.Point3d) From {New Geometry.Point3d(0, 0, 0), New Geometry.Point3d(69.369, 34.209, 0), New Geometry.Point3d(69.369, 108.395, 0), New Geometry.Point3d(153.734, 77.571, 0), New Geometry.Point3d(153.734, 3.384, 0), New Geometry.Point3d(223.103, 37.593, 0)}},
                                                                                                                                          {"TH.39", New List(Of Geometry.Point3d) From {New Geometry.Point3d(0, 0, 0), New Geometry.Point3d(100.001, -50, 0), New Geometry.Point3d(319.999, -50, 0), New Geometry.Point3d(420, 0, 0)}},
                                                                                                                                          {"TH.40", New List(Of Geometry.Point3d) From {New Geometry.Point3d(0, 0, 0), New Geometry.Point3d(0, 38.295, 0), New Geometry.Point3d(420, 38.295, 0), New Geometry.Point3d(420, 76.59, 0)}},
                                                                                                                                          {"TH.41", New List(Of Geometry.Point3d) From {New Geometry.Point3d(0, 0, 0), New Geometry.Point3d(0, 50.581, 0), New Geometry.Point3d(-182.5, 50.581, 0), New Geometry.Point3d(-182.5, 98.581, 0), New Geometry.Point3d(0, 98.581, 0), New Geometry.Point3d(0, 149.163, 0)}},
                                                                                                                                          {"TH.42", New List(Of Geometry.Point3d) From {New Geometry.Point3d(0, 0, 0), New Geometry.Point3d(99.462, 0, 0), New Geometry.Point3d(320.538, 0, 0), New Geometry.Point3d(420, 0, 0)}},
                                                                                                                                          {"TH.43", New List(Of Geometry.Point3d) From {New Geometry.Point3d(0, 0, 0), New Geometry.Point3d(0, 40, 0), New Geometry.Point3d(99.462, 40, 0), New Geometry.Point3d(320.538, 40, 0), New Geometry.Point3d(420, 40, 0), New Geometry.Point3d(420, 0, 0)}},
                                                                                                                                          {"TH.44", New List(Of Geometry.Point3d) From {New Geometry.Point3d(0, 0, 0), New Geometry.Point3d(0, 50, 0), New Geometry.Point3d(-296.872, 50, 0), New Geometry.Point3d(-296.872, -0.309, 0), New Geometry.Point3d(-281.872, -0.309, 0), New Geometry.Point3d(-281.872, 132.5, 0), New Geometry.Point3d(-296.872, 132.5, 0), New Geometry.Point3d(-296.872, 112.5, 0)}},
                                                                                                                                          {"TH.45", New List(Of Geometry.Point3d) From {New Geometry.Point3d(0, 0, 0), New Geometry.Point3d(0, 50, 0), New Geometry.Point3d(-366.847, 50, 0), New Geometry.Point3d(-366.847, -0.309, 0), New Geometry.Point3d(-281.872, -0.309, 0), New Geometry.Point3d(-281.872, 139.691, 0), New Geometry.Point3d(-420, 139.691, 0)}},
                                                                                                                                          {"TH.46", New List(Of Geometry.Point3d) From {New Geometry.Point3d(0, 0, 0), New Geometry.Point3d(0, 50, 0), New Geometry.Point3d(-366.847, 50, 0), New Geometry.Point3d(-366.847, -0.309, 0), New Geometry.Point3d(-281.872, -0.309, 0), New Geometry.Point3d(-281.872, 139.691, 0), New Geometry.Point3d(-420, 139.691, 0), New Geometry.Point3d(-420, 89.381, 0)}},
                                                                                                                                          {"TH.47", New List(Of Geometry.Point3d) From {New Geometry.Point3d(0, 0, 0), New Geometry.Point3d(0, 40, 0), New Geometry.Point3d(219.429, 40, 0), New Geometry.Point3d(420.586, 67.599, 0)}},
                                                                                                                                          {"TH.48", New List(Of Geometry.Point3d) From {New Geometry.Point3d(0, 0, 0), New Geometry.Point3d(-256.652, 0, 0), New Geometry.Point3d(-420, 40, 0), New Geometry.Point3d(-420, 70, 0)}},
                                                                                                                                          {"TH.49", New List(Of Geometry.Point3d) From {New Geometry.Point3d(0, 0, 0), New Geometry.Point3d(20, 0, 0), New Geometry.Point3d(20, -15, 0), New Geometry.Point3d(-236.652, -15, 0), New Geometry.Point3d(-400, 25, 0), New Geometry.Point3d(-400, 55, 0)}},
                                                                                                                                          {"TH.50", New List(Of Geometry.Point3d) From {New Geometry.Point3d(0, 0, 0), New Geometry.Point3d(-159.713, 0, 0), New Geometry.Point3d(-292.127, 27.64, 0), New Geometry.Point3d(-292.127, 70, 0), New Geometry.Point3d(-420, 70, 0)}},
                                                                                                                                          {"TH.51", New List(Of Geometry.Point3d) From {New Geometry.Point3d(0, 0, 0), New Geometry.Point3d(20, 0, 0), New Geometry.Point3d(20, -15, 0), New Geometry.Point3d(-132.28, -13.999, 0), New Geometry.Point3d(-264.694, 13.641, 0), New Geometry.Point3d(-264.694, 56.001, 0), New Geometry.Point3d(-392.567, 56.001, 0)}},
                                                                                                                                          {"TH.52", New List(Of Geometry.Point3d) From {New Geometry.Point3d(0, 0, 0), New Geometry.Point3d(-20, 0, 0), New Geometry.Point3d(-20, 15, 0), New Geometry.Point3d(100.373, 15, 0), New Geometry.Point3d(100.373, -27.36, 0), New Geometry.Point3d(232.787, -55, 0), New Geometry.Point3d(385.067, -56.001, 0), New Geometry.Point3d(385.067, -41.001, 0), New Geometry.Point3d(365.067, -41.001, 0)}},
                                                                                                                                          {"TH.53", New List(Of Geometry.Point3d) From {New Geometry.Point3d(0, 0, 0), New Geometry.Point3d(-99.723, 0, 0), New Geometry.Point3d(-99.723, -60, 0), New Geometry.Point3d(320.277, -60, 0)}},
                                                                                                                                          {"TH.54", New List(Of Geometry.Point3d) From {New Geometry.Point3d(0, 0, 0), New Geometry.Point3d(-99.723, 0, 0), New Geometry.Point3d(-99.723, -60, 0), New Geometry.Point3d(312.777, -60, 0), New Geometry.Point3d(312.777, -45, 0), New Geometry.Point3d(292.777, -45, 0)}},
                                                                                                                                          {"TH.55", New List(Of Geometry.Point3d) From {New Geometry.Point3d(0, 0, 0), New Geometry.Point3d(-238.506, 15, 0), New Geometry.Point3d(-238.506, 60, 0), New Geometry.Point3d(-420, 60, 0)}},
                                                                                                                                          {"TH.56", New List(Of Geometry.Point3d) From {New Geometry.Point3d(0, 0, 0), New Geometry.Point3d(-238.506, 15, 0), New Geometry.Point3d(-238.506, 60, 0), New Geometry.Point3d(-412.5, 60, 0), New Geometry.Point3d(-412.5, 75, 0), New Geometry.Point3d(-392.5, 75, 0)}},
                                                                                                                                          {"TH.57", New List(Of Geometry.Point3d) From {New Geometry.Point3d(0, 0, 0), New Geometry.Point3d(19.961, -1.255, 0), New Geometry.Point3d(19.019, -16.226, 0), New Geometry.Point3d(-211.987, -1.226, 0), New Geometry.Point3d(-211.987, 43.774, 0), New Geometry.Point3d(-393.481, 43.774, 0)}},
                                                                                                                                          {"TH.58", New List(Of Geometry.Point3d) From {New Geometry.Point3d(0, 0, 0), New Geometry.Point3d(19.961, -1.255, 0), New Geometry.Point3d(19.019, -16.226, 0), New Geometry.Point3d(-211.987, -1.226, 0), New Geometry.Point3d(-211.987, 43.774, 0), New Geometry.Point3d(-385.981, 43.774, 0), New Geometry.Point3d(-385.981, 58.774, 0), New Geometry.Point3d(-365.981, 58.774, 0)}},
                                                                                                                                          {"TH.59", New List(Of Geometry.Point3d) From {New Geometry.Point3d(0, 0, 0), New Geometry.Point3d(-118.05, 31.576, 0), New Geometry.Point3d(-417.385, 31.576, 0)}},
                                                                                                                                          {"TH.60", New List(Of Geometry.Point3d) From {New Geometry.Point3d(0, 0, 0), New Geometry.Point3d(-118.05, 0, 0), New Geometry.Point3d(-417.385, 39.653, 0)}},
                                                                                                                                          {"TH.61", New List(Of Geometry.Point3d) From {New Geometry.Point3d(0, 0, 0), New Geometry.Point3d(417.385, 29.653, 0), New Geometry.Point3d(417.385, 70, 0)}},
                                                                                                                                          {"TH.62", New List(Of Geometry.Point3d) From {New Geometry.Point3d(0, 0, 0), New Geometry.Point3d(203.662, 0, 0), New Geometry.Point3d(417.385, -31.576, 0), New Geometry.Point3d(417.385, 8.771, 0)}},
                                                                                                                                          {"TH.63", New List(Of Geometry.Point3d) From {New Geometry.Point3d(0, 0, 0), New Geometry.Point3d(0, -40.347, 0), New Geometry.Point3d(417.385, -10.695, 0), New Geometry.Point3d(417.385, 29.653, 0)}},
                                                                                                                                          {"TH.64", New List(Of Geometry.Point3d) From {New Geometry.Point3d(0, 0, 0), New Geometry.Point3d(-4.842, 40.056, 0), New Geometry.Point3d(-217.438, 11.361, 0), New Geometry.Point3d(-421.1, 11.361, 0)}},
                                                                                                                                          {"TH.65", New List(Of Geometry.Point3d) From {New Geometry.Point3d(0, 0, 0), New Geometry.Point3d(178.879, 20, 0), New Geometry.Point3d(178.879, 60.347, 0), New Geometry.Point3d(417.385, 60.347, 0), New Geometry.Point3d(417.385, 20, 0)}},
                                                                                                                                          {"TH.66", New List(Of Geometry.Point3d) From {New Geometry.Point3d(0, 0, 0), New Geometry.Point3d(-19.876, -2.222, 0), New Geometry.Point3d(-18.209, -17.129, 0), New Geometry.Point3d(154.951, 2.871, 0), New Geometry.Point3d(154.951, 43.218, 0), New Geometry.Point3d(393.457, 43.218, 0), New Geometry.Point3d(393.457, 2.871, 0)}},
                                                                                                                                          {"TH.67", New List(Of Geometry.Point3d) From {New Geometry.Point3d(0, 0, 0), New Geometry.Point3d(22.303, 60.998, 0), New Geometry.Point3d(44.605, 0, 0), New Geometry.Point3d(66.908, 60.998, 0), New Geometry.Point3d(89.211, 0, 0), New Geometry.Point3d(111.514, 60.998, 0), New Geometry.Point3d(133.816, 0, 0), New Geometry.Point3d(156.119, 60.998, 0), New Geometry.Point3d(178.422, 0, 0), New Geometry.Point3d(200.724, 60.998, 0), New Geometry.Point3d(223.027, 0, 0), New Geometry.Point3d(245.33, 60.998, 0), New Geometry.Point3d(267.633, 0, 0)}},
                                                                                                                                          {"TH.99", New List(Of Geometry.Point3d) From {New Geometry.Point3d(0, 0, 0), New Geometry.Point3d(22.303, 60.998, 0), New Geometry.Point3d(44.605, 0, 0), New Geometry.Point3d(66.908, 60.998, 0), New Geometry.Point3d(89.211, 0, 0), New Geometry.Point3d(111.514, 60.998, 0), New Geometry.Point3d(133.816, 0, 0), New Geometry.Point3d(156.119, 60.998, 0), New Geometry.Point3d(178.422, 0, 0), New Geometry.Point3d(200.724, 60.998, 0), New Geometry.Point3d(223.027, 0, 0), New Geometry.Point3d(245.33, 60.998, 0), New Geometry.Point3d(267.633, 0, 0)}}}
    ''' <summary>
    ''' Fixed symbol height per shape. Only two values occur, 90 and 180, and GetHeight falls back
    ''' to choosing between the same two. This table has an entry for TH.70, which has no outline in
    ''' BlockTHVector, so a height lookup can succeed for a shape that has no points defined.
    ''' Lookups here ignore case, like the other two tables.
    ''' </summary>
    Public BlockTHHeight As New Dictionary(Of String, Double)(StringComparer.OrdinalIgnoreCase) From {{"TH.2", 90},
                                                                    {"TH.3", 90},
                                                                    {"TH.6", 90},
                                                                    {"TH.7", 90},
                                                                    {"TH.8", 90},
                                                                    {"TH.9", 90},
                                                                    {"TH.11", 90},
                                                                    {"TH.12", 90},
                                                                    {"TH.13", 90},
                                                                    {"TH.14", 90},
                                                                    {"TH.15", 90},
                                                                    {"TH.16", 90},
                                                                    {"TH.17", 90},
                                                                    {"TH.18", 90},
                                                                    {"TH.19", 90},
                                                                    {"TH.20", 90},
                                                                    {"TH.21", 90},
                                                                    {"TH.22", 90},
                                                                    {"TH.23", 90},
                                                                    {"TH.24", 90},
                                                                    {"TH.25", 90},
                                                                    {"TH.26", 90},
                                                                    {"TH.27", 90},
                                                                    {"TH.28", 90},
                                                                    {"TH.29", 180},
                                                                    {"TH.30", 180},
                                                                    {"TH.31", 180},
                                                                    {"TH.32", 180},
                                                                    {"TH.33", 180},
                                                                    {"TH.34", 90},
                                                                    {"TH.35", 90},
                                                                    {"TH.36", 180},
                                                                    {"TH.37", 90},
                                                                    {"TH.38", 180},
                                                                    {"TH.39", 90},
                                                                    {"TH.40", 90},
                                                                    {"TH.41", 180},
                                                                    {"TH.42", 90},
                                                                    {"TH.43", 90},
                                                                    {"TH.44", 180},
                                                                    {"TH.45", 180},
                                                                    {"TH.46", 180},
                                                                    {"TH.47", 90},
                                                                    {"TH.48", 90},
                                                                    {"TH.49", 90},
                                                                    {"TH.50", 90},
                                                                    {"TH.51", 90},
                                                                    {"TH.52", 90},
                                                                    {"TH.53", 90},
                                                                    {"TH.54", 90},
                                                                    {"TH.55", 90},
                                                                    {"TH.56", 90},
                                                                    {"TH.57", 90},
                                                                    {"TH.58", 90},
                                                                    {"TH.59", 90},
                                                                    {"TH.60", 90},
                                                                    {"TH.61", 90},
                                                                    {"TH.62", 90},
                                                                    {"TH.63", 90},
                                                                    {"TH.64", 90},
                                                                    {"TH.65", 90},
                                                                    {"TH.66", 90},
                                                                    {"TH.67", 180},
                                                                    {"TH.70", 90},
                                                                    {"TH.99", 180}}
    ''' <summary>
    ''' Editable dimension field tags per shape. A tag may repeat, as with "M", "M" in TH.3. SumVis
    ''' only tests whether a tag is in the list, so repeats and order do not change its sum. TH.99
    ''' maps to an empty list, so SumVis always returns 0 for it. TH.70 appears here and in
    ''' BlockTHHeight but not in BlockTHVector.
    ''' </summary>
    Public BlockTH As New Dictionary(Of String, List(Of String))(StringComparer.OrdinalIgnoreCase) From {{"TH.2", New List(Of String) From {"L2"}},
                                                                                       {"TH.3", New List(Of String) From {"L2", "M", "M"}},
                                                                                       {"TH.6", New List(Of String) From {"L1", "L2"}},
                                                                                       {"TH.7", New List(Of String) From {"L1", "L2", "M"}},
                                                                                       {"TH.8", New List(Of String) From {"L1", "L2", "M", "M"}},
                                                                                       {"TH.9", New List(Of String) From {"L1", "L2", "L3"}},
                                                                                       {"TH.11", New List(Of String) From {"L1", "L2", "L3", "M"}},
                                                                                       {"TH.12", New List(Of String) From {"L1", "L2", "L3", "M", "M"}},
                                                                                       {"TH.13", New List(Of String) From {"L1", "L2", "M"}},
                                                                                       {"TH.14", New List(Of String) From {"L1", "L2", "M"}},
                                                                                       {"TH.15", New List(Of String) From {"L1", "L2", "L3"}},
                                                                                       {"TH.16", New List(Of String) From {"D", "M"}},
                                                                                       {"TH.17", New List(Of String) From {"L1", "L2", "L3"}},
                                                                                       {"TH.18", New List(Of String) From {"L1", "L2"}},
                                                                                       {"TH.19", New List(Of String) From {"L1", "L2", "M"}},
                                                                                       {"TH.20", New List(Of String) From {"L1", "L2", "M", "M"}},
                                                                                       {"TH.21", New List(Of String) From {"L1", "L2", "L3"}},
                                                                                       {"TH.22", New List(Of String) From {"L1", "L2", "L3", "L3", "L4", "L5"}},
                                                                                       {"TH.23", New List(Of String) From {"L1", "L2", "L3", "M", "M"}},
                                                                                       {"TH.24", New List(Of String) From {"L1", "L2", "L3", "L4"}},
                                                                                       {"TH.25", New List(Of String) From {"L1", "L2", "L3", "L4"}},
                                                                                       {"TH.26", New List(Of String) From {"L1", "L2", "L3", "L4", "M", "M"}},
                                                                                       {"TH.27", New List(Of String) From {"L1", "L2", "L3", "M", "M"}},
                                                                                       {"TH.28", New List(Of String) From {"L1", "L1", "L2", "L2", "L3"}},
                                                                                       {"TH.29", New List(Of String) From {"L1", "L1", "M", "M"}},
                                                                                       {"TH.30", New List(Of String) From {"H", "L1", "L1", "M"}},
                                                                                       {"TH.31", New List(Of String) From {"L1", "L2", "L3", "M", "M"}},
                                                                                       {"TH.32", New List(Of String) From {"L1", "L2", "L3", "L4", "M", "M"}},
                                                                                       {"TH.33", New List(Of String) From {"L1", "L1", "L2", "L2", "M", "M", "R"}},
                                                                                       {"TH.34", New List(Of String) From {"L1", "L1", "L2", "L2", "L3", "L4"}},
                                                                                       {"TH.35", New List(Of String) From {"L1", "L1", "L2", "L3", "M", "M"}},
                                                                                       {"TH.36", New List(Of String) From {"H", "L1", "L2", "L2", "M"}},
                                                                                       {"TH.37", New List(Of String) From {"L1", "L2", "L3", "L4"}},
                                                                                       {"TH.38", New List(Of String) From {"L1", "L1", "L2", "L2", "L3"}},
                                                                                       {"TH.39", New List(Of String) From {"L1", "L2", "L3"}},
                                                                                       {"TH.40", New List(Of String) From {"L1", "L2", "L3"}},
                                                                                       {"TH.41", New List(Of String) From {"L1", "L1", "L2", "L2", "R"}},
                                                                                       {"TH.42", New List(Of String) From {"L1", "L1", "L2"}},
                                                                                       {"TH.43", New List(Of String) From {"L1", "L1", "L2", "L2", "L3"}},
                                                                                       {"TH.44", New List(Of String) From {"L1", "L2", "L3", "L4", "M"}},
                                                                                       {"TH.45", New List(Of String) From {"L1", "L2", "L3", "L4", "L5", "L6"}},
                                                                                       {"TH.46", New List(Of String) From {"L1", "L2", "L3", "L4", "L5", "L6", "L7"}},
                                                                                       {"TH.47", New List(Of String) From {"L1", "L2", "L3"}},
                                                                                       {"TH.48", New List(Of String) From {"L1", "L2", "L3"}},
                                                                                       {"TH.49", New List(Of String) From {"L1", "L2", "L3", "M"}},
                                                                                       {"TH.50", New List(Of String) From {"L1", "L2", "L3", "L4"}},
                                                                                       {"TH.51", New List(Of String) From {"L1", "L2", "L3", "L4", "M"}},
                                                                                       {"TH.52", New List(Of String) From {"L1", "L2", "L3", "L4", "M", "M"}},
                                                                                       {"TH.53", New List(Of String) From {"L1", "L2", "L3"}},
                                                                                       {"TH.54", New List(Of String) From {"L1", "L2", "L3", "M"}},
                                                                                       {"TH.55", New List(Of String) From {"L1", "L2", "L3"}},
                                                                                       {"TH.56", New List(Of String) From {"L1", "L2", "L3", "M"}},
                                                                                       {"TH.57", New List(Of String) From {"L1", "L2", "L3", "M"}},
                                                                                       {"TH.58", New List(Of String) From {"L1", "L2", "L3", "M", "M"}},
                                                                                       {"TH.59", New List(Of String) From {"L1", "L2"}},
                                                                                       {"TH.60", New List(Of String) From {"L1", "L2"}},
                                                                                       {"TH.61", New List(Of String) From {"L1", "L2"}},
                                                                                       {"TH.62", New List(Of String) From {"L1", "L2", "L3"}},
                                                                                       {"TH.63", New List(Of String) From {"L1", "L2", "L3"}},
                                                                                       {"TH.64", New List(Of String) From {"L1", "L2", "L3"}},
                                                                                       {"TH.65", New List(Of String) From {"L1", "L2", "L3", "L4"}},
                                                                                       {"TH.66", New List(Of String) From {"L1", "L2", "L3", "L4", "M"}},
                                                                                       {"TH.67", New List(Of String) From {"BUOC", "D", "SV"}},
                                                                                       {"TH.70", New List(Of String) From {"L1", "L2", "L3", "L4", "L5"}},
                                                                                       {"TH.99", New List(Of String) From {}}}


    ''' <summary>
    ''' Flat list of field tag names, kept as a public mutable field. Any caller that edits it
    ''' changes it for every other user in the process.
    ''' </summary>
    Public FULLTAG As List(Of String) = New List(Of String)({"L1", "L2", "L3", "L4", "L5", "L6", "BUOC", "D", "H", "M", "R", "SV"})

    ''' <summary>
    ''' Adds up the numeric text of the given TextBoxes whose Name is one of the field tags listed
    ''' for Block in BlockTH. Only the boxes passed in are looked at; this method does not check
    ''' their visibility itself. Example: Block "TH.7" has tags L1, L2 and M. With boxes L1 = "100",
    ''' L2 = "250" and D = "30", the result is 350, because D is not a TH.7 tag and is skipped.
    ''' </summary>
    Public Function SumVis(Block As String, VisibleTextbox As List(Of System.Windows.Controls.TextBox)) As Double
        ' The sum starts at zero. A Block with no BlockTH entry skips the loop and returns this 0.
        SumVis = 0
        ' The key match ignores case because of the OrdinalIgnoreCase comparer, so "th.7" and
        ' "TH.7" select the same tag list.
        If BlockTH.ContainsKey(Block) Then
            ' This is the shared list held in the table, not a copy. Anything that changes it also
            ' changes the tags used by later calls.
            Dim lst As List(Of String) = BlockTH(Block)
            ' A box that appears twice in VisibleTextbox is added twice. Each entry of the list is
            ' treated on its own.
            For Each txb As System.Windows.Controls.TextBox In VisibleTextbox
                ' List.Contains compares the TextBox Name to the tags with ordinal, case-sensitive
                ' string equality. A box named "l1" does not match tag "L1". A box is counted at
                ' most once per list entry, even when its tag is repeated in BlockTH.
                If lst.Contains(txb.Name) Then
                    ' The running total is the function's own return variable, so End Function
                    ' returns whatever has built up here, with no rounding. Example: Block "TH.3"
                    ' has tags L2, M and M. Take boxes L2 and M whose texts convert to 400 and 20,
                    ' plus a box named L1. The result is 420, because L1 is not a TH.3 tag, and
                    ' the repeated M tag still adds the M box only once.
                    SumVis += Maths.ToDouble(txb.Text, 0)
                End If
            Next

        End If
    End Function

    ''' <summary>
    ''' Returns the symbol height for a placed block reference. It uses the fixed value from
    ''' BlockTHHeight when the name is in that table. Otherwise it classes the reference as 90 or
    ''' 180 from its measured extents. Pass _Block to look up a name other than the one read from
    ''' br.
    ''' </summary>
    Public Function GetHeight(br As Autodesk.AutoCAD.DatabaseServices.BlockReference, Optional _Block As String = "") As Double
        ' A non-empty _Block takes precedence over anything read from br.
        Dim oBlock As String = _Block
        ' VB string equality treats Nothing as equal to "", so passing Nothing also falls through
        ' to br.RealName.
        If oBlock = "" Then
            ' br must be non-Nothing on this path, since its RealName is read here.
            oBlock = br.RealName
        End If
        ' Case-insensitive lookup, because BlockTHHeight uses the OrdinalIgnoreCase comparer, as
        ' BlockTH and BlockTHVector do. Only a name missing from the table goes to the extents
        ' branch below.
        If BlockTHHeight.ContainsKey(oBlock) Then
            ' On this path the extents of br are never read. If a non-empty _Block is found in the
            ' table, br is not read at all, so the result does not depend on it. Example:
            ' GetHeight(br, "th.44") returns 180 straight from the table entry "TH.44". "TH.70"
            ' returns 90 even though it has no outline.
            Return BlockTHHeight(oBlock)
        Else
            ' Bounds is a nullable extents value, and reading .Value throws
            ' InvalidOperationException when the reference has no extents. Only the Y span is
            ' used. Example: MinPoint.Y = -10 and MaxPoint.Y = 70 give a span of 80, which is
            ' below 85, so the result is 90. A span of 100, or exactly 85, gives 180. The 85
            ' cut-off lies between the two table heights, 90 and 180, and the result is always one
            ' of those two values.
            Return If(br.Bounds.Value.MaxPoint.Y - br.Bounds.Value.MinPoint.Y < 85, 90, 180)
        End If
    End Function
End Module
End Namespace
