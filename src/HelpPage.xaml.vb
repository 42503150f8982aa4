' Shows either the help page or the terms page in an embedded browser, chosen from a two-item left
' menu. Selecting or reselecting a menu item calls LoadWebPage, which sets the title, hides the
' browser and starts navigation. The LoadCompleted handler shows the browser again once the page
' has loaded. When offline mode is set or no network is available, the constructor hides the
' browser and shows an alert instead.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports System.Windows.Navigation

Partial Public Class HelpPage
    Inherits Page

#Region "Initialize"
    Public Sub New()
        InitializeComponent()

        'Add Menu Items
        Me.ctlLeftMenu.AddItem("help", New MainClass.LeftMenuItem("help", GetTextResource("Help_About"), "", New SolidColorBrush(Color.FromArgb(255, 244, 103, 0)), True))
        Me.ctlLeftMenu.AddItem("agreement", New MainClass.LeftMenuItem("agreement", GetTextResource("Help_Terms"), "", New SolidColorBrush(Color.FromArgb(255, 244, 103, 0)), False))

        'ネットワークチェック
        If OfflineModeFlag = True Or System.Net.NetworkInformation.NetworkInterface.GetIsNetworkAvailable = False Then
            Me.webMain.Visibility = Visibility.Collapsed
            Me.ctlAlertDialogBox.Show(GetTextResource("General_NotConnectInternet"), Nothing)
            Return
        End If
    End Sub
#End Region

    'Wen Browserで、HelpPageとAgreeページの読み込み
#Region "Web Brower Controll"
    Private Sub ctlLeftMenu_SelectionChanged(ByVal key As String) Handles ctlLeftMenu.SelectionChanged
        ' Only a selection change is reported, not a reselection. The agreement key maps to the
        ' terms screen name and every other key to the help screen name.
        GoogleAnalyticsSendScreenView(If(key = "agreement", "利用規約", "ヘルプ"))

        LoadWebPage(key)
    End Sub

    Private Sub ctlLeftMenu_Reselected(ByVal key As String) Handles ctlLeftMenu.Reselected
        LoadWebPage(key)
    End Sub

    Private Sub LoadWebPage(ByVal key As String)
        ' Any key other than agreement falls through to the help page, so an unknown key still
        ' loads help.
        Select Case key
            Case "agreement"
                Me.ctlPageTitleNavigator.Title = GetTextResource("Help_Terms")
                ' The browser stays collapsed until webMain_LoadCompleted fires, so the page is
                ' not shown while it loads.
                Me.webMain.Visibility = Visibility.Collapsed
                webMain.Navigate(New Uri(AgreementPageURL))

            Case Else
                Me.ctlPageTitleNavigator.Title = GetTextResource("Help_About")
                Me.webMain.Visibility = Visibility.Collapsed
                webMain.Navigate(New Uri(HelpPageURL))
        End Select

    End Sub

    Private Sub webMain_LoadCompleted(ByVal sender As Object, ByVal e As System.Windows.Navigation.NavigationEventArgs) Handles webMain.LoadCompleted
        Me.webMain.Visibility = Visibility.Visible
    End Sub
#End Region


#Region "Navigation Override"
    Protected Sub OnNavigatedTo(ByVal e As System.Windows.Navigation.NavigationEventArgs)
        Return
    End Sub
#End Region

#Region "Navigate to HomePage"
    Private Sub ctlPageBackNavigator_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles ctlPageBackNavigator.Click
        ShowNavigatePage()
    End Sub
#End Region

End Class
