Imports System.Configuration
Imports System.IO
Imports System.Net
Imports System.Windows.Controls
Imports System.Windows.Media
Imports System.Windows.Media.Imaging
Imports System.Xml.Serialization

''' <summary>
''' 共通モジュール（設定・セッション・ファイル・通信・新着件数・テキストリソース・画面切替）。
''' No field here has a WPF type: the page objects live in PageObjects, so this module also loads
''' where WPF is missing (the tests under Mono).
''' </summary>
Module MainModule

#Region "設定"
    '配信元サイト、プレーヤーAPI、ヘルプ・利用規約・お知らせページ、アナリティクスのURL（App.config）
    Public SiteURL As String = GetAppSetting("SiteURL")
    ''' <summary>
    ''' GetAppSetting turns a missing key into "", so these fields are never Nothing. They are read
    ''' once at module start, and SaveAppSetting does not refresh them.
    ''' </summary>
    Public MoviePlayerURL As String = GetAppSetting("MoviePlayerURL")
    Public HelpPageURL As String = GetAppSetting("HelpPageURL")
    Public AgreementPageURL As String = GetAppSetting("AgreementPageURL")
    Public InfomationPageURL As String = GetAppSetting("InfomationPageURL")
    Public AnalyticsURL As String = GetAppSetting("AnalyticsURL")

    'オフラインモード
    Public OfflineModeFlag As Boolean = False

    'バージョンアップ終了通知（更新確認は Silverlight のホストが行っていたため常に False）
    Public IsUpdateEndedVersionFlag As Boolean = False

    ''' <summary>
    ''' データ保存先（0番目にユーザーデータを保存する）。未設定の場合はローカルアプリケーションデータ配下
    ''' </summary>
    Public DataSavePath() As String = {If(GetAppSetting("DataSavePath") <> "", GetAppSetting("DataSavePath"), Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) & "\LorvaRio")}

    ''' <summary>
    ''' The If operator coalesces a missing key, which AppSettings returns as Nothing, to "".
    ''' </summary>
    Private Function GetAppSetting(strKey As String) As String
        Return If(ConfigurationManager.AppSettings(strKey), "")
    End Function

    ''' <summary>
    ''' 設定ページで変更した値を App.config（実行ファイルの .config）に保存する
    ''' </summary>
    Public Sub SaveAppSetting(strKey As String, strValue As String)
        ' Remove before Add leaves the key with only the new value. Saving with Modified writes
        ' only the changed entries.
        Dim objConfig As Configuration = ConfigurationManager.OpenExeConfiguration(ConfigurationUserLevel.None)
        objConfig.AppSettings.Settings.Remove(strKey)
        objConfig.AppSettings.Settings.Add(strKey, strValue)
        objConfig.Save(ConfigurationSaveMode.Modified)
        ' Without the refresh, the cached appSettings would keep returning the old value to
        ' GetAppSetting and GetAllowAdult.
        ConfigurationManager.RefreshSection("appSettings")
    End Sub

    'アダルトコンテンツを表示するか
    Public Function GetAllowAdult() As Boolean
        ' A missing key reads as "" and therefore gives False.
        Return GetAppSetting("AllowAdult") = "True"
    End Function
#End Region

#Region "セッション"
    ''' <summary>
    ''' These stay "" until LoginDialog succeeds. Until then, GetContentsPath points at
    ''' DataSavePath(0) itself, and analytics hits carry an empty cid.
    ''' </summary>
    Public DRMSessionUser As String = ""
    Public DRMSessionVars As String = ""
    Public DRMSessionName As String = ""
    Public RelateUserList As New List(Of MainClass.RelateUserData)
#End Region

