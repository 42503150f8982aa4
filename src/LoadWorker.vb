' Loads and synchronises the player's lists on background workers, each fed by a server request
' or, when offline or without a network, by an XML cache file under GetContentsPath(). The
' download list is built only from local folders and XML, and the keiyaku, chapter, record and
' new-arrivals loaders read it. Those loaders, and the record and chapter loaders against their
' sync workers, poll IsBusy and retry after 100 ms. They keep a single request in flight and read
' a finished list. The sync workers upload pending "wait", "latest" or "update" files and delete
' each one only after an OK response. Failures are shown on the UI thread through
' PageObjectMainPage.Dispatcher.
Imports System.ComponentModel
Imports System.IO
Imports System.Threading
Imports System.Windows
Imports System.Windows.Threading

''' <summary>
''' The public lists and dictionaries below are module-level state shared by all workers and their
''' callers; apart from ContentsList, which AddContentsList guards with ContentsListLock, nothing
''' here locks them.
''' </summary>
Module LoadWorker
    ''' <summary>
    ''' コンテンツリストに追加
    ''' </summary>
    Public Sub AddContentsList(objContentsList As MainClass.ContentsData())
        ' Merges contents records into the shared ContentsList under ContentsListLock, so the
        ' record loader's online and offline paths can both add entries while other code reads the
        ' dictionary.
        SyncLock ContentsListLock
            For Each objContentsData In objContentsList
                ' The Item setter adds a new key or replaces an existing one, so a repeated
                ' ContentsID does not throw; if IDs 5, 7, 5 arrive in that order, the later 5 is
                ' the entry kept.
                ContentsList.Item(objContentsData.ContentsID) = objContentsData
            Next
        End SyncLock
    End Sub

