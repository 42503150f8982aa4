' Stand-in for the site's player API server (MoviePlayerURL ?mode=...) and the site pages around
' it (help, terms of use, notices, site top and member page, analytics hits). It reads and writes
' the XML that XmlSerializer makes of the player's MainClass request/response classes, by element
' name, and keeps its data in ServerData.xml (users, contents, contracts, monthly plans, notices,
' and what the set* calls store).
Imports System.IO
Imports System.Net
Imports System.Threading

Public Class PlayerApiServer

#Region "Fields"
    Private ReadOnly objListener As New HttpListener
    Private ReadOnly strDataFilePath As String
    Private ReadOnly objData As XDocument
    'セッショントークン → 会員ID
    Private ReadOnly dicSession As New Dictionary(Of String, String)
    Private intAnalyticsHitCount As Integer = 0

    'モード → レスポンスのルート要素名（getdrmsession 以外はセッション必須）
    Private Shared ReadOnly dicResponseName As New Dictionary(Of String, String) From {
        {"getproductlist", "MoviePlayerGetProductListResponse"},
        {"getvalidkeiyakulist", "MoviePlayerGetValidKeiyakuListResponse"},
        {"getmonthlyinfolist", "MoviePlayerGetMonthlyInfoListResponse"},
        {"getnewarrivalsinfo", "MoviePlayerGetNewArrivalsInfoResponse"},
        {"setresumelist", "MoviePlayerSetResumeListResponse"},
        {"getresumepos", "MoviePlayerGetResumePosResponse"},
        {"setchapterlist", "MoviePlayerSetChapterListResponse"},
        {"getchapterlist", "MoviePlayerGetChapterListResponse"},
        {"setrecordlist", "MoviePlayerSetRecordListResponse"},
        {"getrecordlist", "MoviePlayerGetRecordListResponse"},
        {"setfavoritelist", "MoviePlayerSetFavoriteListResponse"},
        {"getfavoritelist", "MoviePlayerGetFavoriteListResponse"}}

    'KeiyakuData / FavoriteData のフィールド（契約データ ValidKeiyakuData から写す）
    Private Shared ReadOnly strKeiyakuFields() As String = {"KeiyakuID", "ContentsID", "ProductTypeID", "ProductTypeName", "OpenDate", "DownloadLimitDate", "RactDay", "UnSubdate", "PlayLimitDate", "DownloadType"}
    Private Shared ReadOnly strFavoriteFields() As String = {"ContentsID", "ViewType", "KeiyakuID", "ProductTypeID", "ProductTypeName", "OpenDate", "DownloadLimitDate", "RactDay", "UnSubdate", "PlayLimitDate", "DownloadType", "FavoriteListAddDate"}
#End Region

