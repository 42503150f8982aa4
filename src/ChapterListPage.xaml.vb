Imports System.ComponentModel
Imports System.IO
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media

''' <summary>
''' チャプター一覧（chapterlist-all.xml と chapterlist-contents.xml から表示する）
''' </summary>
Partial Public Class ChapterListPage
    Inherits Page

    'チャプター一覧を取得してファイルに保存するワーカー
    Private WithEvents objChapterListLoadWorker As BackgroundWorker = LoadWorker.ChapterListLoadWorker
    ''' <summary>
    ''' The item is kept so UpdateNewArrivalsCount can change its badge after construction.
    ''' </summary>
    Private objLeftMenuItem As MainClass.LeftMenuItem

#Region "Initialize"
    Public Sub New()
        InitializeComponent()

        Dim strTitle As String = GetTextResource("PageName_ChapterList")
        Me.ctlPageTitleNavigator.Title = strTitle
        Me.ctlPageTitleNavigator.EditVisibility = Visibility.Collapsed

        'Add Menu Items
        objLeftMenuItem = New MainClass.LeftMenuItem("chapterlist", strTitle, "", New SolidColorBrush(Color.FromArgb(255, 244, 103, 0)), True)
        ' The item is created with Selected True, so AddItem makes it the list's selected item.
        Me.ctlLeftMenu.AddItem("chapterlist", objLeftMenuItem)
        ' The "chapterlist" key matches the name ShowChapterList records as checked. Once this
        ' page has been shown, the badge falls to zero.
        UpdateNewArrivalsCount()

        '保存済みのファイルを表示してから取り直す（オフライン時、ワーカーは何もしない）
        SetListItems()
        ' Saved files are shown first. When the worker completes, its handler calls SetListItems
        ' again with the refreshed files.
        RunChapterListLoadWorker()
    End Sub
#End Region

#Region "Public Method"
    '左メニューの新着バッジを更新する
    Public Sub UpdateNewArrivalsCount()
        objLeftMenuItem.Notice = GetNewArrivalsText(GetNewArrivalsCount("chapterlist"))
    End Sub
#End Region

#Region "List"
    Private Sub RunChapterListLoadWorker()
        ' RunWorkerAsync throws InvalidOperationException on a running worker. A reload click
        ' during a load is therefore ignored, and the running load's completion still redraws the
        ' list.
        If Not objChapterListLoadWorker.IsBusy Then
            objChapterListLoadWorker.RunWorkerAsync()
        End If
    End Sub

    'このページから開始したので、UIスレッドで呼ばれる
    Private Sub objChapterListLoadWorker_RunWorkerCompleted(ByVal sender As Object, ByVal e As RunWorkerCompletedEventArgs) Handles objChapterListLoadWorker.RunWorkerCompleted
        SetListItems()
    End Sub

    'チャプター１件につき１行（タイトルはコンテンツ名、名前がまだ無い場合はコンテンツID。サブテキストは位置）
    Private Sub SetListItems()
        ' A new collection is bound on every call. If either file is missing, the list ends up
        ' empty rather than keeping old rows.
        Dim objItems As New MainClass.ContentsListBoxItems
        Dim strChapterListPath As String = GetContentsPath() & "\chapterlist-all.xml"
        Dim strContentsListPath As String = GetContentsPath() & "\chapterlist-contents.xml"

        ' Both files are required. Chapters come from one file and names are looked up from the
        ' other by ContentsID.
        If File.Exists(strChapterListPath) And File.Exists(strContentsListPath) Then
            Dim objContentsNames As New Dictionary(Of Long, String)
            For Each objContentsData As MainClass.ContentsData In ReadXmlFile(strContentsListPath, GetType(MainClass.ContentsData()))
                ' Indexer assignment instead of Add means a duplicate ContentsID keeps the last
                ' name rather than throwing.
                objContentsNames(objContentsData.ContentsID) = objContentsData.ContentsName
            Next

            For Each objChapterData As MainClass.ChapterData In ReadXmlFile(strChapterListPath, GetType(MainClass.ChapterData()))
                ' Without a known name the numeric ID becomes the title. The position uses only
                ' the hours component, so 3725000 ms shows "1:02:05", while 25 hours (1.01:00:00)
                ' shows "1:00:00".
                objItems.Add(New MainClass.ContentsListBoxItem(objChapterData.ContentsID, objChapterData.SiteKB,
                                                               If(objContentsNames.ContainsKey(objChapterData.ContentsID), objContentsNames(objChapterData.ContentsID), objChapterData.ContentsID.ToString()),
                                                               TimeSpan.FromMilliseconds(objChapterData.PositionMilliSec).ToString("h\:mm\:ss")))
            Next
        End If

        Me.lsbContentsList.ItemsSource = objItems
    End Sub

    Private Sub ctlPageTitleNavigator_ReloadClick(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles ctlPageTitleNavigator.ReloadClick
        ' Reload only restarts the worker. The list is redrawn when RunWorkerCompleted fires.
        RunChapterListLoadWorker()
    End Sub
#End Region

#Region "Navigate to HomePage"
    Private Sub ctlPageBackNavigator_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles ctlPageBackNavigator.Click
        ' Shows the single NavigatePage instance that MainPage created.
        ShowNavigatePage()
    End Sub
#End Region

End Class