#Region "Keiyaku"
    '有効なコンテンツ
    Public WithEvents ValidKeiyakuLoadWorker As New Global.System.ComponentModel.BackgroundWorker

    ''' <summary>
    ''' Rebuilds the valid-contract cache: both collections are emptied, the list is filled from the
    ''' server or the cached file, and then the lookup dictionary is derived from the list.
    ''' </summary>
    Private Sub ValidKeiyakuLoadWorker_DoWork(sender As Object, e As Global.System.ComponentModel.DoWorkEventArgs) Handles ValidKeiyakuLoadWorker.DoWork
        ' Clearing first matters because LoadValidKeiyakuSource only appends with AddRange;
        ' without it a second run would double every entry.
        ValidKeiyakuSource.Clear()
        ValidKeiyakuInfo.Clear()
        LoadValidKeiyakuSource()

        For Each objKeiyakuData As MainClass.ValidKeiyakuData In ValidKeiyakuSource
            ' Assignment by key rather than Add means two contracts with the same ContentsID do
            ' not throw; the one later in ValidKeiyakuSource wins.
            ValidKeiyakuInfo(objKeiyakuData.ContentsID) = objKeiyakuData
        Next
    End Sub

    ''' <summary>
    ''' Flat list of valid contracts in the order they were loaded; ValidKeiyakuInfo is built from
    ''' it, and it is what gets written back to validkeiyaku-ppv.xml.
    ''' </summary>
    Public ValidKeiyakuSource As New List(Of MainClass.ValidKeiyakuData)

    ''' <summary>
    ''' Contract lookup keyed by ContentsID, filled only by ValidKeiyakuLoadWorker_DoWork after the
    ''' list has been loaded.
    ''' </summary>
    Public ValidKeiyakuInfo As New Dictionary(Of Int64, MainClass.ValidKeiyakuData)

    ''' <summary>
    ''' Appends valid contracts to ValidKeiyakuSource, either from the cached XML when offline or
    ''' from the getvalidkeiyakulist response when online, rewriting the cache after a good
    ''' response.
    ''' </summary>
    Private Sub LoadValidKeiyakuSource(Optional lngListOffset As Long = 0)
        ' VB's Or evaluates both sides; if either session value is empty the method returns before
        ' any file or network access, leaving the lists cleared by DoWork empty.
        If DRMSessionUser = "" Or DRMSessionVars = "" Then Exit Sub

        Dim strDataPath As String = GetContentsPath()

        ' Cache file that the offline branch reads and the online response handler overwrites.
        Dim strListFilePath As String = strDataPath & "\validkeiyaku-ppv.xml"

        '同時に１件の通信しかできない
        If DownloadListLoadWorker.IsBusy = True Then
            ' Waits while the download list is being rebuilt, because the online branch sends the
            ' ContentsIDs from DownloadListSource.
            Thread.Sleep(100)
            ' The retry is a nested call rather than a loop, so every 100 ms of waiting adds one
            ' more call level until DownloadListLoadWorker is free.
            LoadValidKeiyakuSource(lngListOffset)
            Exit Sub
        End If

        ' Offline mode or no network interface selects the cached file; GetIsNetworkAvailable is
        ' still evaluated when OfflineModeFlag is True, because Or does not short-circuit.
        If OfflineModeFlag = True Or _
           Global.System.Net.NetworkInformation.NetworkInterface.GetIsNetworkAvailable = False Then

            If File.Exists(strListFilePath) = True Then
                ' Without a cache file nothing is added and the contract list stays empty.
                ValidKeiyakuSource.AddRange(ReadXmlFile(strListFilePath, GetType(MainClass.ValidKeiyakuData())))
            End If
        Else
            '契約リストの読込
            Dim lobjDownloadList As New List(Of MainClass.ValidateContentsData)
            ' One ValidateContentsData per downloaded item, carrying only its ContentsID, tells
            ' the server which local contents to check contracts for.
            For Each objDownloadData As MainClass.DownloadData In DownloadListSource
                Dim objValidateContentsData As New MainClass.ValidateContentsData

                objValidateContentsData.ContentsID = objDownloadData.ContentsID

                lobjDownloadList.Add(objValidateContentsData)
            Next

            Dim objRequest As New MainClass.MoviePlayerGetValidKeiyakuListRequest
            With objRequest
                ' "pc" is the list type sent by every loader request in this module that sets
                ' ListType.
                .ListType = "pc"
                .ValidateContentsList = lobjDownloadList.ToArray
                .DRMSessionUser = DRMSessionUser
                .DRMSessionVars = DRMSessionVars
            End With

            ' The lambda receives the deserialised response object and is cast to the response
            ' type named in the call.
            SendHttpXmlRequest(MoviePlayerURL & "?mode=getvalidkeiyakulist", _
                                  objRequest, GetType(MainClass.MoviePlayerGetValidKeiyakuListRequest), GetType(MainClass.MoviePlayerGetValidKeiyakuListResponse), _
                                  "", _
                                  Sub(objResponseObject As Object)
                                      Dim objResponse As MainClass.MoviePlayerGetValidKeiyakuListResponse = objResponseObject

                                      ' On NG the message box is posted to the UI dispatcher,
                                      ' because this handler is not running on the UI thread, and
                                      ' the cache file is left untouched.
                                      If objResponse.Status = "NG" Then
                                          PageObjectMainPage.Dispatcher.BeginInvoke(Sub() MessageBox.Show(GetTextResource("LoadingData_CantLoadPurchaseData")))
                                          Exit Sub
                                      End If

                                      Dim lobjValidKeiyakuList() As MainClass.ValidKeiyakuData = objResponse.ValidKeiyakuList

                                      ' An empty list adds nothing, but the write that follows
                                      ' still runs, so an OK response with no contracts rewrites
                                      ' the cache as an empty array.
                                      If lobjValidKeiyakuList.Count > 0 Then
                                          ValidKeiyakuSource.AddRange(lobjValidKeiyakuList)
                                      End If

                                      '契約リストの保存
                                      WriteXmlFile(strListFilePath, IO.FileMode.Create, ValidKeiyakuSource.ToArray, GetType(MainClass.ValidKeiyakuData()))
                                  End Sub)
        End If
    End Sub

    '月別情報リストのデータ一覧（キャッシュ）
    Public WithEvents MonthlyInfoLoadWorker As New Global.System.ComponentModel.BackgroundWorker
    ''' <summary>
    ''' Rebuilds MonthlyInfoSource; the clear is needed because LoadMonthlyInfoSource only appends.
    ''' </summary>
    Private Sub MonthlyInfoLoadWorker_DoWork(sender As Object, e As Global.System.ComponentModel.DoWorkEventArgs) Handles MonthlyInfoLoadWorker.DoWork
        MonthlyInfoSource.Clear()

        LoadMonthlyInfoSource()
    End Sub

    '月別情報リストのデータ一覧（キャッシュ）
    Public MonthlyInfoSource As New List(Of MainClass.MonthlyInfoData)

    ''' <summary>
    ''' Same offline-or-online pattern as the valid contract loader, but it does not wait on
    ''' DownloadListLoadWorker because the request carries no download list.
    ''' </summary>
    Private Sub LoadMonthlyInfoSource()

        If DRMSessionUser = "" Or DRMSessionVars = "" Then Exit Sub

        Dim strDataPath As String = GetContentsPath()
        ' Cache of the monthly info list, written after each OK response and read when offline.
        Dim strListFilePath As String = strDataPath & "\validkeiyaku-monthly.xml"

        ' Offline mode or no network reads the cache; otherwise the server is asked.
        If OfflineModeFlag = True Or _
           Global.System.Net.NetworkInformation.NetworkInterface.GetIsNetworkAvailable = False Then

            If File.Exists(strListFilePath) = True Then
                ' A missing cache leaves MonthlyInfoSource empty.
                MonthlyInfoSource.AddRange(ReadXmlFile(strListFilePath, GetType(MainClass.MonthlyInfoData())))
            End If
        Else
            'リクエスト用オブジェクト作成＆初期化
            Dim objRequest As New MainClass.MoviePlayerGetMonthlyInfoListRequest
            With objRequest

                ' DigiOnly is 0 when GetAllowAdult is True and 1 otherwise; the chapter, record
                ' and new-arrivals requests use the same mapping.
                .DigiOnly = If(GetAllowAdult = True, 0, 1)

                .DRMSessionUser = DRMSessionUser
                .DRMSessionVars = DRMSessionVars
            End With

            SendHttpXmlRequest(MoviePlayerURL & "?mode=getmonthlyinfolist", _
                                  objRequest, GetType(MainClass.MoviePlayerGetMonthlyInfoListRequest), GetType(MainClass.MoviePlayerGetMonthlyInfoListResponse), _
                                  "", _
                                Sub(objResponseObject As Object)
                                    Dim objResponse As MainClass.MoviePlayerGetMonthlyInfoListResponse = objResponseObject

                                    If objResponse.Status = "NG" Then
                                        ' Unlike the contract loader, this NG message appends the
                                        ' server's Message in full-width parentheses when it is
                                        ' not empty.
                                        PageObjectMainPage.Dispatcher.BeginInvoke(Sub() MessageBox.Show(GetTextResource("LoadingData_CantLoadPurchaseData") & If(objResponse.Message <> "", "（" & objResponse.Message & "）", "")))
                                        Exit Sub
                                    End If

                                    ' The whole server list is appended and then the full list is
                                    ' saved, replacing the cache file because FileMode.Create
                                    ' truncates it.
                                    MonthlyInfoSource.AddRange(objResponse.MonthlyInfoList)

                                    '契約リストの保存
                                    WriteXmlFile(strListFilePath, FileMode.Create, MonthlyInfoSource.ToArray, GetType(MainClass.MonthlyInfoData()))
                                End Sub)
        End If
    End Sub
#End Region

