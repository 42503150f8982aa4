' On login, this page's code-behind switches the navigation panel to the signed-in state and runs
' a BackgroundWorker. That worker starts the LoadWorker sync and load workers, then polls five of
' them until they finish, and its completion handler hides the loading box and reports timing.
' UpdateNewArrivalsCount folds the entries of LoadWorker.NewArrivalsInfoSource into per-page
' totals, which become badge text on four tile buttons. Logout clears that source and recomputes
' the badges. The click handlers open lists, a local video file, help or settings, or set the
' shared OfflineModeFlag.
Imports System.ComponentModel
Imports System.Text.RegularExpressions
Imports System.Windows.Controls
Imports System.Windows.Navigation
Imports System.Net.NetworkInformation

Partial Public Class NavigatePage
    Inherits Page

    ''' <summary>
    ''' RunWorkerAsync raises InvalidOperationException while the worker is still busy, so
    ''' ControlLoginView must not run again before RunWorkerCompleted fires.
    ''' </summary>
    Public WithEvents BackgroundLoadWorker As New BackgroundWorker
    ''' <summary>
    ''' Written in DoWork on the worker thread and read in RunWorkerCompleted to get the elapsed
    ''' load time.
    ''' </summary>
    Private BackgroundLoadWorkerStartMilliSec As Double

    Public Sub New()
        InitializeComponent()

        '配信元URLが存在する場合はリンク先として設定する
        If SiteURL <> "" Then
            hlbSiteLink.NavigateUri = New Uri(SiteURL)
        End If

    End Sub

    ''' <summary>
    ''' Only opens the login dialog held by the main page; this page's controls are not changed
    ''' here.
    ''' </summary>
    Private Sub btnLogin_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnLogin.Click
        PageObjectMainPage.ctlLoginDialog.Show()

    End Sub

    '大体のセッションに関わる変数をセットした後にログインビューへ更新する
    Public Sub ControlLoginView()

        ' Clears the product list and drops the chapter and record lists, so lists from an earlier
        ' session are not reused.
        PageObjectProductList.Clear()
        PageObjectChapterList = Nothing
        PageObjectRecordList = Nothing

        'ログインコントロールの更新
        txbSessionName.Text = DRMSessionName
        txbSessionName.Visibility = Windows.Visibility.Visible
        ' As in the constructor, the link is set only when SiteURL is set. New Uri throws on an
        ' empty or relative string.
        If SiteURL <> "" Then
            ' Appending main/ relies on SiteURL ending with a slash; otherwise main/ is joined
            ' straight onto its last path segment.
            hlbSiteLink.NavigateUri = New Uri(SiteURL & "main/")
        End If
        btnLogin.Visibility = Windows.Visibility.Collapsed

        '商品リストの更新を開始
        ctlLoadingBox.Show(GetTextResource("General_UpdatingData"))
        ' The loading box shown above stays up until BackgroundLoadWorker_RunWorkerCompleted hides
        ' it.
        BackgroundLoadWorker.RunWorkerAsync()

    End Sub

    'ログアウト時に表示を元に戻す
    Public Sub ControlLogoutView()

        PageObjectProductList.Clear()
        PageObjectChapterList = Nothing
        PageObjectRecordList = Nothing

        'ログインコントロールの更新
        txbSessionName.Text = ""
        txbSessionName.Visibility = Windows.Visibility.Collapsed
        ' New Uri throws if SiteURL is empty, so the link is set only when it is set.
        If SiteURL <> "" Then
            hlbSiteLink.NavigateUri = New Uri(SiteURL)
        End If

        'ログアウト時に新着情報は取得しないのでクリア
        LoadWorker.NewArrivalsInfoSource.Clear()
        ' Recomputed from the now-empty source, so every badge is cleared except the information
        ' page one while IsUpdateEndedVersionFlag is set.
        UpdateNewArrivalsCount()
        btnLogin.Visibility = Windows.Visibility.Visible

    End Sub

    '新着情報件数を取得して、表示を更新する
    Public Sub UpdateNewArrivalsCount()
        Dim NewArrivalsCount As Long
        Dim NewArrivalsCountBuffer As New Dictionary(Of String, Long)
        Dim NewArrivalsInfoSourceBuffer As MainClass.NewArrivalsInfo
        Dim Key As String
        Dim PageName As String

        '新着情報の件数を取得して集計
        For Each Key In LoadWorker.NewArrivalsInfoSource.Keys
            NewArrivalsInfoSourceBuffer = LoadWorker.NewArrivalsInfoSource(Key)
            ' The count comes from GetNewArrivalsCount using the entry's page name; the dictionary
            ' key itself is used only to find the entry.
            NewArrivalsCount = GetNewArrivalsCount(NewArrivalsInfoSourceBuffer.PageName)
            ' Any page name starting with "productlist" is folded into one bucket, so
            ' "productlist_a" with 2 and "productlist_b" with 3 give a product list badge of 5.
            PageName = IIf(Regex.IsMatch(NewArrivalsInfoSourceBuffer.PageName, "^productlist"), "productlist", NewArrivalsInfoSourceBuffer.PageName)
            If Not NewArrivalsCountBuffer.ContainsKey(PageName) Then
                ' The Dictionary indexer throws KeyNotFoundException on a missing key when read,
                ' so the total starts at 0 before the += below.
                NewArrivalsCountBuffer(PageName) = 0
            End If
            NewArrivalsCountBuffer(PageName) += NewArrivalsCount
        Next

        'バージョンアップ通知でインフォメーションページの件数に1を加算
        If IsUpdateEndedVersionFlag Then
            ' This adds 1 to any count already summed for "informationpage".
            If Not NewArrivalsCountBuffer.ContainsKey("informationpage") Then
                NewArrivalsCountBuffer("informationpage") = 0
            End If
            ' For example, information page entries summing to 2, plus this flag, give 3.
            NewArrivalsCountBuffer("informationpage") += 1
        End If

        'ボタンのバッジ表示をリセット
        tnbProductList.NoticeText = ""
        ' All four badges are emptied first, so a page with no bucket ends with no badge rather
        ' than a stale count.
        tnbChapterList.NoticeText = ""
        tnbRecordList.NoticeText = ""
        tnbInformationPage.NoticeText = ""

        'ボタンのバッジ表示を更新
        If NewArrivalsCountBuffer.ContainsKey("productlist") Then
            ' Only these four page names reach a badge; totals under any other name are computed
            ' but not shown.
            tnbProductList.NoticeText = GetNewArrivalsText(NewArrivalsCountBuffer("productlist"))
        End If
        If NewArrivalsCountBuffer.ContainsKey("chapterlist") Then
            tnbChapterList.NoticeText = GetNewArrivalsText(NewArrivalsCountBuffer("chapterlist"))
        End If
        If NewArrivalsCountBuffer.ContainsKey("recordlist") Then
            tnbRecordList.NoticeText = GetNewArrivalsText(NewArrivalsCountBuffer("recordlist"))
        End If
        If NewArrivalsCountBuffer.ContainsKey("informationpage") Then
            tnbInformationPage.NoticeText = GetNewArrivalsText(NewArrivalsCountBuffer("informationpage"))
        End If

    End Sub

    ''' <summary>
    ''' This runs off the UI thread and returns only after WaitBackgroundLoader does, so
    ''' RunWorkerCompleted marks the point where the polled workers are done.
    ''' </summary>
    Private Sub BackgroundLoadWorker_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundLoadWorker.DoWork

        'パフォーマンス計測用タイムスタンプを出力
        BackgroundLoadWorkerStartMilliSec = TimeSpan.FromTicks(DateTime.Now.Ticks).TotalMilliseconds

        'バックグラウンドタスクを開始
        LoadWorker.ResumeListSyncWorker.RunWorkerAsync()
        ' Any of these calls throws if that worker is already busy; the exception ends DoWork and
        ' reaches RunWorkerCompleted as e.Error.
        LoadWorker.DownloadListLoadWorker.RunWorkerAsync()
        LoadWorker.ChapterListSyncWorker.RunWorkerAsync()
        LoadWorker.RecordListSyncWorker.RunWorkerAsync()
        LoadWorker.FavoriteListSyncWorker.RunWorkerAsync()
        LoadWorker.RecordListLoadWorker.RunWorkerAsync()
        LoadWorker.MonthlyInfoLoadWorker.RunWorkerAsync()
        LoadWorker.NewArrivalsInfoLoadWorker.RunWorkerAsync()
        LoadWorker.ValidKeiyakuLoadWorker.RunWorkerAsync()

        'タスクの終了を待機
        WaitBackgroundLoader()

    End Sub

    ''' <summary>
    ''' Checks only five of the nine workers started in DoWork; record list load, monthly info, new
    ''' arrivals and valid keiyaku may still be running when the loading box hides.
    ''' </summary>
    Private Sub WaitBackgroundLoader()
        Dim IsBusy As Boolean = False

        If LoadWorker.ResumeListSyncWorker.IsBusy Then : IsBusy = True : End If
        If LoadWorker.DownloadListLoadWorker.IsBusy Then : IsBusy = True : End If
        If LoadWorker.ChapterListSyncWorker.IsBusy Then : IsBusy = True : End If
        If LoadWorker.RecordListSyncWorker.IsBusy Then : IsBusy = True : End If
        If LoadWorker.FavoriteListSyncWorker.IsBusy Then : IsBusy = True : End If
        If IsBusy = False Then
            Return
        End If
        ' Each 100 ms poll recurses once more, so a 30 second wait stacks about 300 frames.
        System.Threading.Thread.Sleep(100)

        '再帰処理を実行して終了を待つ
        WaitBackgroundLoader()

    End Sub

    '商品リスト読込完了時に呼ばれる
    Private Sub BackgroundLoadWorker_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundLoadWorker.RunWorkerCompleted

        'パフォーマンス計測用タイムスタンプを出力
        Dim BackgroundLoadWorkerCompleteMilliSec As Double = TimeSpan.FromTicks(DateTime.Now.Ticks).TotalMilliseconds
        ' For example, a start of 1000.2 ms and an end of 3500.9 ms give 2500.7, which rounds to
        ' 2501.
        Dim ProcessMilliSec As Double = Math.Round(BackgroundLoadWorkerCompleteMilliSec - BackgroundLoadWorkerStartMilliSec)

        'アナリティックス送信（読込に失敗した場合は送らず、エラーを表示する）
        If e.Error Is Nothing Then
            GoogleAnalyticsSendTiming("データ通信", "起動時のLoading画面", ProcessMilliSec, "")
        Else
            ' e.Error holds any exception thrown in DoWork, such as one from starting a worker
            ' that is still busy.
            Windows.MessageBox.Show(e.Error.Message)
        End If

        '更新完了
        ctlLoadingBox.Hide()

    End Sub


    Private Sub tnbProductList_Click(sender As Object, e As System.Windows.RoutedEventArgs) Handles tnbProductList.Click
        ' Or does not short-circuit, so the network check always runs; either offline condition
        ' selects "download", otherwise "ppv".
        Dim PlayFileType As String = IIf(OfflineModeFlag = True Or NetworkInterface.GetIsNetworkAvailable = False, "download", "ppv")
        ShowProductList(PlayFileType)

    End Sub

    Private Sub tnbOpenFile_Click(sender As Object, e As System.Windows.RoutedEventArgs) Handles tnbOpenFile.Click

        ' Files from the dialog are passed to Play, and the player control is shown only after a
        ' file is chosen.
        Dim dlgOpen As New OpenFileDialog()

        '[ファイルの種類]ボックスに表示されている選択肢を設定する
        dlgOpen.Filter = GetTextResource("OpenFileForm_VideoFiles") & " (*.wmv, *.mp4)|*.wmv;*.mp4|" & GetTextResource("OpenFileForm_AllFiles") & " (*.*)|*.*"
        '[ファイルの種類]ボックスの最初に表示する選択肢を設定する
        dlgOpen.FilterIndex = 1
        '複数の選択を許可する場合は true を設定する
        dlgOpen.Multiselect = False

        'ダイアログボックスを表示する
        If dlgOpen.ShowDialog() = False Then : Exit Sub : End If

        '動画再生
        PageObjectMediaPlayer.Play(dlgOpen.Files)
        MediaPlayerControl.Visibility = Windows.Visibility.Visible

    End Sub

    Private Sub tnbChapterList_Click(sender As Object, e As System.Windows.RoutedEventArgs) Handles tnbChapterList.Click
        ShowChapterList()

    End Sub

    Private Sub tnbRecordList_Click(sender As Object, e As System.Windows.RoutedEventArgs) Handles tnbRecordList.Click
        ShowRecordList()

    End Sub

    Private Sub tnbInformationPage_Click(sender As Object, e As System.Windows.RoutedEventArgs) Handles tnbInformationPage.Click
        ShowInformationPage()

    End Sub


    Private Sub tnbHelpPage_Click(sender As Object, e As System.Windows.RoutedEventArgs) Handles tnbHelpPage.Click
        ShowHelpPage()

    End Sub

    Private Sub tnbSettings_Click(sender As Object, e As System.Windows.RoutedEventArgs) Handles tnbSettings.Click
        ShowSettingsPage()

    End Sub

    Private Sub chkOfflineMode_Checked(sender As Object, e As System.Windows.RoutedEventArgs) Handles chkOfflineMode.Checked
        ' ShowProductList reads this flag through tnbProductList_Click to choose between
        ' "download" and "ppv".
        OfflineModeFlag = True

    End Sub

    Private Sub chkOfflineMode_Unchecked(sender As Object, e As System.Windows.RoutedEventArgs) Handles chkOfflineMode.Unchecked
        OfflineModeFlag = False

    End Sub

    Protected Sub OnNavigatedTo(ByVal e As System.Windows.Navigation.NavigationEventArgs)

    End Sub

    Private Sub btnDebug_Click(sender As Object, e As System.Windows.RoutedEventArgs) Handles btnDebug.Click
        ' Replaces the main content with a SmoothStreamingTestPage.
        MainContentControl.Content = New SmoothStreamingTestPage

    End Sub

End Class
