''' <summary>
''' Declares the form class, with no fields, methods or handlers in this body.
''' </summary>
Public Class frmTra_thep

End Class