#Region "Resume"
    '再生情報同期ワーカー
    Public WithEvents ResumeListSyncWorker As New Global.System.ComponentModel.BackgroundWorker

    ''' <summary>
    ''' Uploads pending resume positions: it collects every resumedata-wait.xml under the user's and
    ''' related users' content folders and sends them all in one setresumelist request.
    ''' </summary>
    Private Sub ResumeListSyncWorker_DoWork(sender As Object, e As Global.System.ComponentModel.DoWorkEventArgs) Handles ResumeListSyncWorker.DoWork
        '再生情報の同期

        If OfflineModeFlag = True Or _
           Global.System.Net.NetworkInformation.NetworkInterface.GetIsNetworkAvailable = False Then
            Exit Sub
        End If

        If DRMSessionUser = "" Or DRMSessionVars = "" Then Exit Sub

        ' Folder list: index 0 is the session user's folder under DataSavePath(0), then one folder
        ' per related user.
        Dim strDataFolderPath() As String = New String() {}

        ReDim Preserve strDataFolderPath(0)

        strDataFolderPath(0) = DataSavePath(0) & "\" & DRMSessionUser

        '子アカウントのフォルダー一覧の取得
        If RelateUserList.Count > 0 Then
            ' ReDim Preserve to RelateUserList.Count gives Count + 1 slots; with two related users
            ' the array has slots 0 to 2, and user i goes to slot i + 1.
            ReDim Preserve strDataFolderPath(RelateUserList.Count)

            For lngCount As Integer = 0 To RelateUserList.Count - 1
                strDataFolderPath(lngCount + 1) = DataSavePath(0) & "\" & RelateUserList(lngCount).MemberID
            Next
        End If

        ' 再生情報(リジュームリスト）
        Dim lobjResumeList As New List(Of MainClass.ResumeData)
        ' Kept in step with lobjResumeList so the handler can delete exactly the files whose data
        ' was sent.
        Dim lobjResumeFilePathList As New List(Of String)

        For Each strDataPath In strDataFolderPath
            ' Folders without a contents subfolder are skipped entirely.
            If Directory.Exists(strDataPath & "\contents") = True Then
                'コンテンツフォルダーの存在を確認

                Dim lobjLocalContentsList As New List(Of Int64)

                ' 全てのコンテンツIDのリストを作る
                Try
                    ' The enumeration is copied into a List inside the Try, so an error while
                    ' listing folders lands in the Catch below.
                    Dim lobjContentsPathList = New List(Of String)(Directory.EnumerateDirectories(strDataPath & "\contents"))
                    For Each dirPath In lobjContentsPathList
                        Dim dirName As String = Path.GetFileName(dirPath)

                        ' 数字だけのディレクトリのみをコンテンツとみなす
                        If Not System.Text.RegularExpressions.Regex.IsMatch(dirName, "^[0-9]+$") Then
                            Continue For
                        End If

                        ' Only all-digit names reach CLng; "0123" becomes 123, and a digit string
                        ' too large for Long throws and falls into the Catch.
                        lobjLocalContentsList.Add(CLng(dirName))
                    Next
                Catch ex As Exception
                    'フォルダー一覧が取得できなかったら、メタファイルから取得
                    SyncLock DownloadContentsListLock
                        Dim objDownloadContentsList As New MainClass.DownloadContentsList
                        ' The fallback always reads the metafile under GetContentsPath(),
                        ' whichever user folder failed to enumerate, while holding
                        ' DownloadContentsListLock.
                        Dim strDownloadContentsListPath As String = GetContentsPath() & "\downloadcontents-list.xml"
                        If File.Exists(strDownloadContentsListPath) = True Then
                            objDownloadContentsList = ReadXmlFile(strDownloadContentsListPath, GetType(MainClass.DownloadContentsList))

                            ' IDs added before the exception stay in the list, and the metafile's
                            ' IDs are appended after them.
                            lobjLocalContentsList.AddRange(objDownloadContentsList.ContentsID)
                        End If
                    End SyncLock
                End Try

                ' 各コンテンツフォルダから resumedata-wait.xml を全て読み込む
                For Each lngContentsID As Int64 In lobjLocalContentsList
                    ' Only contents that have a wait file contribute; the file path is built from
                    ' the same folder being scanned.
                    Dim strResumeFilePath As String = strDataPath & "\contents\" & lngContentsID & "\resumedata-wait.xml"
                    If File.Exists(strResumeFilePath) = False Then
                        Continue For
                    End If
                    ' Each wait file holds a single ResumeData record.
                    Dim objResumeData As MainClass.ResumeData = ReadXmlFile(strResumeFilePath, GetType(MainClass.ResumeData))

                    lobjResumeList.Add(objResumeData)
                    ' The wait file is deleted only after an OK response, so an NG or failed
                    ' request retries it next time.
                    lobjResumeFilePathList.Add(strResumeFilePath)
                Next
            End If
        Next

        ' With no pending wait files no request is sent.
        If lobjResumeList.Count = 0 Then
            Exit Sub
        End If

        'リクエスト用オブジェクト作成＆初期化
        Dim objRequest As New MainClass.MoviePlayerSetResumeListRequest
        With objRequest
            .DRMSessionUser = DRMSessionUser
            .DRMSessionVars = DRMSessionVars

            ' Records from all users' folders go in one array, so a single NG keeps every wait
            ' file for the next run.
            .ResumeList = lobjResumeList.ToArray
        End With

        ' This is the only request in the module sent through SendHttpXmlRequestAsync; the handler
        ' below deletes files only when the response is not NG.
        SendHttpXmlRequestAsync(MoviePlayerURL & "?mode=setresumelist", _
                                   objRequest, GetType(MainClass.MoviePlayerSetResumeListRequest), GetType(MainClass.MoviePlayerSetResumeListResponse), _
                                   "", _
                                   Sub(objResponseObject As Object)
                                       Dim objResponse As MainClass.MoviePlayerSetResumeListResponse = objResponseObject

                                       If objResponse.Status = "NG" Then
                                           PageObjectMainPage.Dispatcher.BeginInvoke(Sub() MessageBox.Show(GetTextResource("LoadingData_CantUpdateResumeData")))
                                           Exit Sub
                                       End If

                                       ' The paths list matches what was sent; a wait file written
                                       ' after the scan is not in it and survives.
                                       For Each strResumeFilePath As String In lobjResumeFilePathList
                                           File.Delete(strResumeFilePath)
                                       Next
                                   End Sub)
    End Sub
#End Region

