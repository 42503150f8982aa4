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

        'データフォルダ\<会員>\contents\<ID>\dash\<ストリーミングID>\<フォルダ>\stream.ismc の最初の1件を再生する
        If IO.Directory.Exists(DataSavePath(0)) Then
            For Each strManifest As String In IO.Directory.GetFiles(DataSavePath(0), "stream.ismc", IO.SearchOption.AllDirectories)
                Dim strParts() As String = strManifest.Substring(DataSavePath(0).TrimEnd("\"c).Length + 1).Split("\"c)
                If strParts.Length = 7 AndAlso strParts(1) = "contents" AndAlso Regex.IsMatch(strParts(2), "^[0-9]+$") AndAlso strParts(3) = "dash" Then
                    medMain.SmoothStreamingCache = New ISO_StorageCache
                    medMain.SmoothStreamingSource = New Uri("http://localhost/" & strParts(2) & "/dash/" & strParts(4) & "/" & strParts(5) & "/stream.ismc")
                    Return
                End If
            Next
        End If

        ctlAlertDialogBox.Show(GetTextResource("SmoothStreamingTest_NoManifest"), Nothing)
    End Sub
#End Region

#Region "Navigate to HomePage"
    Private Sub ctlPageBackNavigator_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles ctlPageBackNavigator.Click
        ShowNavigatePage()
    End Sub
#End Region

End Class
