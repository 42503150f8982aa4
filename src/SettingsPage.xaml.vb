Imports System.Windows
Imports System.Windows.Controls

''' <summary>
''' 設定（データ保存先、アダルトコンテンツの表示、ログアウト）
''' </summary>
Partial Public Class SettingsPage
    Inherits Page

#Region "Initialize"
    Public Sub New()
        InitializeComponent()

        Me.ctlPageTitleNavigator.Title = GetTextResource("PageName_Settings")
        Me.ctlPageTitleNavigator.ReloadVisibility = Visibility.Collapsed
        Me.ctlPageTitleNavigator.EditVisibility = Visibility.Collapsed

        Me.txtDataSavePath.Text = DataSavePath(0)
        ' The Checked handler is already wired after InitializeComponent, so when this yields True
        ' the Checked event fires here and writes "True" back to the saved setting.
        Me.chkAllowAdult.IsChecked = GetAllowAdult()
    End Sub

    'ログイン中だけログアウトできる
    Private Sub SettingsPage_Loaded(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles Me.Loaded
        ' This runs on every Loaded rather than once in the constructor, so the button follows a
        ' login or logout that happened after the page was built; an empty DRMSessionUser means
        ' there is no session.
        Me.btnLogout.IsEnabled = (DRMSessionUser <> "")
    End Sub
#End Region

#Region "Settings"
    Private Sub btnSelectFolder_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnSelectFolder.Click
        ' The lambda runs with the chosen path and updates the in-memory value, the saved setting
        ' and the text box together, so the three stay equal.
        Me.ctlSelectFolderDialog.Show(GetTextResource("Settings_SelectFolderTitle"), GetTextResource("Settings_SelectFolderMessage"),
                                      Sub(strPath As String)
                                          DataSavePath(0) = strPath
                                          SaveAppSetting("DataSavePath", strPath)
                                          Me.txtDataSavePath.Text = strPath
                                      End Sub,
                                      DataSavePath(0))
    End Sub

    Private Sub chkAllowAdult_Checked(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles chkAllowAdult.Checked
        SaveAppSetting("AllowAdult", "True")
    End Sub

    Private Sub chkAllowAdult_Unchecked(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles chkAllowAdult.Unchecked
        SaveAppSetting("AllowAdult", "False")
    End Sub

    Private Sub btnLogout_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnLogout.Click
        'セッションをクリア
        DRMSessionUser = ""
        DRMSessionVars = ""
        DRMSessionName = ""
        ' Related members belong to the session, so they are cleared along with it.
        RelateUserList.Clear()

        ' The home page is switched to its logged-out view before it is shown.
        PageObjectNavigatePage.ControlLogoutView()
        ShowNavigatePage()
    End Sub
#End Region

#Region "Navigate to HomePage"
    Private Sub ctlPageBackNavigator_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles ctlPageBackNavigator.Click
        ShowNavigatePage()
    End Sub
#End Region

End Class