#Region "Download"
    'ダウンロードリストのキャッシュデータ生成
    Public WithEvents DownloadListLoadWorker As New Global.System.ComponentModel.BackgroundWorker

    '全データの取得
    Private Sub DownloadListLoadWorker_DoWork(sender As Object, e As Global.System.ComponentModel.DoWorkEventArgs) Handles DownloadListLoadWorker.DoWork
        ' Rebuilds DownloadListSource from disk only: for each numeric content folder it merges
        ' the local download file data with the stored contract data into one DownloadData entry.
        If DRMSessionUser = "" Or DRMSessionVars = "" Then Exit Sub

        Dim strDataFolderPath() As String = New String() {}

        ReDim Preserve strDataFolderPath(0)

        strDataFolderPath(0) = DataSavePath(0) & "\" & DRMSessionUser

        '子アカウントのフォルダー一覧の取得
        If RelateUserList.Count > 0 Then
            ReDim Preserve strDataFolderPath(RelateUserList.Count)

            For lngCount As Integer = 0 To RelateUserList.Count - 1
                strDataFolderPath(lngCount + 1) = DataSavePath(0) & "\" & RelateUserList(lngCount).MemberID
            Next
        End If

        ' The shared list is cleared only after the folder list is built; readers that see
        ' DownloadListLoadWorker busy wait for this rebuild to finish.
        DownloadListSource.Clear()

        For Each strDataPath In strDataFolderPath
            If Directory.Exists(strDataPath & "\contents") = True Then
                'コンテンツフォルダーの存在を確認
                Dim lobjLocalContentsList As New List(Of Int64)

                ' 全てのコンテンツIDのリストを作る
                Try
                    Dim lobjContentsPathList = New List(Of String)(Directory.EnumerateDirectories(strDataPath & "\contents"))
                    For Each dirPath In lobjContentsPathList
                        Dim dirName As String = Path.GetFileName(dirPath)

                        ' 数字だけのディレクトリのみをコンテンツとみなす
                        If Not System.Text.RegularExpressions.Regex.IsMatch(dirName, "^[0-9]+$") Then
                            Continue For
                        End If

                        lobjLocalContentsList.Add(CLng(dirName))
                    Next
                Catch ex As Exception
                    'フォルダー一覧が取得できなかったら、メタファイルから取得
                    SyncLock DownloadContentsListLock
                        Dim objDownloadContentsList As New MainClass.DownloadContentsList
                        Dim strDownloadContentsListPath As String = GetContentsPath() & "\downloadcontents-list.xml"
                        If File.Exists(strDownloadContentsListPath) = True Then
                            objDownloadContentsList = ReadXmlFile(strDownloadContentsListPath, GetType(MainClass.DownloadContentsList))

                            lobjLocalContentsList.AddRange(objDownloadContentsList.ContentsID)
                        End If
                    End SyncLock
                End Try

                ' 各コンテンツフォルダからダウンロード情報を全て読み込む
                For Each lngContentsID As Int64 In lobjLocalContentsList
                    ' Contents without download data are left out of the list.
                    Dim objDownloadFileData As MainClass.DownloadQueueItem = GetDownloadFileXml(lngContentsID, False)
                    If objDownloadFileData Is Nothing Then
                        Continue For
                    End If

                    ' Contents without contract data are also left out, so an entry needs both
                    ' sources.
                    Dim objKeiyakuData As MainClass.DownloadKeiyakuData = GetKeiyakuDataXml(lngContentsID)
                    If objKeiyakuData Is Nothing Then
                        Continue For
                    End If

                    'キャッシュデータの生成
                    Dim objDownloadData As New MainClass.DownloadData

                    ' Contract fields (sales type, dates, product type, download type) come from
                    ' the contract file, and download date, quality and queue status come from the
                    ' download file.
                    With objDownloadData
                        .ContentsID = lngContentsID

                        .SalesType = objKeiyakuData.SalesType
                        .KeiyakuID = objKeiyakuData.KeiyakuID
                        .ProductTypeID = objKeiyakuData.ProductTypeID
                        .ProductTypeName = objKeiyakuData.ProductTypeName

                        .OpenDate = objKeiyakuData.OpenDate
                        .DownloadLimitDate = objKeiyakuData.DownloadLimitDate
                        .RactDay = objKeiyakuData.RactDay
                        .UnSubdate = objKeiyakuData.UnSubdate

                        .DownloadType = objKeiyakuData.DownloadType

                        .DownloadDate = objDownloadFileData.DownloadDate
                        .Quality = objDownloadFileData.Quality
                        .QueueStatus = objDownloadFileData.QueueStatus
                    End With

                    ' The new-arrivals count later reads DownloadDate and QueueStatus from these
                    ' entries.
                    DownloadListSource.Add(objDownloadData)
                Next
            End If
        Next
    End Sub

    'ダウンロードリストのデータ一覧（キャッシュ）
    Public DownloadListSource As New List(Of MainClass.DownloadData)
#End Region