#Region "ファイル"
    'コンテンツリスト（コンテンツID → コンテンツデータ）
    Public ContentsList As New Dictionary(Of Long, MainClass.ContentsData)
    ''' <summary>
    ''' GetContentsName takes this lock around ContentsList reads. Code that changes ContentsList
    ''' from another thread has to take it as well.
    ''' </summary>
    Public ContentsListLock As New Object
    Public DownloadContentsListLock As New Object

    'ログインユーザーのデータフォルダ
    Public Function GetContentsPath() As String
        Return DataSavePath(0) & "\" & DRMSessionUser
    End Function

    ''' <summary>
    ''' contents\&lt;ID&gt; を持つユーザー（ログインユーザーまたは関連ユーザー）のデータフォルダ。無ければログインユーザーのもの
    ''' </summary>
    Public Function GetContentsPath(lngContentsID As Long) As String
        For Each strMemberID As String In GetContentsMemberIDList()
            If Directory.Exists(DataSavePath(0) & "\" & strMemberID & "\contents\" & lngContentsID) Then
                Return DataSavePath(0) & "\" & strMemberID
            End If
        Next
        ' When no member has the content, the logged-in user's folder is used, so new files for
        ' that ID go there.
        Return GetContentsPath()
    End Function

    'コンテンツを探す会員（ログインユーザー、関連ユーザーの順）
    Public Function GetContentsMemberIDList() As List(Of String)
        ' The logged-in user always comes first, so their copy takes precedence over a related
        ' user's.
        Dim lstMemberID As New List(Of String) From {DRMSessionUser}
        For Each objRelateUser As MainClass.RelateUserData In RelateUserList
            lstMemberID.Add(objRelateUser.MemberID)
        Next
        Return lstMemberID
    End Function

    Public Function ReadXmlFile(strFilePath As String, objType As Type) As Object
        ' FileMode.Open throws when the file is missing, which is why callers test File.Exists
        ' first. FileShare.Read allows concurrent readers but fails while a writer holds the file.
        Using objStream As New FileStream(strFilePath, FileMode.Open, FileAccess.Read, FileShare.Read)
            Return New XmlSerializer(objType).Deserialize(objStream)
        End Using
    End Function

    Public Sub WriteXmlFile(strFilePath As String, objFileMode As FileMode, objData As Object, objType As Type)
        '保存先フォルダが無ければ作る（初回ログイン時はユーザーフォルダが無い）
        Directory.CreateDirectory(strFilePath.Substring(0, strFilePath.LastIndexOfAny({"\"c, "/"c})))
        ' Callers pass FileMode.Create, which truncates the file before the new XML is written.
        Using objStream As New FileStream(strFilePath, objFileMode, FileAccess.Write)
            Dim objSerializer As New XmlSerializer(objType)
            objSerializer.Serialize(objStream, objData)
        End Using
    End Sub

    ''' <summary>
    ''' contents\&lt;ID&gt;\downloadfile.xml（ダウンロード情報）。無い場合は Nothing、blnCreateNew が True なら新規のアイテム
    ''' </summary>
    Public Function GetDownloadFileXml(lngContentsID As Long, Optional blnCreateNew As Boolean = False) As MainClass.DownloadQueueItem
        ' The folder comes from GetContentsPath(ID), so a related user's download is found in that
        ' user's folder.
        Dim strFilePath As String = GetContentsPath(lngContentsID) & "\contents\" & lngContentsID & "\downloadfile.xml"
        If File.Exists(strFilePath) Then
            Return ReadXmlFile(strFilePath, GetType(MainClass.DownloadQueueItem))
        End If
        ' The created item is not written to disk, and only its ContentsID is set.
        Return If(blnCreateNew, New MainClass.DownloadQueueItem With {.ContentsID = lngContentsID}, Nothing)
    End Function

    ''' <summary>
    ''' contents\&lt;ID&gt;\keiyakudata.xml（ダウンロード時の契約情報）。無い場合は Nothing
    ''' </summary>
    Public Function GetKeiyakuDataXml(lngContentsID As Long) As MainClass.DownloadKeiyakuData
        Dim strFilePath As String = GetContentsPath(lngContentsID) & "\contents\" & lngContentsID & "\keiyakudata.xml"
        If File.Exists(strFilePath) Then
            Return ReadXmlFile(strFilePath, GetType(MainClass.DownloadKeiyakuData))
        End If
        Return Nothing
    End Function

    '配列を逆順にしたコピーを返す
    Public Function GetReverseArray(Of T)(objArray() As T) As T()
        ' Clone is shallow: the copy holds the same element references, and the caller's array
        ' keeps its order.
        Dim objReverse() As T = CType(objArray.Clone(), T())
        Array.Reverse(objReverse)
        Return objReverse
    End Function
#End Region

#Region "通信"
    ''' <summary>
    ''' リクエストを XML で POST し、レスポンスを読み込んで呼び出し元のスレッドでコールバックする。
    ''' strRequestXml が空でなければ、objRequest の代わりにその XML をそのまま送る。
    ''' </summary>
    Public Sub SendHttpXmlRequest(strURL As String, objRequest As Object, objRequestType As Type, objResponseType As Type, strRequestXml As String, objCallBack As Action(Of Object))
        ' The request blocks the calling thread. Exceptions such as WebException, including HTTP
        ' error statuses from GetResponse, reach the caller without the callback running.
        objCallBack(PostXmlRequest(strURL, objRequest, objRequestType, objResponseType, strRequestXml))
    End Sub

    '応答を待たずに送信する（コールバックはスレッドプールで実行される）
    Public Sub SendHttpXmlRequestAsync(strURL As String, objRequest As Object, objRequestType As Type, objResponseType As Type, strRequestXml As String, objCallBack As Action(Of Object))
        ' The task is discarded, so a failed request is not reported and the callback is simply
        ' not called.
        Threading.Tasks.Task.Run(Sub() SendHttpXmlRequest(strURL, objRequest, objRequestType, objResponseType, strRequestXml, objCallBack))
    End Sub

    Private Function PostXmlRequest(strURL As String, objRequest As Object, objRequestType As Type, objResponseType As Type, strRequestXml As String) As Object
        Dim objWebRequest As HttpWebRequest = WebRequest.Create(strURL)
        objWebRequest.Method = "POST"
        objWebRequest.ContentType = "text/xml; charset=utf-8"
        ' The request stream must be closed before GetResponse, so the Using block ends first.
        Using objRequestStream As Stream = objWebRequest.GetRequestStream()
            ' A non-empty strRequestXml takes priority, and objRequest and objRequestType are then
            ' ignored.
            If strRequestXml <> "" Then
                Dim bytRequest() As Byte = Text.Encoding.UTF8.GetBytes(strRequestXml)
                objRequestStream.Write(bytRequest, 0, bytRequest.Length)
            Else
                Dim objSerializer As New XmlSerializer(objRequestType)
                ' XmlSerializer writes to a stream as UTF-8, which matches the charset in the
                ' ContentType.
                objSerializer.Serialize(objRequestStream, objRequest)
            End If
        End Using
        Using objWebResponse As WebResponse = objWebRequest.GetResponse()
            Using objResponseStream As Stream = objWebResponse.GetResponseStream()
                ' The response body is deserialized as objResponseType, so the response class must
                ' match the server's XML.
                Return New XmlSerializer(objResponseType).Deserialize(objResponseStream)
            End Using
        End Using
    End Function

    'アナリティクス：画面表示
    Public Sub GoogleAnalyticsSendScreenView(strScreenName As String)
        ' Escaping keeps spaces and ampersands inside one field, so "Home Page" becomes
        ' "cd=Home%20Page".
        SendAnalyticsHit("t=screenview&cd=" & Uri.EscapeDataString(strScreenName))
    End Sub

    'アナリティクス：処理時間
    Public Sub GoogleAnalyticsSendTiming(strCategory As String, strVariable As String, dblMilliSec As Double, strLabel As String)
        ' For example, ("load", "list", 250, "ppv") gives
        ' "t=timing&utc=load&utv=list&utt=250&utl=ppv".
        SendAnalyticsHit("t=timing&utc=" & Uri.EscapeDataString(strCategory) & "&utv=" & Uri.EscapeDataString(strVariable) & "&utt=" & dblMilliSec & "&utl=" & Uri.EscapeDataString(strLabel))
    End Sub

    '画面を止めないよう、送信は別スレッドで行う
    Private Sub SendAnalyticsHit(strHit As String)
        Threading.Tasks.Task.Run(Sub()
                                     Using objClient As New WebClient
                                         objClient.Headers(HttpRequestHeader.ContentType) = "application/x-www-form-urlencoded"
                                         ' DRMSessionUser is read when the task runs, not when the
                                         ' hit was queued.
                                         objClient.UploadString(AnalyticsURL, strHit & "&cid=" & Uri.EscapeDataString(DRMSessionUser))
                                     End Using
                                 End Sub)
    End Sub
#End Region

#Region "新着件数"
    ''' <summary>
    ''' ページの新着数。情報が無い場合と、そのページを新着チェック日時以降に確認済みの場合は 0
    ''' </summary>
    Public Function GetNewArrivalsCount(strPageName As String) As Long
        ' Without new-arrival info for the page, the count is 0.
        If Not LoadWorker.NewArrivalsInfoSource.ContainsKey(strPageName) Then Return 0
        Dim objNewArrivalsInfo As MainClass.NewArrivalsInfo = LoadWorker.NewArrivalsInfoSource(strPageName)
        ' The comparison is ordinal on the stored strings and works as a time order only for
        ' fixed-width digit stamps like the yyyyMMddHHmmss written below. Equal stamps count as
        ' checked, so the result is 0.
        If LoadWorker.PageLastCheckInfoSource.ContainsKey(strPageName) AndAlso
           String.CompareOrdinal(LoadWorker.PageLastCheckInfoSource(strPageName).LastCheckDate, objNewArrivalsInfo.CheckDate) >= 0 Then
            Return 0
        End If
        Return objNewArrivalsInfo.NewArrivalsCount
    End Function

    'バッジに表示する文字列（0件は空）
    Public Function GetNewArrivalsText(lngCount As Long) As String
        ' Zero becomes "", so the badge shows nothing.
        Return If(lngCount = 0, "", lngCount.ToString())
    End Function

    ''' <summary>
    ''' ページを表示した日時を pagelastcheckinfo-list.xml と PageLastCheckInfoSource に記録する
    ''' </summary>
    Public Sub SetPageLastCheckInfo(strPageName As String)
        ' With no user logged in, nothing is recorded, and badges keep their counts.
        If DRMSessionUser = "" Then Exit Sub
        ' The time is local and has seconds resolution.
        LoadWorker.PageLastCheckInfoSource(strPageName) = New MainClass.PageLastCheckInfo With {.PageName = strPageName, .LastCheckDate = DateTime.Now.ToString("yyyyMMddHHmmss")}
        ' The whole dictionary is rewritten each time, and FileMode.Create replaces the previous
        ' file.
        WriteXmlFile(GetContentsPath() & "\pagelastcheckinfo-list.xml", FileMode.Create, LoadWorker.PageLastCheckInfoSource.Values.ToArray, GetType(MainClass.PageLastCheckInfo()))
    End Sub
#End Region

#Region "テキストリソース"
    ''' <summary>
    ''' Lookups use the current UI culture. A key missing from every culture returns Nothing.
    ''' </summary>
    Private objTextResource As New Resources.ResourceManager("LorvaRio.TextResource", GetType(MainModule).Assembly)

    Public Function GetTextResource(strKey As String) As String
        Return objTextResource.GetString(strKey)
    End Function