#Region "Start / Stop"
    Public Sub New(strPrefix As String, strDataFilePath As String)
        Me.strDataFilePath = strDataFilePath
        objData = XDocument.Load(strDataFilePath)
        objListener.Prefixes.Add(strPrefix)
    End Sub

    ''' <summary>
    ''' 受け付けた解析ヒット数
    ''' </summary>
    Public ReadOnly Property AnalyticsHitCount As Integer
        Get
            Return intAnalyticsHitCount
        End Get
    End Property

    Public Sub Start()
        objListener.Start()
        Dim objThread As New Thread(AddressOf Listen) With {.IsBackground = True}
        objThread.Start()
    End Sub

    Public Sub [Stop]()
        objListener.Close()
    End Sub

    '1 件ずつ順に処理する（データはこのスレッドだけが触る）
    Private Sub Listen()
        Do
            Dim objContext As HttpListenerContext
            Try
                objContext = objListener.GetContext()
            Catch ex As Exception
                Exit Do     'Stop された
            End Try
            Try
                Serve(objContext)
            Catch ex As Exception
                '読めない要求などは接続を切る（応答済みの場合も落ちないように）
                Console.WriteLine(ex.Message)
                objContext.Response.Abort()
            End Try
        Loop
    End Sub
#End Region

#Region "Routing"
    Private Sub Serve(objContext As HttpListenerContext)
        Dim strPath As String = objContext.Request.Url.AbsolutePath.TrimEnd("/"c)

        If strPath.EndsWith("/player/api") Then
            Dim strMode As String = If(objContext.Request.QueryString("mode"), "")
            If strMode <> "getdrmsession" AndAlso Not dicResponseName.ContainsKey(strMode) Then
                Reply(objContext, 404, "text/plain; charset=utf-8", "unknown mode")
            Else
                Dim xResponse As XElement = Answer(strMode, XDocument.Load(objContext.Request.InputStream).Root)
                Reply(objContext, 200, "text/xml; charset=utf-8", New XDeclaration("1.0", "utf-8", Nothing).ToString() & vbCrLf & xResponse.ToString())
            End If
        ElseIf strPath.EndsWith("/analytics") Then
            intAnalyticsHitCount += 1
            Reply(objContext, 200, "text/plain; charset=utf-8", "")
        Else
            Dim strHtml As String = GetPage(strPath)
            If strHtml Is Nothing Then
                Reply(objContext, 404, "text/plain; charset=utf-8", "not found")
            Else
                Reply(objContext, 200, "text/html; charset=utf-8", strHtml)
            End If
        End If
    End Sub

    Private Sub Reply(objContext As HttpListenerContext, intStatus As Integer, strContentType As String, strBody As String)
        Dim bytBody() As Byte = Text.Encoding.UTF8.GetBytes(strBody)
        With objContext.Response
            .StatusCode = intStatus
            .ContentType = strContentType
            .ContentLength64 = bytBody.Length
            .OutputStream.Write(bytBody, 0, bytBody.Length)
            .Close()
        End With
    End Sub
#End Region

#Region "Player API"
    'モードに応じたレスポンスを作る（モードは既知のもの）
    Private Function Answer(strMode As String, xRequest As XElement) As XElement
        If strMode = "getdrmsession" Then Return Login(xRequest)

        Dim xResponse As New XElement(dicResponseName(strMode), New XElement("Status", "OK"), New XElement("Message", ""))

        'セッション確認
        Dim strToken As String = V(xRequest, "DRMSessionVars")
        If Not dicSession.ContainsKey(strToken) OrElse dicSession(strToken) <> V(xRequest, "DRMSessionUser") Then
            xResponse.SetElementValue("Status", "NG")
            xResponse.SetElementValue("Message", "ログインの有効期限が切れました。もう一度ログインしてください。")
            Return xResponse
        End If
        Dim xUser As XElement = GetUser(dicSession(strToken))
        Dim strNow As String = DateTime.Now.ToString("yyyyMMddHHmmss", Globalization.CultureInfo.InvariantCulture)

        Select Case strMode
            Case "getproductlist"
                Dim lobjKeiyaku As List(Of XElement) = Shown(UserList(xUser, "KeiyakuList").Elements, xRequest)
                xResponse.Add(New XElement("ListItemCount", lobjKeiyaku.Count))
                Dim lngLimit As Long = CLng(Val(V(xRequest, "Limit")))
                If lngLimit > 0 Then
                    lobjKeiyaku = lobjKeiyaku.Skip(CInt(Val(V(xRequest, "Offset")))).Take(CInt(lngLimit)).ToList
                End If
                xResponse.Add(New XElement("KeiyakuList", lobjKeiyaku.Select(Function(x) Project(x, "KeiyakuData", strKeiyakuFields))),
                              ContentsListOf(lobjKeiyaku))

            Case "getvalidkeiyakulist"
                '本人と関連会員の契約のうち、問い合わせのコンテンツのもの
                Dim lstrMembers As New List(Of String) From {V(xUser, "MemberID")}
                lstrMembers.AddRange(xUser.Elements("RelateUserList").Elements.Select(Function(x) V(x, "MemberID")))
                Dim lstrContents As List(Of String) = xRequest.Elements("ValidateContentsList").Elements.Select(Function(x) V(x, "ContentsID")).ToList
                xResponse.Add(New XElement("ValidKeiyakuList",
                    lstrMembers.Select(AddressOf GetUser).Where(Function(x) x IsNot Nothing).
                        SelectMany(Function(x) UserList(x, "KeiyakuList").Elements).
                        Where(Function(x) lstrContents.Contains(V(x, "ContentsID")))))

            Case "getmonthlyinfolist"
                xResponse.Add(New XElement("MonthlyInfoList", UserList(xUser, "MonthlyInfoList").Elements))

            Case "getnewarrivalsinfo"
                xResponse.Add(New XElement("NewArrivalsInfoList",
                    NewArrivals("productlistppv", Shown(UserList(xUser, "KeiyakuList").Elements, xRequest), "RactDay", xRequest, strNow),
                    NewArrivals("chapterlist", Shown(UserList(xUser, "ChapterList").Elements, xRequest), "ActionDate", xRequest, strNow),
                    NewArrivals("recordlist", Shown(UserList(xUser, "RecordList").Elements, xRequest), "ActionDate", xRequest, strNow),
                    NewArrivals("informationpage", objData.Root.Element("Notices").Elements, "Date", xRequest, strNow)))

            Case "setresumelist"
                '会員＋コンテンツ毎に停止日時の新しいものを残す
                Dim xList As XElement = UserList(xUser, "ResumeList")
                For Each xResume As XElement In xRequest.Elements("ResumeList").Elements.ToList
                    Dim xOld As XElement = FindBy(xList, "ContentsID", V(xResume, "ContentsID"))
                    If xOld Is Nothing Then
                        xList.Add(xResume)
                    ElseIf String.CompareOrdinal(V(xResume, "StopDate"), V(xOld, "StopDate")) >= 0 Then
                        xOld.ReplaceWith(xResume)
                    End If
                Next
                objData.Save(strDataFilePath)

            Case "getresumepos"
                Dim xResume As XElement = FindBy(UserList(xUser, "ResumeList"), "ContentsID", V(xRequest, "ContentsID"))
                xResponse.Add(New XElement("PositionMilliSec", If(xResume Is Nothing, "0", V(xResume, "PositionMilliSec"))))

            Case "setchapterlist"
                SyncList(UserList(xUser, "ChapterList"), "ChapterData", "ChapterID", xRequest, strNow)

            Case "setrecordlist"
                SyncList(UserList(xUser, "RecordList"), "RecordData", "RecordID", xRequest, strNow)

            Case "getchapterlist", "getrecordlist"
                Dim strList As String = If(strMode = "getchapterlist", "ChapterList", "RecordList")
                Dim lobjItems As List(Of XElement) = Shown(UserList(xUser, strList).Elements, xRequest)
                If strMode = "getrecordlist" AndAlso V(xRequest, "Order") = "desc" Then
                    lobjItems = lobjItems.OrderByDescending(Function(x) V(x, "ActionDate"), StringComparer.Ordinal).ToList
                End If
                xResponse.Add(New XElement("ListItemCount", lobjItems.Count), New XElement(strList, lobjItems), ContentsListOf(lobjItems))

            Case "setfavoritelist"
                Dim xList As XElement = UserList(xUser, "FavoriteList")
                For Each xSet As XElement In xRequest.Elements("FavoriteList").Elements
                    Dim strContentsID As String = V(xSet, "ContentsID")
                    xList.Elements.Where(Function(x) V(x, "ContentsID") = strContentsID).Remove()
                    If V(xSet, "Action") = "ADD" Then
                        '契約があれば契約内容を写す
                        Dim xKeiyaku As XElement = FindBy(UserList(xUser, "KeiyakuList"), "ContentsID", strContentsID)
                        Dim xFavorite As XElement = If(xKeiyaku Is Nothing,
                                                       New XElement("FavoriteData", New XElement("ContentsID", strContentsID)),
                                                       Project(xKeiyaku, "FavoriteData", strFavoriteFields))
                        xFavorite.SetElementValue("FavoriteListAddDate", V(xSet, "ModifyDate"))
                        xList.Add(xFavorite)
                    End If
                Next
                objData.Save(strDataFilePath)

            Case "getfavoritelist"
                Dim lobjItems As List(Of XElement) = Shown(UserList(xUser, "FavoriteList").Elements, xRequest)
                xResponse.Add(New XElement("ListItemCount", lobjItems.Count), New XElement("FavoriteList", lobjItems), ContentsListOf(lobjItems))
        End Select

        Return xResponse
    End Function

    'ログイン：新しいセッショントークンを発行する
    Private Function Login(xRequest As XElement) As XElement
        Dim xUser As XElement = objData.Root.Element("Users").Elements("User").
            FirstOrDefault(Function(x) V(x, "ID") = V(xRequest, "Username") AndAlso V(x, "Password") = V(xRequest, "Password"))
        If xUser Is Nothing Then
            Return New XElement("MoviePlayerGetDRMSessionResponse",
                                New XElement("Status", "NG"),
                                New XElement("Message", "ログインIDまたはパスワードが正しくありません。"))
        End If

        Dim strToken As String = Guid.NewGuid().ToString("N")
        dicSession(strToken) = V(xUser, "MemberID")
        Return New XElement("MoviePlayerGetDRMSessionResponse",
                            New XElement("Status", "OK"),
                            New XElement("Message", ""),
                            New XElement("DRMSessionUser", V(xUser, "MemberID")),
                            New XElement("DRMSessionVers", strToken),
                            New XElement("DRMSessionName", V(xUser, "Name")),
                            New XElement("RelateUserList", xUser.Elements("RelateUserList").Elements))
    End Function

    ''' <summary>
    ''' チャプター／レコードの一括更新。OldList にあって NewList に無いものを削除、NewList の
    ''' ID 0（または未知の ID）を新しい ID で追加、UpdateList は同じ ID のものと置き換える
    ''' </summary>
    Private Sub SyncList(xList As XElement, strItemName As String, strIDName As String, xRequest As XElement, strNow As String)
        Dim lstrNewIDs As List(Of String) = xRequest.Elements("NewList").Elements.Select(Function(x) V(x, strIDName)).ToList

        For Each xOld As XElement In xRequest.Elements("OldList").Elements
            Dim strID As String = V(xOld, strIDName)
            If Not lstrNewIDs.Contains(strID) Then
                xList.Elements.Where(Function(x) V(x, strIDName) = strID).Remove()
            End If
        Next

        For Each xNew As XElement In xRequest.Elements("NewList").Elements.ToList
            If V(xNew, strIDName) = "0" OrElse FindBy(xList, strIDName, V(xNew, strIDName)) Is Nothing Then
                Dim lngNextID As Long = objData.Descendants(strItemName).Select(Function(x) CLng(Val(V(x, strIDName)))).DefaultIfEmpty(0).Max() + 1
                xNew.SetElementValue(strIDName, lngNextID)
                xNew.SetElementValue("ActionDate", strNow)
                xList.Add(New XElement(xNew))
            End If
        Next

        For Each xUpdate As XElement In xRequest.Elements("UpdateList").Elements
            Dim xOld As XElement = FindBy(xList, strIDName, V(xUpdate, strIDName))
            If xOld IsNot Nothing Then xOld.ReplaceWith(xUpdate)
        Next

        objData.Save(strDataFilePath)
    End Sub

    'ページ毎の新着数：最終確認日時（既定 19000101000000）以降の件数
    Private Function NewArrivals(strPageName As String, objItems As IEnumerable(Of XElement), strDateName As String, xRequest As XElement, strNow As String) As XElement
        Dim xCheck As XElement = xRequest.Elements("PageLastCheckInfoList").Elements.FirstOrDefault(Function(x) V(x, "PageName") = strPageName)
        Dim strLastCheckDate As String = If(xCheck Is Nothing, "19000101000000", V(xCheck, "LastCheckDate"))
        Return New XElement("NewArrivalsInfo",
                            New XElement("PageName", strPageName),
                            New XElement("NewArrivalsCount", objItems.Count(Function(x) String.CompareOrdinal(V(x, strDateName), strLastCheckDate) >= 0)),
                            New XElement("CheckDate", strNow))
    End Function
#End Region

#Region "Data helpers"
    '子要素の値（無ければ ""）
    Private Shared Function V(xParent As XElement, strName As String) As String
        Dim xChild As XElement = xParent.Element(strName)
        Return If(xChild Is Nothing, "", xChild.Value)
    End Function

    Private Shared Function FindBy(xList As XElement, strName As String, strValue As String) As XElement
        Return xList.Elements.FirstOrDefault(Function(x) V(x, strName) = strValue)
    End Function

    Private Function GetUser(strMemberID As String) As XElement
        Return objData.Root.Element("Users").Elements("User").FirstOrDefault(Function(x) V(x, "MemberID") = strMemberID)
    End Function

    '会員のリスト要素（無ければ作る）
    Private Shared Function UserList(xUser As XElement, strName As String) As XElement
        If xUser.Element(strName) Is Nothing Then xUser.Add(New XElement(strName))
        Return xUser.Element(strName)
    End Function

    Private Function GetContents(strContentsID As String) As XElement
        Return FindBy(objData.Root.Element("ContentsList"), "ContentsID", strContentsID)
    End Function

    'DigiOnly=1 のときはアダルト作品を除く
    Private Function Shown(objItems As IEnumerable(Of XElement), xRequest As XElement) As List(Of XElement)
        If V(xRequest, "DigiOnly") <> "1" Then Return objItems.ToList
        Return objItems.Where(Function(x)
                                  Dim xContents As XElement = GetContents(V(x, "ContentsID"))
                                  Return xContents Is Nothing OrElse V(xContents, "AdultFlag") <> "1"
                              End Function).ToList
    End Function

    '項目が参照するコンテンツの ContentsList
    Private Function ContentsListOf(objItems As IEnumerable(Of XElement)) As XElement
        Return New XElement("ContentsList",
                            objItems.Select(Function(x) V(x, "ContentsID")).Distinct().
                                Select(AddressOf GetContents).Where(Function(x) x IsNot Nothing))
    End Function

    '指定フィールドだけを写した別名の要素
    Private Shared Function Project(xSource As XElement, strName As String, strFields() As String) As XElement
        Return New XElement(strName, strFields.Where(Function(s) xSource.Element(s) IsNot Nothing).
                                        Select(Function(s) New XElement(xSource.Element(s))))
    End Function
#End Region

#Region "Site pages"
    ''' <summary>
    ''' ヘルプ・利用規約・お知らせ・サイトトップ・会員ページ。該当しなければ Nothing
    ''' </summary>
    Private Function GetPage(strPath As String) As String
        Dim strTitle As String
        Dim strBody As String
        If strPath.EndsWith("/help") Then
            strTitle = "ヘルプ"
            strBody = "<p>ログインするとご購入の作品が一覧に表示されます。</p>" &
                      "<p>ダウンロードした作品はオフラインでも再生できます。チャプターやレコードは次回接続時に同期されます。</p>"
        ElseIf strPath.EndsWith("/agreement") Then
            strTitle = "利用規約"
            strBody = "<p>第1条　本アプリケーションは会員本人のみが利用できます。</p>" &
                      "<p>第2条　ダウンロードした作品の複製・再配布を禁止します。</p>" &
                      "<p>第3条　視聴期限を過ぎた作品は再生できません。</p>"
        ElseIf strPath.EndsWith("/information") Then
            strTitle = "お知らせ"
            strBody = "<ul>" & String.Concat(objData.Root.Element("Notices").Elements.Select(
                Function(x) "<li>" & DateTime.ParseExact(V(x, "Date"), "yyyyMMddHHmmss", Globalization.CultureInfo.InvariantCulture).ToString("yyyy/MM/dd") &
                            "　" & Global.System.Security.SecurityElement.Escape(V(x, "Title")) & "</li>")) & "</ul>"
        ElseIf strPath.EndsWith("/site/main") Then
            strTitle = "会員ページ"
            strBody = "<p>ご購入履歴・お気に入り・ご契約中の見放題プランを確認できます。</p><p><a href=""../"">トップへ戻る</a></p>"
        ElseIf strPath.EndsWith("/site") Then
            strTitle = "動画配信サイト"
            strBody = "<p>映画・ドラマ・音楽ライブを配信中です。</p>" &
                      "<p><a href=""main/"">会員ページ</a>　<a href=""../information/"">お知らせ</a>　<a href=""../help/"">ヘルプ</a></p>"
        Else
            Return Nothing
        End If
        Return "<!DOCTYPE html>" & vbCrLf & "<html lang=""ja""><head><meta charset=""utf-8""><title>" & strTitle & "</title></head>" &
               "<body><h1>" & strTitle & "</h1>" & strBody & "</body></html>"
    End Function
#End Region

End Class

Module Program
    Sub Main(args As String())
        Dim strPrefix As String = If(args.Length > 0, args(0), "http://127.0.0.1:50080/")
        Dim objServer As New PlayerApiServer(strPrefix, Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ServerData.xml"))
        objServer.Start()
        Console.WriteLine(strPrefix)
        Console.WriteLine("Enter で終了します。")
        Console.ReadLine()
        objServer.Stop()
    End Sub
End Module