#Region "ChapterList"
    '章情報リストとの同期
    Public WithEvents ChapterListSyncWorker As New Global.System.ComponentModel.BackgroundWorker

    ''' <summary>
    ''' Uploads local chapter list changes in two independent steps: a latest/all pair sent as old
    ''' and new lists, then a separate update list; each pending file is deleted only on OK.
    ''' </summary>
    Private Sub ChapterListSyncWorker_DoWork(sender As Object, e As Global.System.ComponentModel.DoWorkEventArgs) Handles ChapterListSyncWorker.DoWork
        If OfflineModeFlag = True Or _
           Global.System.Net.NetworkInformation.NetworkInterface.GetIsNetworkAvailable = False Then
            Exit Sub
        End If

        If DRMSessionUser = "" Or DRMSessionVars = "" Then Exit Sub

        Dim strChapterListPath As String = GetContentsPath() & "\chapterlist-all.xml"
        ' chapterlist-latest.xml acts as the pending marker; if it is absent the first step is
        ' skipped.
        Dim strChapterListTmpPath As String = GetContentsPath() & "\chapterlist-latest.xml"

        If File.Exists(strChapterListTmpPath) = True Then
            Dim objOldAryChapterData() As MainClass.ChapterData = ReadXmlFile(strChapterListTmpPath, GetType(MainClass.ChapterData()))
            ' The current full list is read from chapterlist-all.xml, the file
            ' ChapterListLoadWorker overwrites, which is why that loader waits while this worker
            ' is busy.
            Dim objNewAryChapterData() As MainClass.ChapterData = ReadXmlFile(strChapterListPath, GetType(MainClass.ChapterData()))

            Dim objRequest As New MainClass.MoviePlayerSetChapterListRequest
            With objRequest
                .DRMSessionUser = DRMSessionUser
                .DRMSessionVars = DRMSessionVars

                .OldList = objOldAryChapterData
                .NewList = objNewAryChapterData
            End With

            ' Both steps use the setchapterlist mode and differ only in which request fields they
            ' fill.
            SendHttpXmlRequest(MoviePlayerURL & "?mode=setchapterlist", _
                                  objRequest, GetType(MainClass.MoviePlayerSetChapterListRequest), GetType(MainClass.MoviePlayerSetChapterListResponse), _
                                  "", _
                                  Sub(objResponseObject As Object)
                                      Dim objResponse As MainClass.MoviePlayerSetChapterListResponse = objResponseObject

                                      If objResponse.Status = "NG" Then
                                          PageObjectMainPage.Dispatcher.BeginInvoke(Sub() MessageBox.Show(GetTextResource("LoadingData_CantUpdateChapterData")))
                                          Exit Sub
                                      End If

                                      ' Deleting the latest file marks the old/new pair as synced;
                                      ' after NG it stays and is sent again on the next run.
                                      File.Delete(strChapterListTmpPath)
                                  End Sub)
        End If

        ' The update step runs whether or not the first step ran or succeeded.
        Dim strChapterListUpdPath As String = GetContentsPath() & "\chapterlist-update.xml"
        If File.Exists(strChapterListUpdPath) = True Then
            Dim objUpdateAryChapterData() As MainClass.ChapterData = ReadXmlFile(strChapterListUpdPath, GetType(MainClass.ChapterData()))

            Dim objRequest As New MainClass.MoviePlayerSetChapterListRequest
            With objRequest
                .DRMSessionUser = DRMSessionUser
                .DRMSessionVars = DRMSessionVars

                ' Only UpdateList is set here; OldList and NewList are left at their defaults.
                .UpdateList = objUpdateAryChapterData
            End With

            SendHttpXmlRequest(MoviePlayerURL & "?mode=setchapterlist", _
                                  objRequest, GetType(MainClass.MoviePlayerSetChapterListRequest), GetType(MainClass.MoviePlayerSetChapterListResponse), _
                                  "", _
                                  Sub(objResponseObject As Object)
                                      Dim objResponse As MainClass.MoviePlayerSetChapterListResponse = objResponseObject

                                      If objResponse.Status = "NG" Then
                                          PageObjectMainPage.Dispatcher.BeginInvoke(Sub() MessageBox.Show(GetTextResource("LoadingData_CantUpdateChapterData")))
                                          Exit Sub
                                      End If

                                      ' The update file is removed only after OK, so failed
                                      ' updates are retried.
                                      File.Delete(strChapterListUpdPath)
                                  End Sub)
        End If
    End Sub

    '章情報リストの取得
    Public WithEvents ChapterListLoadWorker As New Global.System.ComponentModel.BackgroundWorker
    ''' <summary>
    ''' Like the record loader, this loader waits on ChapterListSyncWorker and
    ''' DownloadListLoadWorker before it reads DownloadListSource.
    ''' </summary>
    Private Sub ChapterListLoadWorker_DoWork(sender As Object, e As Global.System.ComponentModel.DoWorkEventArgs) Handles ChapterListLoadWorker.DoWork
        ' Fetches the chapter and contents lists for all downloaded items and saves them as XML
        ' caches; it fills no in-memory list, and offline it does nothing.
        If OfflineModeFlag = True Or _
           Global.System.Net.NetworkInformation.NetworkInterface.GetIsNetworkAvailable = False Then
            Exit Sub
        End If

        ' Without a session, no request is made and the caches are left as they are.
        If DRMSessionUser = "" Or DRMSessionVars = "" Then Exit Sub

        '同時に１件の通信しかできない
        If ChapterListSyncWorker.IsBusy = True Or DownloadListLoadWorker.IsBusy = True Then
            ' Waits for the chapter sync, which reads chapterlist-all.xml before this code
            ' overwrites it. Also waits for the download loader, whose list is read below.
            Thread.Sleep(100)
            ' The retry re-enters the handler with the same sender and event args, so each 100 ms
            ' of waiting adds one call level.
            ChapterListLoadWorker_DoWork(sender, e)
            Exit Sub
        End If

        'ダウンロード済み全てのコンテンツIDを収集
        Dim lobjDownloadList As New List(Of String)
        For Each objDownloadData As MainClass.DownloadData In DownloadListSource
            ' ContentsID is added to a List(Of String), so each ID is converted to its text form.
            lobjDownloadList.Add(objDownloadData.ContentsID)
        Next

        'リクエスト用オブジェクト作成＆初期化
        Dim objRequest As New MainClass.MoviePlayerGetChapterListRequest
        With objRequest
            .ListType = "pc"
            .DigiOnly = If(GetAllowAdult = True, 0, 1)
            ' The IDs are sent as one comma-separated string; IDs 12 and 34 become "12,34", and no
            ' downloads gives an empty list string.
            .DownloadList = Join(lobjDownloadList.ToArray(), ",")
            .DRMSessionUser = DRMSessionUser
            .DRMSessionVars = DRMSessionVars
        End With

        SendHttpXmlRequest(MoviePlayerURL & "?mode=getchapterlist", _
                              objRequest, GetType(MainClass.MoviePlayerGetChapterListRequest), GetType(MainClass.MoviePlayerGetChapterListResponse), _
                              "", _
                            Sub(objResponseObject As Object)
                                Dim objResponse As MainClass.MoviePlayerGetChapterListResponse = objResponseObject

                                If objResponse.Status = "NG" Then
                                    PageObjectMainPage.Dispatcher.BeginInvoke(Sub() MessageBox.Show(GetTextResource("LoadingData_CantLoadChapterData")))
                                    Exit Sub
                                End If

                                ' Paths are resolved inside the handler, at the time the response
                                ' arrives.
                                Dim strChapterListPath As String = GetContentsPath() & "\chapterlist-all.xml"
                                Dim strContentsListPath As String = GetContentsPath() & "\chapterlist-contents.xml"

                                Dim lobjChapterList As List(Of MainClass.ChapterData) = objResponse.ChapterList.ToList
                                Dim lobjContentsList As List(Of MainClass.ContentsData) = objResponse.ContentsList.ToList

                                ' This overwrites chapterlist-all.xml, the file
                                ' ChapterListSyncWorker sends as NewList, so DoWork waits while
                                ' that sync is busy.
                                WriteXmlFile(strChapterListPath, FileMode.Create, lobjChapterList.ToArray, GetType(MainClass.ChapterData()))
                                ' Chapter and contents caches are written as separate files; on NG
                                ' neither is touched.
                                WriteXmlFile(strContentsListPath, FileMode.Create, lobjContentsList.ToArray, GetType(MainClass.ContentsData()))
                            End Sub)
    End Sub
#End Region

