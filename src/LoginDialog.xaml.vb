Imports System.Windows
Imports System.Windows.Controls

''' <summary>
''' ログインダイアログ。ID とパスワードでセッションを取得し、ホーム画面をログイン表示にする。
''' </summary>
Partial Public Class LoginDialog
    Inherits UserControl

    Public Sub New()
        InitializeComponent()

        ' Every caption comes from the text resources, so the dialog follows the resource culture.
        Me.txbLoginTitle.Text = GetTextResource("Login_Title")
        Me.txbLoginID.Text = GetTextResource("Login_ID")
        Me.txbPassword.Text = GetTextResource("Login_Password")
        Me.btnAgreement.Content = GetTextResource("Help_Terms")
        Me.btnOK.Content = GetTextResource("General_OK")
        Me.btnCancel.Content = GetTextResource("General_Cancel")
    End Sub

    Public Sub Show()
        ' Fields and message are cleared on each Show, so nothing from the last attempt remains.
        Me.txtLoginID.Text = ""
        Me.pwdPassword.Password = ""
        Me.txbMessage.Text = ""
        Me.Visibility = Visibility.Visible
        ' Focus is called after Visible, because WPF will not focus a collapsed element.
        Me.txtLoginID.Focus()
    End Sub

    Public Sub Hide()
        Me.Visibility = Visibility.Collapsed
    End Sub

#Region "Event Handler"
    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As RoutedEventArgs) Handles btnOK.Click
        Dim objRequest As New MainClass.MoviePlayerGetDRMSessionRequest
        With objRequest
            .Username = Me.txtLoginID.Text
            .Password = Me.pwdPassword.Password
        End With

        Try
            ' The call is synchronous on the UI thread: the callback runs before
            ' SendHttpXmlRequest returns, and it may touch the controls directly. The empty string
            ' makes the request object itself be serialized.
            SendHttpXmlRequest(MoviePlayerURL & "?mode=getdrmsession", _
                               objRequest, GetType(MainClass.MoviePlayerGetDRMSessionRequest), GetType(MainClass.MoviePlayerGetDRMSessionResponse), _
                               "", _
                               Sub(objResponseObject As Object)
                                   Dim objResponse As MainClass.MoviePlayerGetDRMSessionResponse = objResponseObject

                                   'ログイン失敗はサーバーのメッセージを表示
                                   If objResponse.Status <> "OK" Then
                                       ' Any status other than exactly "OK" shows the server text
                                       ' and leaves the session globals unchanged.
                                       Me.txbMessage.Text = objResponse.Message
                                       Exit Sub
                                   End If

                                   'セッション情報の保存
                                   DRMSessionUser = objResponse.DRMSessionUser
                                   ' These globals feed GetContentsPath and later requests, so
                                   ' they are set before the home view switches.
                                   DRMSessionVars = objResponse.DRMSessionVers
                                   DRMSessionName = objResponse.DRMSessionName
                                   ' This is the list GetContentsMemberIDList searches after the
                                   ' logged-in user.
                                   RelateUserList = objResponse.RelateUserList.ToList

                                   Me.Hide()
                                   ' The dialog is hidden first; then the home page redraws for
                                   ' the logged-in state.
                                   PageObjectNavigatePage.ControlLoginView()
                               End Sub)
        Catch ex As Net.WebException
            '通信できない場合
            Me.txbMessage.Text = GetTextResource("General_NotConnectInternet")
        End Try
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As RoutedEventArgs) Handles btnCancel.Click
        Me.Hide()
    End Sub

    '利用規約ページを開く
    Private Sub btnAgreement_Click(ByVal sender As Object, ByVal e As RoutedEventArgs) Handles btnAgreement.Click
        ' The dialog is hidden first so it does not stay over the terms page.
        Me.Hide()
        ShowAgreementPage()
    End Sub
#End Region

End Class
