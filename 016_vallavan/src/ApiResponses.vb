''' <summary>
''' The replies of the licence server's get_pricing and create_order actions (LicenseAPIHelper),
''' shaped like CheckOrderResponse. Property names follow the server's JSON keys.
''' </summary>
Public Class PricingResponse
    Public Property success As Boolean
    Public Property message As String
    Public Property data As PricingData
End Class

Public Class OrderResponse
    Public Property success As Boolean
    Public Property message As String
    Public Property data As OrderData
End Class

Public Class BankInfo
    Public Property bank As String
    Public Property account As String
    Public Property name As String
    Public Property content As String
End Class

Public Class SoftwareItem
End Class

''' <summary>Reply of /checkDeviceRegisterDemo: the account already registered on this machine, or Nothing.</summary>
Public Class ResponseCheckMac
    Public Property message As String
    Public Property data As UserData
End Class

Public Class UserData
    Public Property username As String
    Public Property date_registed As String
End Class

''' <summary>Reply of /checkEXPByUsername and /getEXPDate; Message is "200" when the account is found.</summary>
Public Class LicenseUser
    Public Property Message As String
    Public Property Data As LicenseUserData
End Class

Public Class LicenseUserData
    Public Property active As String
    Public Property songay As Integer
    Public Property date_expired As String
End Class

''' <summary>Reply of /checkAccLogined; Message is "200" when the account holds a session.</summary>
Public Class UserSessioned
    Public Property Message As String
End Class

''' <summary>A request body carrying one value.</summary>
Public Class ItemPost(Of T)
    Public Property data As T
    Public Sub New(ByVal value As T)
        data = value
    End Sub
End Class
