''' <summary>
''' Shows a two-item left menu for help and terms of use, with the terms item marked as selected.
''' Unless offline mode is on or no network is available, it loads the terms web page into the
''' browser control; otherwise it hides the browser and shows an alert. Picking the help item
''' switches to the help page, and the back control returns to the navigation page. LeftMenuDisabled
''' makes the selection handler ignore events while the menu is being built.
''' </summary>
Public Class AgreementPage

    Dim objLeftMenuItems As MainClass.LeftMenuItems
    Dim LeftMenuItemList As Dictionary(Of String, MainClass.LeftMenuItem)
    Dim LeftMenuDisabled As Boolean = False

    Public Sub New()

        ' 設計時のサポートに必要です。
        InitializeComponent()

        ' Set before the items are added, so any selection event raised while the menu fills is
        ' ignored.
        LeftMenuDisabled = True

        objLeftMenuItems = New MainClass.LeftMenuItems
        Me.lsvLeftMenu.ItemsSource = objLeftMenuItems

        LeftMenuItemList = New Dictionary(Of String, MainClass.LeftMenuItem)

        LeftMenuItemList.Item("help") = New MainClass.LeftMenuItem("help", "BRIRIZA Playerについて", "", New SolidColorBrush(Color.FromArgb(255, 244, 103, 0)), False)
        LeftMenuItemList.Item("agreement") = New MainClass.LeftMenuItem("agreement", "利用規約", "", New SolidColorBrush(Color.FromArgb(255, 244, 103, 0)), False)

        objLeftMenuItems.Add(LeftMenuItemList.Item("help"))
        objLeftMenuItems.Add(LeftMenuItemList.Item("agreement"))

        lsvLeftMenu.UpdateLayout()

        LeftMenuItemList.Item("agreement").Selected = True
        LeftMenuDisabled = False

        ' Either condition alone hides the browser, and VB's Or evaluates both sides.
        If MainModule.OfflineModeFlag = True Or Not System.Net.NetworkInformation.NetworkInterface.GetIsNetworkAvailable Then

            webMain.Visibility = System.Windows.Visibility.Collapsed

            ctlAlertDialogBox.Show(MainModule.GetTextResource("General_NotConnectInternet"), Nothing)

        Else

            webMain.Visibility = System.Windows.Visibility.Visible

            webMain.Navigate(New Uri(MainModule.AgreementPageURL))

        End If

    End Sub

    Private Sub lsvLeftMenu_SelectionChanged(sender As System.Object, e As System.Windows.Controls.SelectionChangedEventArgs) Handles lsvLeftMenu.SelectionChanged

        If lsvLeftMenu.SelectedItem Is Nothing Then
            Return
        End If

        If LeftMenuDisabled = True Then
            Return
        End If

        Dim SelectedMenu As MainClass.LeftMenuItem = lsvLeftMenu.SelectedValue

        ' Choosing the item for the page already shown returns without reloading it.
        If SelectedMenu.Key = "agreement" Then
            Return
        End If

        Select Case SelectedMenu.Key
            Case "agreement"

                MainModule.ShowAgreementPage()

            ' The only other key in the menu is "help".
            Case Else

                MainModule.ShowHelpPage()

        End Select

    End Sub

    Protected Sub OnNavigatedTo(e As System.Windows.Navigation.NavigationEventArgs)

    End Sub

    Private Sub ctlPageBackNavigator_Click(sender As Object, e As System.Windows.RoutedEventArgs) Handles ctlPageBackNavigator.Click

        MainModule.ShowNavigatePage()

    End Sub

End Class
