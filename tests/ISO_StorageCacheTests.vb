Imports System.IO
Imports Microsoft.Web.Media.SmoothStreaming
Imports Xunit

' MainModule's data folder and session are shared by every test, so none run in parallel.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' ISO_StorageCache answers the player's manifest and segment requests from the downloaded files.
''' </summary>
Public Class ISO_StorageCacheTests

    ''' <summary>
    ''' Each test gets a new temp data folder, the session user member1 with no related users, and
    ''' one downloaded stream folder holding a manifest, an audio segment in an audio subfolder and
    ''' a video segment. The URL path after the host, such as 123/dash/s1/v1, names the stream under
    ''' member1's contents, and segment files are named by the param query value.
    ''' </summary>
    Private ReadOnly strStreamPath As String

    Public Sub New()
        ' xUnit builds a new instance for each test, so the GUID gives each test its own folder.
        DataSavePath(0) = Path.Combine(Path.GetTempPath(), "lorvario-cache-" & Guid.NewGuid().ToString("N"))
        DRMSessionUser = "member1"
        RelateUserList.Clear()
        strStreamPath = DataSavePath(0) & "\member1\contents\123\dash\s1\v1"
        Directory.CreateDirectory(strStreamPath & "\audio")
        File.WriteAllText(strStreamPath & "\stream.ismc", "<SmoothStreamingMedia />")
        File.WriteAllText(strStreamPath & "\audio\seg1.mp4", "AUDIO")
        File.WriteAllText(strStreamPath & "\video1.mp4", "VIDEO")
    End Sub

    ''' <summary>
    ''' A new cache is made for each request, and EndRetrieve is called straight on BeginRetrieve's
    ''' result with no callback, so the answer is read synchronously.
    ''' </summary>
    Private Function Retrieve(strUrl As String) As CacheResponse
        Dim objCache As New ISO_StorageCache
        Dim objResult As IAsyncResult = objCache.BeginRetrieve(New CacheRequest(New Uri(strUrl)), Nothing, Nothing)
        Return objCache.EndRetrieve(objResult)
    End Function

    Private Function ReadBody(objResponse As CacheResponse) As String
        Return New StreamReader(objResponse.Response).ReadToEnd()
    End Function

    <Fact>
    Public Sub ManifestIsServedFromTheContentFolder()
        Dim objResponse As CacheResponse = Retrieve("http://localhost/123/dash/s1/v1/stream.ismc")

        Assert.Equal(Net.HttpStatusCode.OK, objResponse.StatusCode)
        Assert.Equal("application/dash+xml", objResponse.ContentType)
        Assert.Equal("<SmoothStreamingMedia />", ReadBody(objResponse))
    End Sub

    <Fact>
    Public Sub SegmentsAreFoundByTheirParamAndTypedByFolder()
        ' audio/seg1.mp4 lies in the audio folder and comes back as audio/mp4; video1.mp4 sits at
        ' the stream root and comes back as video/mp4.
        Dim objAudio As CacheResponse = Retrieve("http://localhost/123/dash/s1/v1/seg?param=fileno-1+fname-audio/seg1.mp4")
        Dim objVideo As CacheResponse = Retrieve("http://localhost/123/dash/s1/v1/seg?param=fileno-2+fname-video1.mp4")

        Assert.Equal("audio/mp4", objAudio.ContentType)
        Assert.Equal("AUDIO", ReadBody(objAudio))
        Assert.Equal("video/mp4", objVideo.ContentType)
        Assert.Equal("VIDEO", ReadBody(objVideo))
    End Sub

    ''' <summary>
    ''' 404 is expected for a path too short to name a stream, an absent v2 folder, a file name
    ''' climbing out with .., and a param without fileno.
    ''' </summary>
    <Theory>
    <InlineData("http://localhost/123/dash/stream.ismc")>
    <InlineData("http://localhost/123/dash/s1/v2/stream.ismc")>
    <InlineData("http://localhost/123/dash/s1/v1/seg?param=fileno-1+fname-../v1/video1.mp4")>
    <InlineData("http://localhost/123/dash/s1/v1/seg?param=fname-video1.mp4")>
    Public Sub ShortPathsMissingFilesAndDotSegmentsGet404(strUrl As String)
        Assert.Equal(Net.HttpStatusCode.NotFound, Retrieve(strUrl).StatusCode)
    End Sub

End Class
