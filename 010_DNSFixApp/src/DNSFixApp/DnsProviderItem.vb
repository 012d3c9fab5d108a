' Holds one DNS provider's primary and secondary addresses and its name, paired with display text
' that is fixed when the item is constructed.
Namespace DNSFixApp
Public Class DnsProviderItem
    Public Property Primary As String
    Public Property Secondary As String
    Public Property ProviderName As String

    Private _displayText As String

    Public Sub New(displayText As String, primary As String, secondary As String, providerName As String)
        _displayText = displayText
        Me.Primary = primary
        Me.Secondary = secondary
        Me.ProviderName = providerName
    End Sub

    ''' <summary>
    ''' Returns the constructor's display text rather than the addresses, so WPF lists without an
    ''' item template show that text.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return _displayText
    End Function
End Class
End Namespace