#End Region

#Region "画面切替"
    ''' <summary>
    ''' メイン画面（MainPage）。バックグラウンド処理の応答処理が Dispatcher を使うため、WPF の無い環境でも
    ''' それらが読み込めるよう Object で持つ（遅延バインディング）。
    ''' </summary>
    Public PageObjectMainPage As Object

    Public Sub ShowNavigatePage()
        ' This depends on MainPage's constructor having set MainContentControl and
        ' PageObjectNavigatePage.
        MainContentControl.Content = PageObjectNavigatePage
    End Sub

    'ヘルプ・利用規約・お知らせは、表示のたびにネットワークを確認して読み込むため毎回作る
    Public Sub ShowHelpPage()
        ' A new page is created on each call, and the previous instance is dropped with the frame
        ' content.
        MainContentControl.Content = New HelpPage
    End Sub

    Public Sub ShowAgreementPage()
        MainContentControl.Content = New AgreementPage
    End Sub

    Public Sub ShowInformationPage()
        ' Going through ShowListPage records the visit under "informationpage" and clears its
        ' badge.
        ShowListPage(New InformationPage, "informationpage")
    End Sub

    Public Sub ShowSettingsPage()
        ' The page is created on first use and then reused, so its state survives navigating away.
        If PageObjectSettingsPage Is Nothing Then
            PageObjectSettingsPage = New SettingsPage
        End If
        MainContentControl.Content = PageObjectSettingsPage
    End Sub

    '商品一覧（種類ごとに１つ）
    Public Sub ShowProductList(strPlayFileType As String)
        If Not PageObjectProductList.ContainsKey(strPlayFileType) Then
            ' One page is kept per type string. Its page name, "productlist" plus the type,
            ' matches the name ProductListPage uses for its badge.
            PageObjectProductList(strPlayFileType) = New ProductListPage(strPlayFileType)
        End If
        ShowListPage(PageObjectProductList(strPlayFileType), "productlist" & strPlayFileType)
    End Sub

    Public Sub ShowChapterList()
        If PageObjectChapterList Is Nothing Then
            ' Construction starts the chapter list worker, so the first show triggers a load, and
            ' later shows reuse the page.
            PageObjectChapterList = New ChapterListPage
        End If
        ShowListPage(PageObjectChapterList, "chapterlist")
    End Sub

    Public Sub ShowRecordList()
        If PageObjectRecordList Is Nothing Then
            PageObjectRecordList = New RecordListPage
        End If
        ShowListPage(PageObjectRecordList, "recordlist")
    End Sub

    '一覧ページ（お知らせも）を表示し、確認日時を記録して、確認済みになったページのバッジを消す
    Private Sub ShowListPage(objPage As Page, strPageName As String)
        MainContentControl.Content = objPage
        ' The check time is recorded before the recount, so the recount sees this page as checked.
        SetPageLastCheckInfo(strPageName)
        LoadWorker.UpdateNewArrivalsCountAllPage()
    End Sub

    'コントロールの背景に画像を設定する（コードで作る BitmapImage にはベース URI が無いため pack URI にする）
    Public Sub SetBackgroundImage(objControl As Control, strImagePath As String)
        objControl.Background = New ImageBrush(New BitmapImage(New Uri("pack://application:,,," & strImagePath)))
    End Sub
#End Region

End Module
