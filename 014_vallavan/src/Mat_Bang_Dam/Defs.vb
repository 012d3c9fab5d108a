' Shared constants for the beam-plan program (a path string, application and section names, a
' caption and four XMB names) plus a height rule for block references. GetHeight answers from the
' BlockTHHeight table when the block name is listed, and only otherwise measures the reference's
' bounds, so either path gives 90 or 180.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Windows
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Namespace Mat_bang_dam
Module Defs
  Public Const kpath As String = "ByDemands\NT\MBD"

  Public Const AppName = "VALLAVAN.MBD"
  Public Const SectionName = "Settings"

  Public Const Caption = "Chương trình Mặt bằng dầm"

  'Mat Bang dam
  Public Const XMBLT = "XMBLT"
  Public Const XMBLD = "XMBLD"
  Public Const XMBMT = "XMBMT"
  Public Const XMBMD = "XMBMD"

  ''' <summary>
  ''' A non-empty _Block overrides br.RealName as the lookup key, so callers can ask for a block's
  ''' height by a name other than the reference's own.
  ''' </summary>
  Public Function GetHeight(br As BlockReference, Optional _Block As String = "") As Double
    Dim M As String = _Block
    If M = "" Then M = br.RealName
    If BlockTHHeight.ContainsKey(M) Then
      Return BlockTHHeight(M)
    End If
    ' Bounds is nullable, so reading Value throws when the reference has no extents; listed names
    ' never reach this line.
    Dim Bounds As Extents3d = br.Bounds.Value
    Dim dh = Bounds.MaxPoint.Y - Bounds.MinPoint.Y
    ' Measured height picks the class: for example, a height of 60 gives 90, while 85 or 120 gives
    ' 180.
    If dh < 85 Then
      Return 90
    End If
    Return 180
  End Function
  ''' <summary>
  ''' Every entry is 90 or 180, and the keys are matched case-sensitively with the default comparer.
  ''' </summary>
  Public BlockTHHeight As New Dictionary(Of String, Double) From {
{"TH.2", 90},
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
{"TH.99", 180}
                    }

End Module
End Namespace
