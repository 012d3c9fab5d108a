''' <summary>
''' Holds an order-check reply: a success flag and a message, with order details such as status,
''' amount, expiry date and remaining days in data.
''' </summary>
Public Class CheckOrderResponse
    Public Property success As Boolean
    Public Property message As String
    Public Property data As CheckOrderData
End Class
Public Class CheckOrderData
    Public Property order_code As String
    Public Property status As String
    Public Property package_label As String
    Public Property amount As Integer
    Public Property date_expired As String
    Public Property days_remaining As Integer
    Public Property active As Integer
End Class
