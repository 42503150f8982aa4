Imports System.ComponentModel
Imports System.IO
Imports System.Net
Imports System.Threading
Imports System.Threading.Tasks
Imports Xunit

''' <summary>
''' LoadWorker's background jobs, run as the program runs them against the stand-in player API
''' server, logged in as taro (member 10000001, related member 10000003).
''' </summary>
Public Class LoadWorkerTests
    Implements IDisposable

    ''' <summary>
    ''' Each test starts a fresh player API server on a free loopback port, working on its own copy
    ''' of ServerData.xml, and uses a fresh temporary data folder; the constructor also resets the
    ''' module-wide session and lists, and Dispose removes both. A test logs in as the program does,
    ''' lays down the files that downloads and edits leave in the data folder, runs one or more of
    ''' the module's workers through RunWorker, and then checks module lists, files, or the server's
    ''' answers through Ask. Several tests then stop the server and set OfflineModeFlag to see a job
    ''' refill its list from the files the online run cached.
    ''' </summary>
    Private ReadOnly objServer As PlayerApiServer.PlayerApiServer
    ''' <summary>
    ''' GetTempFileName already creates this file, so the copy in the constructor has to overwrite
    ''' it.
    ''' </summary>
    Private ReadOnly strServerDataPath As String = Path.GetTempFileName()

#Region "Setup"
    Public Sub New()
        Dim objPort As New Sockets.TcpListener(IPAddress.Loopback, 0)
        objPort.Start()
        Dim strPrefix As String = "http://127.0.0.1:" & CType(objPort.LocalEndpoint, IPEndPoint).Port & "/"
        objPort.Stop()
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ServerData.xml"), strServerDataPath, True)
        objServer = New PlayerApiServer.PlayerApiServer(strPrefix, strServerDataPath)
        objServer.Start()

        MoviePlayerURL = strPrefix & "player/api"
        DataSavePath(0) = Path.Combine(Path.GetTempPath(), "lorvario-worker-" & Guid.NewGuid().ToString("N"))
        ' This state belongs to the module and outlives each test instance, so it is reset to
        ' online mode, no session and empty lists; a job's results then come only from what this
        ' test lays down.
        OfflineModeFlag = False
        DRMSessionUser = ""
        DRMSessionVars = ""
        RelateUserList.Clear()
        ContentsList.Clear()
        DownloadListSource.Clear()
        ValidKeiyakuSource.Clear()
        ValidKeiyakuInfo.Clear()
        MonthlyInfoSource.Clear()
        RecordListSource.Clear()
        NewArrivalsInfoSource.Clear()
        PageLastCheckInfoSource.Clear()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The constructor never creates the data folder, and it exists only if a test wrote into
        ' it, hence the Exists check.
        objServer.Stop()
        File.Delete(strServerDataPath)
        If Directory.Exists(DataSavePath(0)) Then Directory.Delete(DataSavePath(0), True)
    End Sub

    'LoginDialog と同じくセッションを取得する
    Private Sub LogIn()
        ' After LogIn, DRMSessionUser holds taro's member ID, which the tests pass to AddDownload
        ' and ContentsFolder, and the related member 10000003 comes in through RelateUserList.
        Dim objResponse As MainClass.MoviePlayerGetDRMSessionResponse = Ask(Of MainClass.MoviePlayerGetDRMSessionResponse)("getdrmsession", New MainClass.MoviePlayerGetDRMSessionRequest With {.Username = "taro", .Password = "taro1234"})
        DRMSessionUser = objResponse.DRMSessionUser
        DRMSessionVars = objResponse.DRMSessionVers
        RelateUserList = objResponse.RelateUserList.ToList
    End Sub

    Private Function Ask(Of T)(strMode As String, objRequest As Object) As T
        Dim objResponse As T = Nothing
        ' The answer reaches objResponse only through the callback, and Ask returns straight after
        ' SendHttpXmlRequest; an answer not delivered by then leaves Nothing.
        SendHttpXmlRequest(MoviePlayerURL & "?mode=" & strMode, objRequest, objRequest.GetType(), GetType(T), "", Sub(o) objResponse = CType(o, T))
        Return objResponse
    End Function

    ''' <summary>
    ''' Starts the worker as the program does and waits for its completion, which the worker posts to
    ''' the context current at RunWorkerAsync. An error of the job fails the test.
    ''' </summary>
    Private Sub RunWorker(objWorker As BackgroundWorker)
        ' The old context is put back right after the start, because the worker keeps the one
        ' current at RunWorkerAsync; later code on this thread is unaffected.
        Dim objOldContext As SynchronizationContext = SynchronizationContext.Current
        Dim objContext As New ImmediateContext
        SynchronizationContext.SetSynchronizationContext(objContext)
        objWorker.RunWorkerAsync()
        SynchronizationContext.SetSynchronizationContext(objOldContext)

        ' Wait returns False after 10 s, failing the test, and Error holds any exception thrown in
        ' the job's DoWork.
        Assert.True(objContext.objDone.Wait(10000))
        Assert.Null(objContext.objCompleted.Error)
    End Sub

    ''' <summary>
    ''' Runs what a worker posts at once and keeps its completion. The new-arrivals completion
    ''' refreshes the pages, whose module needs WPF: only that failure is let pass.
    ''' </summary>
    Private Class ImmediateContext
        Inherits SynchronizationContext
        Public ReadOnly objDone As New ManualResetEventSlim
        Public objCompleted As RunWorkerCompletedEventArgs

        Public Overrides Sub Post(d As SendOrPostCallback, state As Object)
            ' The completion is stored before its handler runs, so RunWorker can still check Error
            ' if the handler throws.
            objCompleted = CType(state, RunWorkerCompletedEventArgs)
            ' The filter compares the posted callback's target with the new-arrivals worker, so an
            ' exception from any other worker's handler is not caught here.
            Try
                d(state)
            Catch ex As Exception When d.Target Is NewArrivalsInfoLoadWorker
            Finally
                ' Set in Finally, so RunWorker's wait ends whether or not the handler threw.
                objDone.Set()
            End Try
        End Sub
    End Class

    Private Function UserFile(strName As String) As String
        Return GetContentsPath() & "\" & strName
    End Function

    Private Function ContentsFolder(strMemberID As String, lngContentsID As Long) As String
        ' For example, ContentsFolder("10000003", 1005) gives the data folder followed by
        ' \10000003\contents\1005.
        Return DataSavePath(0) & "\" & strMemberID & "\contents\" & lngContentsID
    End Function

    Private Sub WriteList(Of T)(strName As String, objItems As T())
        ' Lists are written and read as arrays of T, and FileMode.Create replaces any earlier
        ' file.
        WriteXmlFile(UserFile(strName), FileMode.Create, objItems, GetType(T()))
    End Sub

    Private Function ReadList(Of T)(strName As String) As T()
        Return CType(ReadXmlFile(UserFile(strName), GetType(T())), T())
    End Function

    'ダウンロード済みコンテンツ（ダウンロード情報と契約情報）を置く
    Private Sub AddDownload(strMemberID As String, lngContentsID As Long, Optional strDownloadDate As String = "20240601000000", Optional objStatus As MainClass.DownloadQueueStatus = MainClass.DownloadQueueStatus.Finish)
        ' Both files are written because the download list keeps only content folders that hold
        ' both.
        WriteXmlFile(ContentsFolder(strMemberID, lngContentsID) & "\downloadfile.xml", FileMode.Create, New MainClass.DownloadQueueItem With {.ContentsID = lngContentsID, .DownloadDate = strDownloadDate, .QueueStatus = objStatus}, GetType(MainClass.DownloadQueueItem))
        ' The local contract ID is K followed by the content ID, for example K1005.
        WriteXmlFile(ContentsFolder(strMemberID, lngContentsID) & "\keiyakudata.xml", FileMode.Create, New MainClass.DownloadKeiyakuData With {.ContentsID = lngContentsID, .KeiyakuID = "K" & lngContentsID}, GetType(MainClass.DownloadKeiyakuData))
    End Sub
#End Region

#Region "Jobs"
    <Fact>
    Public Sub ValidContractsOfDownloadedContentsAreFetchedAndCachedForOffline()
        LogIn()
        AddDownload(DRMSessionUser, 1001)
        AddDownload("10000003", 1005)
        ' The download list is loaded before the contract job, and the expected IDs are exactly
        ' the downloaded ones.
        RunWorker(DownloadListLoadWorker)
        RunWorker(ValidKeiyakuLoadWorker)

        ' 1002 is taro's too, but not downloaded
        Assert.Equal({1001L, 1005L}, ValidKeiyakuSource.Select(Function(x) x.ContentsID))
        ' K0000005 differs from the K1005 that AddDownload wrote, so ValidKeiyakuInfo comes from
        ' the server's answer.
        Assert.Equal("K0000005", ValidKeiyakuInfo(1005).KeiyakuID)

        ' With the server down and OfflineModeFlag set, the job is expected to give the same IDs
        ' from what the online run cached.
        objServer.Stop()
        OfflineModeFlag = True
        RunWorker(ValidKeiyakuLoadWorker)
        Assert.Equal({1001L, 1005L}, ValidKeiyakuSource.Select(Function(x) x.ContentsID))
    End Sub

    <Fact>
    Public Sub MonthlyPlansAreFetchedAndCachedForOffline()
        LogIn()
        RunWorker(MonthlyInfoLoadWorker)
        Assert.Equal("M001", MonthlyInfoSource.Single().MonthlyID)

        objServer.Stop()
        OfflineModeFlag = True
        RunWorker(MonthlyInfoLoadWorker)
        Assert.Equal("M001", MonthlyInfoSource.Single().MonthlyID)
    End Sub

    <Fact>
    Public Sub PendingResumePositionsOfAllMembersAreSentAndDeletedOnlyOnline()
        LogIn()
        ' Each member's pending position is kept as resumedata-wait.xml in that member's content
        ' folder: taro's 1001 at 61 s and the related member's 1005 at 42 s.
        Dim strResumeFiles() As String = {ContentsFolder(DRMSessionUser, 1001) & "\resumedata-wait.xml", ContentsFolder("10000003", 1005) & "\resumedata-wait.xml"}
        WriteXmlFile(strResumeFiles(0), FileMode.Create, New MainClass.ResumeData With {.ContentsID = 1001, .PositionMilliSec = 61000, .StopDate = "20240601000000"}, GetType(MainClass.ResumeData))
        WriteXmlFile(strResumeFiles(1), FileMode.Create, New MainClass.ResumeData With {.ContentsID = 1005, .PositionMilliSec = 42000, .StopDate = "20240601000000"}, GetType(MainClass.ResumeData))

        OfflineModeFlag = True
        RunWorker(ResumeListSyncWorker)
        Assert.True(File.Exists(strResumeFiles(0)) And File.Exists(strResumeFiles(1)))

        OfflineModeFlag = False
        ' Refused (the session has expired): they stay for the next run
        Dim strSessionVars As String = DRMSessionVars
        ' The real session value is kept and put back before the run that must succeed.
        DRMSessionVars = "expired"
        RunWorker(ResumeListSyncWorker)
        Assert.True(File.Exists(strResumeFiles(0)) And File.Exists(strResumeFiles(1)))

        DRMSessionVars = strSessionVars
        RunWorker(ResumeListSyncWorker)

        ' The worker does not wait for the server's answer; the files go once it is OK
        Dim ResumePos = Function(lngContentsID As Long) Ask(Of MainClass.MoviePlayerGetResumePosResponse)("getresumepos", New MainClass.MoviePlayerGetResumePosRequest With {.ContentsID = lngContentsID, .DRMSessionUser = DRMSessionUser, .DRMSessionVars = DRMSessionVars}).PositionMilliSec
        ' SpinUntil polls for up to 10 s and returns False on timeout; Ask reads the positions the
        ' server stored, 61000 and 42000 ms.
        Assert.True(SpinWait.SpinUntil(Function() ResumePos(1001) = 61000 And ResumePos(1005) = 42000, 10000))
        Assert.True(SpinWait.SpinUntil(Function() Not (File.Exists(strResumeFiles(0)) Or File.Exists(strResumeFiles(1))), 10000))
    End Sub

    <Fact>
    Public Sub DownloadListHoldsOnlyContentFoldersWithBothFiles()
        LogIn()
        AddDownload(DRMSessionUser, 1001)
        AddDownload(DRMSessionUser, 1002)
        ' 1002 lacks keiyakudata.xml and 1003 lacks downloadfile.xml, so neither may enter the
        ' list.
        File.Delete(ContentsFolder(DRMSessionUser, 1002) & "\keiyakudata.xml")
        AddDownload(DRMSessionUser, 1003)
        File.Delete(ContentsFolder(DRMSessionUser, 1003) & "\downloadfile.xml")
        ' CLng would read this name as 1001
        Directory.CreateDirectory(UserFile("contents\1001.0"))
        AddDownload("10000003", 1005, "20240702000000")
        RunWorker(DownloadListLoadWorker)

        ' Only 1001 and 1005 are kept, so the 1001.0 folder adds no second 1001. Entry 1 is the
        ' related member's 1005, with its contract ID and download date read from its own files.
        Assert.Equal({1001L, 1005L}, DownloadListSource.Select(Function(x) x.ContentsID))
        Assert.Equal("K1005", DownloadListSource(1).KeiyakuID)
        Assert.Equal("20240702000000", DownloadListSource(1).DownloadDate)
    End Sub

    <Fact>
    Public Sub ChapterEditsAreSentAndTheServerListIsCached()
        LogIn()
        ' The sync starts from an empty latest list and an all list with one chapter that has no
        ' ChapterID (0).
        WriteList("chapterlist-latest.xml", New MainClass.ChapterData() {})
        WriteList("chapterlist-all.xml", {New MainClass.ChapterData With {.ContentsID = 1001, .PositionMilliSec = 5000}})
        RunWorker(ChapterListSyncWorker)
        RunWorker(ChapterListLoadWorker)

        Assert.False(File.Exists(UserFile("chapterlist-latest.xml")))
        Dim objChapter As MainClass.ChapterData = ReadList(Of MainClass.ChapterData)("chapterlist-all.xml").Single()
        ' A non-zero ChapterID shows that chapterlist-all.xml was rewritten from the server's
        ' list, which holds the chapter the sync sent.
        Assert.NotEqual(0L, objChapter.ChapterID)
        Assert.Equal(1001L, ReadList(Of MainClass.ContentsData)("chapterlist-contents.xml").Single().ContentsID)

        ' The changed chapter keeps its server ID and goes out through chapterlist-update.xml;
        ' 8000 after the next load shows the server took the edit.
        objChapter.PositionMilliSec = 8000
        WriteList("chapterlist-update.xml", {objChapter})
        RunWorker(ChapterListSyncWorker)
        RunWorker(ChapterListLoadWorker)

        Assert.False(File.Exists(UserFile("chapterlist-update.xml")))
        Assert.Equal(8000.0, ReadList(Of MainClass.ChapterData)("chapterlist-all.xml").Single().PositionMilliSec)
    End Sub

    <Fact>
    Public Sub ChapterListWaitsUntilTheSyncHasSentTheEdits()
        LogIn()
        WriteList("chapterlist-latest.xml", New MainClass.ChapterData() {})
        WriteList("chapterlist-all.xml", {New MainClass.ChapterData With {.ContentsID = 1001, .PositionMilliSec = 5000}})
        ' The sync is started first and held before it reads the files: the handler added here
        ' runs before the module's, which is added when the worker is set
        Dim objSyncWorker As BackgroundWorker = ChapterListSyncWorker
        Dim objHold As New ManualResetEventSlim
        Dim objHeldWorker As New BackgroundWorker
        AddHandler objHeldWorker.DoWork, Sub(sender, e) objHold.Wait()
        ChapterListSyncWorker = objHeldWorker
        Try
            ' Here RunWorker runs on pool threads, and its assertion failures come back through
            ' Task.WaitAll as an AggregateException.
            Dim objSync As Task = Task.Run(Sub() RunWorker(objHeldWorker))
            ' The load starts only once the sync is busy; this SpinUntil has no timeout.
            SpinWait.SpinUntil(Function() objHeldWorker.IsBusy)
            Dim objLoad As Task = Task.Run(Sub() RunWorker(ChapterListLoadWorker))
            ' Time for a loader that doesn't wait to write the server's list over the edits
            objLoad.Wait(1000)
            objHold.Set()
            Task.WaitAll(objSync, objLoad)
        Finally
            ' The module's own worker is put back for later tests, even if the test fails.
            ChapterListSyncWorker = objSyncWorker
        End Try

        ' A single chapter still at 5000 ms shows that the load waited for the sync.
        Assert.Equal(5000.0, ReadList(Of MainClass.ChapterData)("chapterlist-all.xml").Single().PositionMilliSec)
    End Sub

    <Fact>
    Public Sub RecordEditsAreSentAndTheServerListIsLoadedAndCachedForOffline()
        LogIn()
        WriteList("recordlist-latest.xml", New MainClass.RecordData() {})
        WriteList("recordlist-all.xml", {New MainClass.RecordData With {.ContentsID = 1002, .RecordStartMilliSec = 1000, .RecordEndMilliSec = 9000}})
        RunWorker(RecordListSyncWorker)
        RunWorker(RecordListLoadWorker)

        Assert.False(File.Exists(UserFile("recordlist-latest.xml")))
        Dim objRecord As MainClass.RecordData = RecordListSource.Single()
        Assert.Equal(1002L, objRecord.ContentsID)
        ' Loading records also fills ContentsList with the contents they refer to.
        Assert.True(ContentsList.ContainsKey(1002))

        objRecord.RecordEndMilliSec = 7000
        WriteList("recordlist-update.xml", {objRecord})
        RunWorker(RecordListSyncWorker)
        RunWorker(RecordListLoadWorker)

        Assert.False(File.Exists(UserFile("recordlist-update.xml")))
        Assert.Equal(7000.0, ReadList(Of MainClass.RecordData)("recordlist-all.xml").Single().RecordEndMilliSec)

        objServer.Stop()
        OfflineModeFlag = True
        ' ContentsList is emptied, so finding 1002 in it afterwards shows the offline load read
        ' recordlist-contents.xml.
        ContentsList.Clear()
        RunWorker(RecordListLoadWorker)
        Assert.Equal(7000.0, RecordListSource.Single().RecordEndMilliSec)
        Assert.True(ContentsList.ContainsKey(1002))

        ' Both cache files are needed
        File.Delete(UserFile("recordlist-contents.xml"))
        RunWorker(RecordListLoadWorker)
        Assert.Empty(RecordListSource)
    End Sub

    <Fact>
    Public Sub PendingFavouritesAreSentAndTheCachedListIsDropped()
        LogIn()
        WriteList("favoritelist-wait.xml", {New MainClass.FavoriteSetData With {.ContentsID = 1002, .Action = "ADD", .ModifyDate = "20240601000000"}})
        WriteList("favoritelist-all.xml", New MainClass.FavoriteData() {})
        RunWorker(FavoriteListSyncWorker)

        ' After a successful send, both the pending file and the cached full list are gone, and
        ' the server's own list, asked directly, holds 1002.
        Assert.False(File.Exists(UserFile("favoritelist-wait.xml")))
        Assert.False(File.Exists(UserFile("favoritelist-all.xml")))
        Dim objFavorites As MainClass.MoviePlayerGetFavoriteListResponse = Ask(Of MainClass.MoviePlayerGetFavoriteListResponse)("getfavoritelist", New MainClass.MoviePlayerGetFavoriteListRequest With {.DRMSessionUser = DRMSessionUser, .DRMSessionVars = DRMSessionVars})
        Assert.Equal(1002L, objFavorites.FavoriteList.Single().ContentsID)
    End Sub

    <Fact>
    Public Sub NewArrivalsCountFinishedDownloadsSinceTheLastCheckAndTheServersPages()
        LogIn()
        AddDownload(DRMSessionUser, 1001, "20240601000000")
        AddDownload(DRMSessionUser, 1002, "20240401000000")
        AddDownload("10000003", 1005, "20240601000000", MainClass.DownloadQueueStatus.Pause)
        ' Only 1001 counts for productlistdownload: it finished on 20240601, after the last check
        ' of 20240501, while 1002 finished earlier, on 20240401, and 1005 is paused.
        WriteList("pagelastcheckinfo-list.xml", {New MainClass.PageLastCheckInfo With {.PageName = "productlistdownload", .LastCheckDate = "20240501000000"}})
        RunWorker(DownloadListLoadWorker)
        RunWorker(NewArrivalsInfoLoadWorker)

        Assert.Equal(1L, GetNewArrivalsCount("productlistdownload"))
        ' taro's contracts but the adult one; the notices
        Assert.Equal(2L, GetNewArrivalsCount("productlistppv"))
        Assert.Equal(3L, GetNewArrivalsCount("informationpage"))
        ' Marking the page as checked now brings its count to 0.
        SetPageLastCheckInfo("informationpage")
        Assert.Equal(0L, GetNewArrivalsCount("informationpage"))

        ' Offline the other pages come from the cached answer; a cached download count is ignored
        Dim lobjCache As List(Of MainClass.NewArrivalsInfo) = ReadList(Of MainClass.NewArrivalsInfo)("newarrivalsinfo-list.xml").ToList
        ' This entry is put first with a count of 9 and a far-future check date, yet the download
        ' count stays 1 offline.
        lobjCache.Insert(0, New MainClass.NewArrivalsInfo With {.PageName = "productlistdownload", .NewArrivalsCount = 9, .CheckDate = "29990101000000"})
        WriteList("newarrivalsinfo-list.xml", lobjCache.ToArray)
        objServer.Stop()
        OfflineModeFlag = True
        RunWorker(NewArrivalsInfoLoadWorker)

        Assert.Equal(1L, GetNewArrivalsCount("productlistdownload"))
        Assert.Equal(2L, GetNewArrivalsCount("productlistppv"))
    End Sub
#End Region

#Region "Mistakes"
    <Fact>
    Public Sub WithoutASessionNoJobSendsOrLoadsAnything()
        ' Without LogIn, DRMSessionUser is empty and the server is down; each of the ten jobs must
        ' still finish with no error, as RunWorker asserts, and fill no list.
        objServer.Stop()
        For Each objWorker As BackgroundWorker In {ResumeListSyncWorker, DownloadListLoadWorker, ChapterListSyncWorker, ChapterListLoadWorker, RecordListSyncWorker,
                                                   RecordListLoadWorker, FavoriteListSyncWorker, MonthlyInfoLoadWorker, NewArrivalsInfoLoadWorker, ValidKeiyakuLoadWorker}
            RunWorker(objWorker)
        Next

        Assert.Empty(DownloadListSource)
        Assert.Empty(ValidKeiyakuSource)
        Assert.Empty(MonthlyInfoSource)
        Assert.Empty(RecordListSource)
        Assert.Empty(NewArrivalsInfoSource)
    End Sub

    <Fact>
    Public Sub WrongPasswordIsRefusedWithAMessage()
        ' Asked directly without LogIn; the server answers NG with a non-empty message.
        Dim objResponse As MainClass.MoviePlayerGetDRMSessionResponse = Ask(Of MainClass.MoviePlayerGetDRMSessionResponse)("getdrmsession", New MainClass.MoviePlayerGetDRMSessionRequest With {.Username = "taro", .Password = "wrong"})

        Assert.Equal("NG", objResponse.Status)
        Assert.NotEqual("", objResponse.Message)
    End Sub
#End Region

End Class
