Imports vallavan.PR_Tool

Namespace Shop_Thep_Dam

Partial Public Class SteelItem
    Sub Update(pp As PR_Tool.PointProfile)
        Update(pp.SteelInfor, "")
    End Sub
End Class
End Namespace
