' Runs a license-renewal window. It loads pricing packages from LicenseAPIHelper and shows one
' selectable card per package, then creates an order for the chosen package. It then shows the QR
' code and bank transfer details and polls the order status every five seconds until it is paid,
' expires or times out. selectedPricing links package selection to order creation, and
' currentOrderCode links order creation to polling. LoadPricing must run first on window load,
' ShowQRPanel starts the timer, and cancel or close stops it.
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media
Imports System.Windows.Threading

Public Class FrmGiaHanWPF

	Private pricingList As List(Of PricingItem)
	Private selectedPricing As PricingItem
	Private currentOrderCode As String = ""
	Private pollCount As Integer = 0
	''' <summary>
	''' Ticks are five seconds apart, so 360 polls give a payment window of 1800 seconds, which is
	''' 30 minutes.
	''' </summary>
	Private Const MAX_POLL As Integer = 360
	Private userEmail As String = ""
	Private appName As String = ""
	Private tmrCheckOrder As DispatcherTimer

	Sub New(ByVal email As String, ByVal app As String)
		InitializeComponent()
		userEmail = email
		appName = app
		Me.Title = "Gia hạn bản quyền - " & appName
		lblUserInfo.Content = "📧 Tài khoản: " & userEmail & "  |  🖥️ Phần mềm: " & appName

		' A DispatcherTimer raises Tick on the UI thread, so the tick handler can update labels
		' directly without marshalling. The timer is created here but only started by ShowQRPanel.
		tmrCheckOrder = New DispatcherTimer()
		tmrCheckOrder.Interval = TimeSpan.FromSeconds(5)
		AddHandler tmrCheckOrder.Tick, AddressOf TmrCheckOrder_Tick
	End Sub

	Private Sub Window_Loaded(sender As Object, e As RoutedEventArgs)
		LoadPricing()
	End Sub

	Private Sub LoadPricing()
		Try
			Me.Cursor = Cursors.Wait
			Dim resp = LicenseAPIHelper.GetPricing()
			If resp Is Nothing OrElse Not resp.success Then
				MessageBox.Show("Không thể lấy danh sách gói." & vbCrLf & If(resp IsNot Nothing, resp.message, "Lỗi kết nối"), "Lỗi", MessageBoxButton.OK, MessageBoxImage.Error)
				Return
			End If

			' If the response succeeds but has no data, this line throws, and the catch below
			' shows the error.
			pricingList = resp.data.pricing
			pnlPackages.Children.Clear()

			For Each pkg In pricingList
				Dim border = New Border() With {
					.Background = New SolidColorBrush(System.Windows.Media.Color.FromRgb(46, 52, 64)),
					.CornerRadius = New CornerRadius(8),
					.Margin = New Thickness(0, 0, 0, 10),
					.Padding = New Thickness(15, 14, 15, 14),
					.Cursor = Cursors.Hand,
					.Tag = pkg
				}

				Dim sp = New StackPanel()

				' The shared GroupName makes the package buttons mutually exclusive. IsChecked is
				' set before the Checked handler is attached, so the default package does not
				' raise PackageSelected; the code after the loop selects it explicitly instead.
				Dim rb = New RadioButton() With {
					.GroupName = "Packages",
					.FontSize = 14,
					.FontWeight = FontWeights.Bold,
					.Foreground = New SolidColorBrush(System.Windows.Media.Color.FromRgb(241, 245, 249)),
					.Content = pkg.label & "  (" & pkg.days & " ngày)",
					.Tag = pkg,
					.IsChecked = (pkg.is_default = 1)
				}
				AddHandler rb.Checked, AddressOf PackageSelected
				sp.Children.Add(rb)

				Dim priceText = New TextBlock() With {
					.FontSize = 14,
					.Foreground = New SolidColorBrush(System.Windows.Media.Color.FromRgb(16, 185, 129)),
					.Text = "💰 " & FormatPrice(pkg.price) & " VNĐ",
					.Margin = New Thickness(22, 8, 0, 0)
				}
				sp.Children.Add(priceText)

				If pkg.is_default = 1 Then
					Dim badge = New Grid()
					Dim badgeText = New TextBlock() With {
						.FontSize = 14,
						.FontWeight = FontWeights.Bold,
						.Foreground = New SolidColorBrush(System.Windows.Media.Color.FromRgb(234, 199, 19)),
						.Text = "⭐ Giá tốt nhất",
						.HorizontalAlignment = HorizontalAlignment.Right,
						.VerticalAlignment = VerticalAlignment.Top,
						.Margin = New Thickness(0, -20, 5, 0)
					}
					sp.Children.Add(badgeText)
				End If

				border.Child = sp
				' Clicking anywhere on the card checks its radio button. That raises Checked,
				' which runs PackageSelected, so a card click and a direct radio click behave the
				' same.
				AddHandler border.MouseLeftButtonUp,
				 Sub(s As Object, ev As MouseButtonEventArgs)
					 Dim b = CType(s, Border)
					 Dim s_inner = CType(b.Child, StackPanel)
					 For Each obj In s_inner.Children
						 If TypeOf obj Is RadioButton Then
							 CType(obj, RadioButton).IsChecked = True
							 Exit For
						 End If
					 Next
				 End Sub
				pnlPackages.Children.Add(border)
			Next

			' Find returns Nothing when no package is marked default. In that case the order
			' button stays disabled until the user picks a package.
			Dim defaultPkg = pricingList.Find(Function(p) p.is_default = 1)
			If defaultPkg IsNot Nothing Then
				selectedPricing = defaultPkg
				UpdateSelectedInfo()
				btnCreateOrder.IsEnabled = True
			End If

		Catch ex As Exception
			MessageBox.Show("Lỗi tải danh sách gói: " & ex.Message, "Lỗi", MessageBoxButton.OK, MessageBoxImage.Error)
		Finally
			Me.Cursor = Cursors.Arrow
		End Try
	End Sub

	Private Sub PackageSelected(sender As Object, e As RoutedEventArgs)
		Dim rb = CType(sender, RadioButton)
		' IsChecked is a nullable Boolean. The handler only fires on checking, but the test also
		' treats Nothing as not checked.
		If rb.IsChecked Then
			If rb.Tag IsNot Nothing Then
				selectedPricing = CType(rb.Tag, PricingItem)
				UpdateSelectedInfo()
				btnCreateOrder.IsEnabled = True
			End If
		End If
	End Sub

	Private Sub UpdateSelectedInfo()
		If selectedPricing IsNot Nothing Then
			lblSelectedInfo.Content = "✅ Đã chọn: " & selectedPricing.label & " - " & FormatPrice(selectedPricing.price) & " VNĐ"
		End If
	End Sub

	Private Sub BtnCreateOrder_Click(sender As Object, e As RoutedEventArgs)
		If selectedPricing Is Nothing Then
			MessageBox.Show("Vui lòng chọn gói bản quyền.", "Thông báo", MessageBoxButton.OK, MessageBoxImage.Warning)
			Return
		End If

		Try
			Me.Cursor = Cursors.Wait
			' The button is disabled while the request runs so a second order cannot be created.
			' Every failure path below restores its enabled state and caption. On success it stays
			' disabled and is hidden by ShowQRPanel.
			btnCreateOrder.IsEnabled = False
			btnCreateOrder.Content = "⏳ Đang tạo đơn..."

			Dim resp = LicenseAPIHelper.CreateOrder(userEmail, appName, selectedPricing.id)
			If resp Is Nothing OrElse Not resp.success Then
				MessageBox.Show("Không thể tạo đơn hàng." & vbCrLf & If(resp IsNot Nothing, resp.message, "Lỗi"), "Lỗi", MessageBoxButton.OK, MessageBoxImage.Error)
				btnCreateOrder.IsEnabled = True
				btnCreateOrder.Content = "💳 Thanh toán ngay"
				Return
			End If

			Dim orderData = resp.data
			currentOrderCode = orderData.order_code
			ShowQRPanel(orderData)

		Catch ex As Exception
			MessageBox.Show("Lỗi: " & ex.Message, "Lỗi", MessageBoxButton.OK, MessageBoxImage.Error)
			btnCreateOrder.IsEnabled = True
			btnCreateOrder.Content = "💳 Thanh toán ngay"
		Finally
			Me.Cursor = Cursors.Arrow
		End Try
	End Sub

	Private Sub ShowQRPanel(ByVal order As OrderData)
		svPackages.Visibility = Visibility.Collapsed
		lblSelectPackage.Visibility = Visibility.Collapsed
		lblSelectedInfo.Visibility = Visibility.Collapsed
		btnCreateOrder.Visibility = Visibility.Collapsed

		Try
			Dim bmp = New System.Windows.Media.Imaging.BitmapImage()
			bmp.BeginInit()
			' UriKind.Absolute makes a relative or malformed qr_url throw. The catch clears the
			' image, and the payment panel is still shown with the text details.
			bmp.UriSource = New Uri(order.qr_url, UriKind.Absolute)
			bmp.CacheOption = System.Windows.Media.Imaging.BitmapCacheOption.OnLoad
			bmp.EndInit()
			picQR.Source = bmp
		Catch ex As Exception
			picQR.Source = Nothing
		End Try

		lblOrderCode.Content = "Mã đơn hàng: " & order.order_code
		lblAmount.Content = "Số tiền: " & FormatPrice(order.amount) & " VNĐ"

		If order.bank_info IsNot Nothing Then
			lblBankInfo.Text = "Ngân hàng: " & order.bank_info.bank & vbCrLf &
						"Số TK: " & order.bank_info.account & vbCrLf &
						"Chủ TK: " & order.bank_info.name & vbCrLf &
						"Nội dung CK: " & order.bank_info.content
		Else
			' Without bank details from the server, only the order code is shown as the transfer
			' content.
			lblBankInfo.Text = "Nội dung chuyển khoản: " & order.order_code
		End If

		lblStatus.Content = "⏳ Đang chờ thanh toán..."
		lblStatus.Foreground = New SolidColorBrush(System.Windows.Media.Color.FromRgb(245, 158, 11))
		pnlQR.Visibility = Visibility.Visible

		' Resetting the counter gives each new order, including one created after a cancel, the
		' full 360-poll window.
		pollCount = 0
		tmrCheckOrder.Start()
	End Sub

	Private Sub TmrCheckOrder_Tick(sender As Object, e As EventArgs)
		pollCount += 1
		' The check runs before the API call, so the 361st tick stops the timer without querying
		' the server.
		If pollCount > MAX_POLL Then
			tmrCheckOrder.Stop()
			lblStatus.Content = "⏰ Hết thời gian chờ. Vui lòng thử lại."
			lblStatus.Foreground = New SolidColorBrush(System.Windows.Media.Color.FromRgb(239, 68, 68))
			Return
		End If

		Try
			Dim resp = LicenseAPIHelper.CheckOrder(currentOrderCode)
			' A null or unsuccessful response is ignored and the next tick simply tries again.
			If resp IsNot Nothing AndAlso resp.success Then
				' Only "paid" and "expired", in any letter case, end polling. Any other status
				' keeps waiting and updates the countdown.
				Select Case resp.data.status.ToLower()
					Case "paid"
						tmrCheckOrder.Stop()
						ShowSuccess(resp.data)
					Case "expired"
						tmrCheckOrder.Stop()
						lblStatus.Content = "❌ Đơn hàng đã hết hạn."
						lblStatus.Foreground = New SolidColorBrush(System.Windows.Media.Color.FromRgb(239, 68, 68))
					Case Else
						' Example: after the first tick, pollCount is 1, so (360 − 1) × 5 = 1795
						' seconds. That displays as 29:55, with seconds padded to two digits.
						Dim remaining = (MAX_POLL - pollCount) * 5
						Dim mins = remaining \ 60
						Dim secs = remaining Mod 60
						lblStatus.Content = "⏳ Đang chờ thanh toán... (" & mins & ":" & secs.ToString("D2") & ")"
				End Select
			End If
		Catch ex As Exception
		End Try
	End Sub

	Private Sub ShowSuccess(ByVal data As CheckOrderData)
		pnlQR.Visibility = Visibility.Collapsed
		lblNewExpiry.Text = "🎉 Bản quyền đã được gia hạn thành công!" & vbCrLf & vbCrLf &
					"📦 Gói: " & data.package_label & vbCrLf &
					"📅 Hạn sử dụng đến: " & data.date_expired & vbCrLf &
					"⏱️ Còn lại: " & data.days_remaining & " ngày"
		pnlSuccess.Visibility = Visibility.Visible
	End Sub

	''' <summary>
	''' Cancel stops polling and forgets the order code but keeps selectedPricing. That lets the
	''' user re-create an order immediately with the same package.
	''' </summary>
	Private Sub BtnCancel_Click(sender As Object, e As RoutedEventArgs)
		tmrCheckOrder.Stop()
		pnlQR.Visibility = Visibility.Collapsed
		currentOrderCode = ""
		svPackages.Visibility = Visibility.Visible
		lblSelectPackage.Visibility = Visibility.Visible
		lblSelectedInfo.Visibility = Visibility.Visible
		btnCreateOrder.Visibility = Visibility.Visible
		btnCreateOrder.IsEnabled = True
		btnCreateOrder.Content = "💳 Thanh toán ngay"
	End Sub

	Private Sub BtnClose_Click(sender As Object, e As RoutedEventArgs)
		Me.Close()
	End Sub

	''' <summary>
	''' "N0" rounds to no decimals and uses the current culture's group separator, for example
	''' 150000 shows as "150,000" under en-US.
	''' </summary>
	Private Shared Function FormatPrice(ByVal price As Integer) As String
		Return price.ToString("N0")
	End Function

	Protected Overrides Sub OnClosing(ByVal e As CancelEventArgs)
		' Stopping the timer on close prevents further ticks from calling the API and updating a
		' closed window.
		If tmrCheckOrder IsNot Nothing Then tmrCheckOrder.Stop()
		MyBase.OnClosing(e)
	End Sub

End Class