#Region "RecordList"
    '年月一覧リストとの同期
    Public WithEvents RecordListSyncWorker As New Global.System.ComponentModel.BackgroundWorker

    ''' <summary>
    ''' Same two-step upload as the chapter sync, using recordlist-latest.xml, recordlist-all.xml
    ''' and recordlist-update.xml with the setrecordlist mode.
    ''' </summary>
    Private Sub RecordListSyncWorker_DoWork(sender As Object, e As Global.System.ComponentModel.DoWorkEventArgs) Handles RecordListSyncWorker.DoWork
        If OfflineModeFlag = True Or _
           Global.System.Net.NetworkInformation.NetworkInterface.GetIsNetworkAvailable = False Then
            Exit Sub
        End If

        If DRMSessionUser = "" Or DRMSessionVars = "" Then Exit Sub

        Dim strRecordListPath As String = GetContentsPath() & "\recordlist-all.xml"
        Dim strRecordListTmpPath As String = GetContentsPath() & "\recordlist-latest.xml"

        ' The latest file is the pending marker for the old/new pair; without it only the update
        ' step can run.
        If File.Exists(strRecordListTmpPath) = True Then
            Dim objOldAryRecordData() As MainClass.RecordData = ReadXmlFile(strRecordListTmpPath, GetType(MainClass.RecordData()))
            Dim objNewAryRecordData() As MainClass.RecordData = ReadXmlFile(strRecordListPath, GetType(MainClass.RecordData()))

            Dim objRequest As New MainClass.MoviePlayerSetRecordListRequest
            With objRequest
                .DRMSessionUser = DRMSessionUser
                .DRMSessionVars = DRMSessionVars

                ' Unlike the chapter sync, both arrays are passed through GetReverseArray before
                ' being sent.
                .OldList = GetReverseArray(objOldAryRecordData)
                .NewList = GetReverseArray(objNewAryRecordData)
            End With

            SendHttpXmlRequest(MoviePlayerURL & "?mode=setrecordlist", _
                                  objRequest, GetType(MainClass.MoviePlayerSetRecordListRequest), GetType(MainClass.MoviePlayerSetRecordListResponse), _
                                  "", _
                                  Sub(objResponseObject As Object)
                                      Dim objResponse As MainClass.MoviePlayerSetRecordListResponse = objResponseObject

                                      If objResponse.Status = "NG" Then
                                          PageObjectMainPage.Dispatcher.BeginInvoke(Sub() MessageBox.Show(GetTextResource("LoadingData_CantUpdateRecordData")))
                                          Exit Sub
                                      End If

                                      ' Removing the latest file on OK means a later run sends no
                                      ' old/new pair until a new latest file is written.
                                      File.Delete(strRecordListTmpPath)
                                  End Sub)
        End If

        ' The update step is independent of the first step's outcome.
        Dim strRecordListUpdPath As String = GetContentsPath() & "\recordlist-update.xml"
        If File.Exists(strRecordListUpdPath) = True Then
            Dim objUpdateAryRecordData() As MainClass.RecordData = ReadXmlFile(strRecordListUpdPath, GetType(MainClass.RecordData()))

            Dim objRequest As New MainClass.MoviePlayerSetRecordListRequest
            With objRequest
                .DRMSessionUser = DRMSessionUser
                .DRMSessionVars = DRMSessionVars

                .UpdateList = objUpdateAryRecordData
            End With

            SendHttpXmlRequest(MoviePlayerURL & "?mode=setrecordlist", _
                                  objRequest, GetType(MainClass.MoviePlayerSetRecordListRequest), GetType(MainClass.MoviePlayerSetRecordListResponse), _
                                  "", _
                                  Sub(objResponseObject As Object)
                                      Dim objResponse As MainClass.MoviePlayerSetRecordListResponse = objResponseObject

                                      If objResponse.Status = "NG" Then
                                          PageObjectMainPage.Dispatcher.BeginInvoke(Sub() MessageBox.Show(GetTextResource("LoadingData_CantUpdateRecordData")))
                                          Exit Sub
                                      End If

                                      ' The update file survives an NG response and is resent next
                                      ' time.
                                      File.Delete(strRecordListUpdPath)
                                  End Sub)
        End If
    End Sub

    '年月一覧リストのデータ生成
    Public WithEvents RecordListLoadWorker As New Global.System.ComponentModel.BackgroundWorker

    '全データの取得
    Private Sub RecordListLoadWorker_DoWork(sender As Object, e As Global.System.ComponentModel.DoWorkEventArgs) Handles RecordListLoadWorker.DoWork
        ' The clear is needed for the offline path, which appends; the online path replaces the
        ' list object instead.
        RecordListSource.Clear()

        LoadRecordListSource()
    End Sub

    '年月一覧リストのデータ一覧（キャッシュ）
    Public RecordListSource As New List(Of MainClass.RecordData)

    '年月一覧リストのデータ全て取得する
    Private Sub LoadRecordListSource(Optional lngListOffset As Long = 0)
        If DRMSessionUser = "" Or DRMSessionVars = "" Then Exit Sub

        Dim strRecordListFilePath As String = GetContentsPath() & "\recordlist-all.xml"
        ' The record list and its contents list are cached as a pair of files.
        Dim strContentsListFilePath As String = GetContentsPath() & "\recordlist-contents.xml"

        '同時に１件の通信しかできない
        If RecordListSyncWorker.IsBusy = True Or DownloadListLoadWorker.IsBusy = True Then
            ' Waits for the record sync, which reads recordlist-all.xml that this loader rewrites,
            ' and for the download list used in the request; the retry is a nested call.
            Thread.Sleep(100)
            LoadRecordListSource(lngListOffset)
            Exit Sub
        End If

        If OfflineModeFlag = True Or _
           Global.System.Net.NetworkInformation.NetworkInterface.GetIsNetworkAvailable = False Then

            ' Both cache files must exist; if either is missing, neither the records nor the
            ' contents are loaded.
            If File.Exists(strRecordListFilePath) = True And File.Exists(strContentsListFilePath) = True Then
                RecordListSource.AddRange(ReadXmlFile(strRecordListFilePath, GetType(MainClass.RecordData())))

                Dim objContentsList() As MainClass.ContentsData = ReadXmlFile(strContentsListFilePath, GetType(MainClass.ContentsData()))
                ' Offline contents go into the shared ContentsList the same way as the online
                ' ones.
                AddContentsList(objContentsList)
            End If
        Else
            'ダウンロード済み全てのコンテンツIDを収集
            Dim lobjDownloadList As New List(Of String)
            For Each objDownloadData As MainClass.DownloadData In DownloadListSource
                lobjDownloadList.Add(objDownloadData.ContentsID)
            Next

            'リクエスト用オブジェクト作成＆初期化
            Dim objRequest As New MainClass.MoviePlayerGetRecordListRequest
            With objRequest
                ' Records are requested in descending order, and the online list is stored in the
                ' order received.
                .Order = "desc"
                .ListType = "pc"
                .DigiOnly = If(GetAllowAdult = True, 0, 1)
                .DownloadList = Join(lobjDownloadList.ToArray(), ",")
                .DRMSessionUser = DRMSessionUser
                .DRMSessionVars = DRMSessionVars
            End With

            SendHttpXmlRequest(MoviePlayerURL & "?mode=getrecordlist", _
                                  objRequest, GetType(MainClass.MoviePlayerGetRecordListRequest), GetType(MainClass.MoviePlayerGetRecordListResponse), _
                                  "", _
                                  Sub(objResponseObject As Object)
                                      Dim objResponse As MainClass.MoviePlayerGetRecordListResponse = objResponseObject
                                      If objResponse.Status = "NG" Then
                                          PageObjectMainPage.Dispatcher.BeginInvoke(Sub() MessageBox.Show(GetTextResource("LoadingData_CantLoadRecordData")))
                                          Exit Sub
                                      End If

                                      ' Assigns a new List object instead of filling the cleared
                                      ' one, so code holding the previous reference keeps seeing
                                      ' the old list.
                                      RecordListSource = objResponse.RecordList.ToList

                                      ' Contents are merged into ContentsList by ID before the
                                      ' caches are written.
                                      AddContentsList(objResponse.ContentsList)

                                      ' Both caches are rewritten from the response, matching what
                                      ' the offline branch reads back.
                                      WriteXmlFile(strRecordListFilePath, FileMode.Create, RecordListSource.ToArray, GetType(MainClass.RecordData()))
                                      WriteXmlFile(strContentsListFilePath, FileMode.Create, objResponse.ContentsList.ToArray, GetType(MainClass.ContentsData()))
                                  End Sub)
        End If
    End Sub
