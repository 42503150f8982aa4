Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media

''' <summary>
''' レコード一覧（RecordListSource から表示する）
''' </summary>
Partial Public Class RecordListPage
    Inherits Page

    'RecordListSource を作り直すワーカー（ログイン時はホーム画面のワーカースレッドから開始される）
    Private WithEvents objRecordListLoadWorker As BackgroundWorker = LoadWorker.RecordListLoadWorker
    ''' <summary>
    ''' Menu entry built in the constructor and kept so UpdateNewArrivalsCount can change its badge
    ''' later; it is Nothing until the constructor has built it.
    ''' </summary>
    Private objLeftMenuItem As MainClass.LeftMenuItem

#Region "Initialize"
    Public Sub New()
        InitializeComponent()

        Dim strTitle As String = GetTextResource("PageName_RecordList")
        Me.ctlPageTitleNavigator.Title = strTitle
        Me.ctlPageTitleNavigator.EditVisibility = Visibility.Collapsed

        'Add Menu Items
        objLeftMenuItem = New MainClass.LeftMenuItem("recordlist", strTitle, "", New SolidColorBrush(Color.FromArgb(255, 244, 103, 0)), True)
        Me.ctlLeftMenu.AddItem("recordlist", objLeftMenuItem)
        ' Must come after objLeftMenuItem is created above, because the update writes to that
        ' object's Notice.
        UpdateNewArrivalsCount()

        ' Shows whatever RecordListSource holds now; if the worker is still running, its
        ' completion handler rebuilds the list.
        SetListItems()
    End Sub
#End Region

#Region "Public Method"
    '左メニューの新着バッジを更新する
    Public Sub UpdateNewArrivalsCount()
        objLeftMenuItem.Notice = GetNewArrivalsText(GetNewArrivalsCount("recordlist"))
    End Sub
#End Region

#Region "List"
    '読込が終わったら表示し直す（どのスレッドから開始されてもUIスレッドで行う）
    Private Sub objRecordListLoadWorker_RunWorkerCompleted(ByVal sender As Object, ByVal e As RunWorkerCompletedEventArgs) Handles objRecordListLoadWorker.RunWorkerCompleted
        ' BeginInvoke only queues the rebuild, so the worker's thread does not wait for the UI to
        ' redraw.
        Me.Dispatcher.BeginInvoke(Sub() SetListItems())
    End Sub

    ''' <summary>
    ''' レコード１件につき１行（タイトルはコンテンツ名、サブテキストは開始～終了位置）。
    ''' ワーカーは RecordListSource を差し替えてからコンテンツを登録するので、まだ無い名前はコンテンツIDで表示する。
    ''' </summary>
    Private Sub SetListItems()
        Dim objItems As New MainClass.ContentsListBoxItems

        ' The loop over RecordListSource and the ContainsKey-then-index lookup in ContentsList
        ' both run under ContentsListLock, so the check and the read see the same dictionary as
        ' long as writers take this lock too.
        SyncLock ContentsListLock
            For Each objRecordData As MainClass.RecordData In LoadWorker.RecordListSource
                ' Subtext example: start 5000 ms and end 3723000 ms give "0:00:05 - 1:02:03"; the
                ' h specifier is only the hours component, so 90000000 ms (25 hours) shows as
                ' "1:00:00".
                objItems.Add(New MainClass.ContentsListBoxItem(objRecordData.ContentsID, objRecordData.SiteKB,
                                                               If(ContentsList.ContainsKey(objRecordData.ContentsID), ContentsList(objRecordData.ContentsID).ContentsName, objRecordData.ContentsID.ToString()),
                                                               TimeSpan.FromMilliseconds(objRecordData.RecordStartMilliSec).ToString("h\:mm\:ss") & " - " &
                                                               TimeSpan.FromMilliseconds(objRecordData.RecordEndMilliSec).ToString("h\:mm\:ss")))
            Next
        End SyncLock

        Me.lsbContentsList.ItemsSource = objItems
    End Sub

    Private Sub ctlPageTitleNavigator_ReloadClick(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles ctlPageTitleNavigator.ReloadClick
        ' RunWorkerAsync throws while the worker is busy, so a click during a load is ignored and
        ' that load's completion redraws the list.
        If Not objRecordListLoadWorker.IsBusy Then
            objRecordListLoadWorker.RunWorkerAsync()
        End If
    End Sub
#End Region

#Region "Navigate to HomePage"
    Private Sub ctlPageBackNavigator_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles ctlPageBackNavigator.Click
        ShowNavigatePage()
    End Sub
#End Region

End Class
