Namespace DNSFixApp
''' <summary>
''' The main window: choose a DNS provider and set its servers on the active network adapters.
''' </summary>
Public Class MainWindow
    Inherits Window

    Private ReadOnly cboProviders As New ComboBox With {.ItemsSource = Providers(), .SelectedIndex = 0, .Margin = New Thickness(8)}
    Private ReadOnly btnApply As New Button With {.Content = "Apply", .Margin = New Thickness(8)}
    Private ReadOnly txtStatus As New TextBlock With {.Margin = New Thickness(8), .TextWrapping = TextWrapping.Wrap}

    Public Sub New()
        Title = "DNS Fix"
        Width = 420
        SizeToContent = SizeToContent.Height
        Dim panel As New StackPanel()
        panel.Children.Add(cboProviders)
        panel.Children.Add(btnApply)
        panel.Children.Add(txtStatus)
        Content = panel
        AddHandler btnApply.Click, AddressOf btnApply_Click
    End Sub

    Private Sub btnApply_Click(sender As Object, e As RoutedEventArgs)
        Dim item = TryCast(cboProviders.SelectedItem, DnsProviderItem)
        If item Is Nothing Then Return
        Try
            txtStatus.Text = Apply(item, ActiveAdapters())
        Catch ex As Exception
            txtStatus.Text = ex.Message
        End Try
    End Sub
End Class
End Namespace
