Imports System.Text.RegularExpressions
Imports System.Windows.Controls

''' <summary>
''' デバッグ用：ダウンロード済みのマニフェストを ISO_StorageCache 経由で再生する
''' </summary>
Partial Public Class SmoothStreamingTestPage
    Inherits Page

#Region "Initialize"
    Public Sub New()
        InitializeComponent()

        'ISO_StorageCache が探すフォルダ（ログイン会員と関連会員）の contents\<ID>\dash\<ストリーミングID>\<フォルダ>\stream.ismc の最初の1件を再生する
        For Each strMemberID As String In GetContentsMemberIDList()
            Dim strContentsFolder As String = DataSavePath(0) & "\" & strMemberID & "\contents"
            ' Members without a contents folder are skipped, since GetFiles would throw on a
            ' missing directory.
            If Not IO.Directory.Exists(strContentsFolder) Then Continue For
            For Each strManifest As String In IO.Directory.GetFiles(strContentsFolder, "stream.ismc", IO.SearchOption.AllDirectories)
                ' Example: the relative path 123\dash\456\v1\stream.ismc splits into "123",
                ' "dash", "456", "v1" and "stream.ismc", the five parts the check below needs.
                Dim strParts() As String = strManifest.Substring(strContentsFolder.Length + 1).Split("\"c)
                If strParts.Length = 5 AndAlso Regex.IsMatch(strParts(0), "^[0-9]+$") AndAlso strParts(1) = "dash" Then
                    medMain.SmoothStreamingCache = New ISO_StorageCache
                    medMain.SmoothStreamingSource = New Uri("http://localhost/" & strParts(0) & "/dash/" & strParts(2) & "/" & strParts(3) & "/stream.ismc")
                    ' Only the first match is played, and returning here also skips the alert
                    ' below, which is reached only when no member folder held a matching manifest.
                    Return
                End If
            Next
        Next

        ctlAlertDialogBox.Show(GetTextResource("SmoothStreamingTest_NoManifest"), Nothing)
    End Sub
#End Region

#Region "Media"
    'キャッシュがマニフェストを返せなかった場合
    Private Sub medMain_MediaFailed(ByVal sender As Object, ByVal e As EventArgs) Handles medMain.MediaFailed
        ctlAlertDialogBox.Show(GetTextResource("SmoothStreamingTest_NoManifest"), Nothing)
    End Sub
#End Region

#Region "Navigate to HomePage"
    Private Sub ctlPageBackNavigator_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles ctlPageBackNavigator.Click
        ShowNavigatePage()
    End Sub
#End Region

End Class
