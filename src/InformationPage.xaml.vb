' Shows the notice page in an embedded browser under a single left-menu item. Once the network
' check passes, the constructor starts loading directly, and reselecting the menu item reloads the
' page. LoadWebPage hides the browser, and webMain_LoadCompleted shows it again when loading
' finishes.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports System.Windows.Navigation

Partial Public Class InformationPage
    Inherits Page

#Region "Initialize"
    Public Sub New()
        InitializeComponent()

        'Add Menu Items
        Me.ctlLeftMenu.AddItem("information", New MainClass.LeftMenuItem("information", GetTextResource("PageName_Notice"), "", New SolidColorBrush(Color.FromArgb(255, 244, 103, 0)), True))

        'ネットワークチェック
        If OfflineModeFlag = True Or System.Net.NetworkInformation.NetworkInterface.GetIsNetworkAvailable = False Then
            Me.webMain.Visibility = Visibility.Collapsed
            Me.ctlAlertDialogBox.Show(GetTextResource("General_NotConnectInternet"), Nothing)
            ' Returning here skips the initial load, leaving the browser collapsed behind the
            ' alert.
            Return
        End If

        LoadWebPage("information")
    End Sub
#End Region


    'Wen Browserで、InfomationPageの読み込み
#Region "Web Brower Controll"
    Private Sub ctlLeftMenu_Reselected(ByVal key As String) Handles ctlLeftMenu.Reselected
        LoadWebPage(key)
    End Sub

    Private Sub LoadWebPage(ByVal key As String)
        ' Only the information key is handled; any other key leaves the browser and its current
        ' page unchanged.
        Select Case key
            Case "information"
                Me.webMain.Visibility = Visibility.Collapsed
                webMain.Navigate(New Uri(InfomationPageURL))

        End Select
    End Sub

    Private Sub webMain_LoadCompleted(ByVal sender As Object, ByVal e As System.Windows.Navigation.NavigationEventArgs) Handles webMain.LoadCompleted
        Me.webMain.Visibility = Visibility.Visible
    End Sub
#End Region

#Region "Navigate to HomePage"
    Private Sub ctlPageBackNavigator_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles ctlPageBackNavigator.Click
        ShowNavigatePage()
    End Sub
#End Region
End Class