#End Region

#Region "Favorite"
    'お気に入り情報同期ワーカー
    Public WithEvents FavoriteListSyncWorker As New Global.System.ComponentModel.BackgroundWorker

    ''' <summary>
    ''' Uploads pending favourite changes from favoritelist-wait.xml; offline or without a session
    ''' it returns before touching any file.
    ''' </summary>
    Private Sub FavoriteListSyncWorker_DoWork(sender As Object, e As Global.System.ComponentModel.DoWorkEventArgs) Handles FavoriteListSyncWorker.DoWork
        'お気に入り情報の同期

        If OfflineModeFlag = True Or _
           Global.System.Net.NetworkInformation.NetworkInterface.GetIsNetworkAvailable = False Then
            Exit Sub
        End If

        If DRMSessionUser = "" Or DRMSessionVars = "" Then Exit Sub

        Dim strFavoriteListPath As String = GetContentsPath() & "\favoritelist-all.xml"
        If File.Exists(strFavoriteListPath) = True Then
            ' The full favourites cache is deleted on every online run, before the wait file is
            ' checked and whatever the request's result.
            File.Delete(strFavoriteListPath)
        End If

        Dim strFavoritePath As String = GetContentsPath() & "\favoritelist-wait.xml"
        ' Without a wait file there is nothing to send, and only the deletion above has happened.
        If File.Exists(strFavoritePath) = True Then
            Dim lobjFavoriteList As New List(Of MainClass.FavoriteSetData)
            lobjFavoriteList.AddRange(ReadXmlFile(strFavoritePath, GetType(MainClass.FavoriteSetData())))

            Dim objRequest As New MainClass.MoviePlayerSetFavoriteListRequest
            With objRequest
                .DRMSessionUser = DRMSessionUser
                .DRMSessionVars = DRMSessionVars

                .FavoriteList = lobjFavoriteList.ToArray
            End With

            ' All pending favourite entries are sent in one request.
            SendHttpXmlRequest(MoviePlayerURL & "?mode=setfavoritelist", _
                                        objRequest, GetType(MainClass.MoviePlayerSetFavoriteListRequest), GetType(MainClass.MoviePlayerSetFavoriteListResponse), _
                                        "", _
                                        Sub(objResponseObject As Object)
                                            Dim objResponse As MainClass.MoviePlayerSetFavoriteListResponse = objResponseObject
                                            If objResponse.Status = "NG" Then
                                                PageObjectMainPage.Dispatcher.BeginInvoke(Sub() MessageBox.Show(GetTextResource("LoadingData_CantUpdateFavoriteData")))
                                                Exit Sub
                                            End If

                                            ' The wait file is deleted only on OK, so an NG
                                            ' response leaves it for the next run.
                                            File.Delete(strFavoritePath)
                                        End Sub)
        End If
    End Sub
#End Region

