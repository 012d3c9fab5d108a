Imports System.Windows
Imports System.Windows.Controls

Namespace KHUNG_BTCT_3D
Partial Public Class SteelColumnDetailForm
End Class
End Namespace
