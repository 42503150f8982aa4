Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media

''' <summary>
''' 商品一覧（"ppv"：購入済み商品をサーバーから取得、"download"：ダウンロード済み商品）
''' </summary>
Partial Public Class ProductListPage
    Inherits Page

    ''' <summary>
    ''' The type is "ppv" or "download". Any other value gets the download title but an empty list,
    ''' because LoadList matches neither case.
    ''' </summary>
    Private strPlayFileType As String
    '新着バッジ用のページ名
    Private strPageName As String
    Private objLeftMenuItem As MainClass.LeftMenuItem

#Region "Initialize"
    Public Sub New(strPlayFileType As String)
        InitializeComponent()

        Me.strPlayFileType = strPlayFileType
        ' "ppv" gives "productlistppv", the same name ShowProductList records when the page is
        ' shown.
        Me.strPageName = "productlist" & strPlayFileType

        Dim strTitle As String = GetTextResource(If(strPlayFileType = "ppv", "PageName_ProductListPPV", "PageName_ProductListDownload"))
        Me.ctlPageTitleNavigator.Title = strTitle
        Me.ctlPageTitleNavigator.EditVisibility = Visibility.Collapsed

        'Add Menu Items
        objLeftMenuItem = New MainClass.LeftMenuItem(strPageName, strTitle, "", New SolidColorBrush(Color.FromArgb(255, 244, 103, 0)), True)
        ' The item is created as selected, so it becomes the highlighted entry in this page's left
        ' menu.
        Me.ctlLeftMenu.AddItem(strPageName, objLeftMenuItem)
        UpdateNewArrivalsCount()

        ' The list is loaded at construction. A "ppv" page created before login stays empty until
        ' Reload is clicked after logging in.
        LoadList()
    End Sub
#End Region

#Region "Public Method"
    '左メニューの新着バッジを更新する
    Public Sub UpdateNewArrivalsCount()
        objLeftMenuItem.Notice = GetNewArrivalsText(GetNewArrivalsCount(strPageName))
    End Sub
#End Region

#Region "List"
    Private Sub LoadList()
        Dim objItems As New MainClass.ContentsListBoxItems
        ' A fresh collection is bound on every load. An early return, an NG status or a failed
        ' request therefore leaves the list empty instead of showing old rows.
        Me.lsbContentsList.ItemsSource = objItems

        Select Case strPlayFileType
            Case "ppv"
                '未ログイン時は取得しない
                If DRMSessionUser = "" Then Return

                Dim objRequest As New MainClass.MoviePlayerGetProductListRequest
                With objRequest
                    ' Offset 0 with Limit 1000 asks for one block of at most 1000 entries, and no
                    ' further blocks are requested.
                    .Offset = 0
                    .Limit = 1000
                    .Sort = "ractday"
                    .Order = "desc"
                    .ListType = "pc"
                    ' DigiOnly is 1 when adult content is not allowed and 0 when it is.
                    .DigiOnly = If(GetAllowAdult(), 0, 1)
                    .DRMSessionUser = DRMSessionUser
                    .DRMSessionVars = DRMSessionVars
                End With

                Try
                    ' The call is synchronous, so the callback runs on the UI thread before the
                    ' Try ends. A WebException from the request lands in the Catch below.
                    SendHttpXmlRequest(MoviePlayerURL & "?mode=getproductlist", _
                                       objRequest, GetType(MainClass.MoviePlayerGetProductListRequest), GetType(MainClass.MoviePlayerGetProductListResponse), _
                                       "", _
                                       Sub(objResponseObject As Object)
                                           Dim objResponse As MainClass.MoviePlayerGetProductListResponse = objResponseObject
                                           ' Only "NG" is treated as failure here. Any other
                                           ' status goes on to fill the list.
                                           If objResponse.Status = "NG" Then
                                               Me.ctlAlertDialogBox.Show(objResponse.Message, Nothing)
                                               Exit Sub
                                           End If

                                           ' Contents are added first so GetContentsName can find
                                           ' names for contracts in the same response.
                                           LoadWorker.AddContentsList(objResponse.ContentsList)
                                           For Each objKeiyakuData As MainClass.KeiyakuData In objResponse.KeiyakuList
                                               ' The second line shows the product type; the third
                                               ' combines the resource label with the play limit
                                               ' date.
                                               objItems.Add(New MainClass.ContentsListBoxItem(objKeiyakuData.ContentsID, 0, GetContentsName(objKeiyakuData.ContentsID),
                                                                                              objKeiyakuData.ProductTypeName,
                                                                                              GetTextResource("ProductList_PlayLimitDate") & objKeiyakuData.PlayLimitDate))
                                           Next
                                       End Sub)
                Catch ex As Net.WebException
                    '通信できない場合
                    Me.ctlAlertDialogBox.Show(GetTextResource("General_NotConnectInternet"), Nothing)
                End Try

            Case "download"
                ' This branch uses LoadWorker's already loaded download list and makes no server
                ' call.
                For Each objDownloadData As MainClass.DownloadData In LoadWorker.DownloadListSource
                    objItems.Add(New MainClass.ContentsListBoxItem(objDownloadData.ContentsID, 0, GetContentsName(objDownloadData.ContentsID),
                                                                   GetTextResource("ProductList_Quality") & objDownloadData.Quality,
                                                                   GetTextResource("ProductList_DownloadDate") & objDownloadData.DownloadDate))
                Next
        End Select
    End Sub

    'コンテンツ名（コンテンツリストに無い場合はコンテンツID）
    Private Function GetContentsName(lngContentsID As Long) As String
        ' The lock is held only for the lookup. Returning inside SyncLock still releases it.
        SyncLock ContentsListLock
            If ContentsList.ContainsKey(lngContentsID) Then
                Return ContentsList(lngContentsID).ContentsName
            End If
        End SyncLock
        ' An unknown ID shows as its number, so 12345 gives "12345".
        Return lngContentsID.ToString()
    End Function

    Private Sub ctlPageTitleNavigator_ReloadClick(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles ctlPageTitleNavigator.ReloadClick
        ' Reload rebuilds the list from scratch and, for "ppv", requests the server again.
        LoadList()
    End Sub
#End Region

#Region "Navigate to HomePage"
    Private Sub ctlPageBackNavigator_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles ctlPageBackNavigator.Click
        ' Shows the single NavigatePage instance created by MainPage.
        ShowNavigatePage()
    End Sub
#End Region

End Class