#Region "NewArrivals"
    'NewArrivals一覧リストのデータ生成
    Public WithEvents NewArrivalsInfoLoadWorker As New Global.System.ComponentModel.BackgroundWorker

    '全データの取得
    Private Sub NewArrivalsInfoLoadWorker_DoWork(sender As Object, e As Global.System.ComponentModel.DoWorkEventArgs) Handles NewArrivalsInfoLoadWorker.DoWork
        ' Both dictionaries are emptied because the loader fills them with Add and ContainsKey
        ' checks, which would otherwise keep stale entries or throw.
        NewArrivalsInfoSource.Clear()
        PageLastCheckInfoSource.Clear()

        LoadNewArrivalsInfoSource()
    End Sub

    'NewArrivals一覧リストのデータ一覧（キャッシュ）
    Public NewArrivalsInfoSource As New Dictionary(Of String, MainClass.NewArrivalsInfo)
    ''' <summary>
    ''' Per-page last-check records keyed by PageName, loaded from pagelastcheckinfo-list.xml.
    ''' </summary>
    Public PageLastCheckInfoSource As New Dictionary(Of String, MainClass.PageLastCheckInfo)

    'NewArrivals一覧リストのデータ全て取得する
    Private Sub LoadNewArrivalsInfoSource()
        '最終閲覧日時情報の読込
        '  始めての場合最小（1900年1月1日）に設定
        ' コンテンツの最終ダウンロード日付が「最終閲覧日以降」の場合新着としてカウントする
        '保存先ファイルパス
        If DRMSessionUser = "" Or DRMSessionVars = "" Then Exit Sub

        ' Cache of the server's new-arrivals list, read only on the offline path.
        Dim strNewArrivalsInfoFilePath As String = GetContentsPath() & "\newarrivalsinfo-list.xml"

        '同時に１件の通信しかできない
        If DownloadListLoadWorker.IsBusy = True Then
            ' Waits for the download list because the local count and the request both read
            ' DownloadListSource; each retry is a nested call.
            Thread.Sleep(100)
            LoadNewArrivalsInfoSource()
            Exit Sub
        End If

        ' Stays an empty array when no last-check file exists, and is sent as is in the online
        ' request.
        Dim PageLastCheckInfo() As MainClass.PageLastCheckInfo = {}

        'ファイル読み込み
        Dim strPageLastCheckInfoFilePath As String = GetContentsPath() & "\pagelastcheckinfo-list.xml"
        If File.Exists(strPageLastCheckInfoFilePath) = True Then
            PageLastCheckInfo = ReadXmlFile(strPageLastCheckInfoFilePath, GetType(MainClass.PageLastCheckInfo()))

            For Each objData As MainClass.PageLastCheckInfo In PageLastCheckInfo
                ' Dictionary.Add throws on a repeated key, so the file must not hold two records
                ' with the same PageName.
                PageLastCheckInfoSource.Add(objData.PageName, objData)
            Next
        End If
        'ダウンロード数、ならびに新着数をキャッシュデータに格納
        Dim LastCheckDate As String = "19000101000000"
        ' Without a stored check for this page the default stamp is used, so every finished
        ' download counts as new.
        If PageLastCheckInfoSource.ContainsKey("productlistdownload") Then
            LastCheckDate = PageLastCheckInfoSource("productlistdownload").LastCheckDate
        End If

        Dim objNewArrivalsInfo As New MainClass.NewArrivalsInfo()
        objNewArrivalsInfo.PageName = "productlistdownload"
        objNewArrivalsInfo.NewArrivalsCount = 0
        ' CheckDate is this run's time in the same 14-digit format as the stored stamps.
        objNewArrivalsInfo.CheckDate = DateTime.Now.ToString("yyyyMMddHHmmss")

        For Each objDownloadData As MainClass.DownloadData In DownloadListSource
            ' Only finished downloads count; queued or in-progress items are ignored.
            If objDownloadData.QueueStatus = MainClass.DownloadQueueStatus.Finish Then
                ' Fixed-width yyyyMMddHHmmss digits sort numerically in time order, so parsing
                ' them as Double compares times; a download stamped exactly at the last check time
                ' is counted, since only strictly earlier stamps are skipped.
                If Double.Parse(objDownloadData.DownloadDate) < Double.Parse(LastCheckDate) Then
                    Continue For
                End If

                objNewArrivalsInfo.NewArrivalsCount += 1
            End If
        Next

        ' The locally computed entry goes in first, so server or cached entries named
        ' productlistdownload never replace it.
        If NewArrivalsInfoSource.ContainsKey("productlistdownload") = False Then
            NewArrivalsInfoSource.Add("productlistdownload", objNewArrivalsInfo)
        End If

        If OfflineModeFlag = True Or _
           Global.System.Net.NetworkInformation.NetworkInterface.GetIsNetworkAvailable = False Then
            If File.Exists(strNewArrivalsInfoFilePath) = True Then
                Dim newArrivalsInfo() As MainClass.NewArrivalsInfo
                newArrivalsInfo = ReadXmlFile(strNewArrivalsInfoFilePath, GetType(MainClass.NewArrivalsInfo()))
                For Each info As MainClass.NewArrivalsInfo In newArrivalsInfo
                    ' The cached list can hold a productlistdownload entry written from a server
                    ' response; it is skipped so the local count stands.
                    If info.PageName = "productlistdownload" Then Continue For
                    If Not NewArrivalsInfoSource.ContainsKey(info.PageName) Then
                        NewArrivalsInfoSource.Add(info.PageName, info)
                    End If
                Next
            End If
        Else
            'ダウンロード済み全てのコンテンツIDを収集
            Dim lobjDownloadList As New List(Of String)
            ' The online request also sends the downloaded IDs as a comma-separated string.
            For Each objDownloadData As MainClass.DownloadData In DownloadListSource
                lobjDownloadList.Add(objDownloadData.ContentsID)
            Next

            'リクエスト用オブジェクト作成＆初期化
            Dim objRequest As New MainClass.MoviePlayerGetNewArrivalsInfoRequest
            With objRequest
                .ListType = "pc"
                .DigiOnly = If(GetAllowAdult = True, 0, 1)
                .DownloadList = Join(lobjDownloadList.ToArray(), ",")
                ' Tells the server when each page was last viewed, so it can count new items per
                ' page.
                .PageLastCheckInfoList = PageLastCheckInfo
                .DRMSessionUser = DRMSessionUser
                .DRMSessionVars = DRMSessionVars
            End With

            SendHttpXmlRequest(MoviePlayerURL & "?mode=getnewarrivalsinfo", _
                                  objRequest, GetType(MainClass.MoviePlayerGetNewArrivalsInfoRequest), GetType(MainClass.MoviePlayerGetNewArrivalsInfoResponse), _
                                  "", _
                                  Sub(objResponseObject As Object)
                                      Dim objResponse As MainClass.MoviePlayerGetNewArrivalsInfoResponse = objResponseObject
                                      If objResponse.Status = "NG" Then
                                          PageObjectMainPage.Dispatcher.BeginInvoke(Sub() MessageBox.Show(GetTextResource("LoadingData_CantLoadNoticeData")))
                                          Exit Sub
                                      End If

                                      For Each info As MainClass.NewArrivalsInfo In objResponse.NewArrivalsInfoList
                                          ' ContainsKey keeps the local productlistdownload entry
                                          ' and the first of any repeated page names.
                                          If Not NewArrivalsInfoSource.ContainsKey(info.PageName) Then
                                              NewArrivalsInfoSource.Add(info.PageName, info)
                                          End If
                                      Next

                                      ' The whole server list, including any productlistdownload
                                      ' entry, is cached for offline use.
                                      WriteXmlFile(strNewArrivalsInfoFilePath, FileMode.Create, objResponse.NewArrivalsInfoList.ToArray, GetType(MainClass.NewArrivalsInfo()))
                                  End Sub)
        End If
    End Sub

    ''' <summary>
    ''' After the loader finishes, the per-page counts are refreshed on the UI thread through the
    ''' main page's dispatcher.
    ''' </summary>
    Private Sub NewArrivalsInfoLoadWorker_RunWorkerCompleted(sender As Object, e As Global.System.ComponentModel.RunWorkerCompletedEventArgs) Handles NewArrivalsInfoLoadWorker.RunWorkerCompleted

        '新着数更新
        PageObjectMainPage.Dispatcher.BeginInvoke(Sub() UpdateNewArrivalsCountAllPage())
    End Sub

    ''' <summary>
    ''' Asks each open page to refresh its new-arrivals badge; the navigation, chapter and record
    ''' pages are skipped when Nothing.
    ''' </summary>
    Public Sub UpdateNewArrivalsCountAllPage()
        If PageObjectNavigatePage IsNot Nothing Then
            PageObjectNavigatePage.UpdateNewArrivalsCount()
        End If
        If PageObjectChapterList IsNot Nothing Then
            PageObjectChapterList.UpdateNewArrivalsCount()
        End If
        If PageObjectRecordList IsNot Nothing Then
            PageObjectRecordList.UpdateNewArrivalsCount()
        End If
        ' Every product list page registered in PageObjectProductList is updated, one per key.
        For Each strKey As String In PageObjectProductList.Keys
            PageObjectProductList(strKey).UpdateNewArrivalsCount()
        Next
    End Sub
#End Region

End Module
