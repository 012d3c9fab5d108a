''' <summary>
''' Plain property holders for pricing and order data with no logic of their own; the lowercase,
''' underscore-style names are kept exactly as written.
''' </summary>
Public Class PricingData
    Public Property software As List(Of SoftwareItem)
    Public Property pricing As List(Of PricingItem)
End Class

Public Class PricingItem
    Public Property id As Integer
    Public Property label As String
    Public Property days As Integer
    Public Property price As Integer
    ''' <summary>
    ''' A default flag held as an Integer rather than a Boolean.
    ''' </summary>
    Public Property is_default As Integer
End Class

Public Class OrderData
    Public Property order_code As String
    Public Property amount As Integer
    Public Property package_label As String
    Public Property package_days As Integer
    Public Property qr_url As String
    Public Property bank_info As BankInfo
End Class
