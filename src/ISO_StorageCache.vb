' Answers Smooth Streaming cache lookups from local files. BeginRetrieve completes at once and
' carries only the request URL to EndRetrieve. EndRetrieve splits that URL into a numeric content
' id and folder names, builds a path on disk, and returns either the manifest or a media segment
' read fully into memory; otherwise it returns a 404 response. Persist calls complete immediately
' and never write anything. HasOnlyPlainSegments screens each URL piece before it is joined into a
' file path.
Imports Microsoft.Web.Media.SmoothStreaming
Imports System.IO.IsolatedStorage
Imports System.Text.RegularExpressions

Public Class ISO_StorageCache
    Implements ISmoothStreamingCache
    Private readBytes As Byte() = Nothing
    Private objFileStream As IO.FileStream = Nothing

    Public Sub CloseMedia(manifestUri As Uri) Implements ISmoothStreamingCache.CloseMedia
    End Sub
    Public Sub OpenMedia(manifestUri As Uri) Implements ISmoothStreamingCache.OpenMedia
    End Sub
    ''' <summary>
    ''' Completes synchronously with no response, so the URL string is the only state EndRetrieve
    ''' receives.
    ''' </summary>
    Public Function BeginRetrieve(request As CacheRequest, callback As AsyncCallback, state As Object) As IAsyncResult Implements ISmoothStreamingCache.BeginRetrieve
        Dim ar As New CacheAsyncResult()
        ar.strUrl = request.CanonicalUri.ToString()
        ar.Complete(Nothing, True)
        Return ar
    End Function
    Public Function EndRetrieve(ar As IAsyncResult) As CacheResponse Implements ISmoothStreamingCache.EndRetrieve
        ar.AsyncWaitHandle.WaitOne()
        Dim asyncResult = DirectCast(ar, CacheAsyncResult)
        Dim uri As New System.Uri(asyncResult.strUrl)
        Dim path As String = uri.AbsolutePath
        Dim id As Long
        Dim hdr As Net.WebHeaderCollection
        Dim mimetype As String
        Dim filepath As String
        Dim sourcefolder As String
        Dim sourcefile As String
        Dim streamingid As String
        ' For "/42/x/abc/video/stream.ismc" the segments are "42", "x", "abc", "video" and
        ' "stream.ismc"; the second segment is never read.
        Dim segments() As String = path.TrimStart("/"c).Split("/"c)
        If segments.Length < 5 Then
            Return New CacheResponse(0, Nothing, Nothing, Nothing, System.Net.HttpStatusCode.NotFound, "Not Found", DateTime.Now, True)
        End If
        ' CLng throws if the first segment is not numeric.
        id = CLng(segments(0))
        streamingid = segments(2)
        sourcefolder = segments(3)
        sourcefile = segments(4)
        ' Only the pieces joined into the path are screened; sourcefile is just compared against
        ' the manifest name.
        If Not HasOnlyPlainSegments(New String() {streamingid, sourcefolder}) Then
            Return New CacheResponse(0, Nothing, Nothing, Nothing, System.Net.HttpStatusCode.NotFound, "Not Found", DateTime.Now, True)
        End If
        ' With id 42 the folder becomes GetContentsPath(42) + "\contents\42\dash\abc\video".
        Dim contentPath As String = GetContentsPath(id) + "\contents\" + id.ToString()
        filepath = contentPath + "\dash\" + streamingid + "\" + sourcefolder
        hdr = New Net.WebHeaderCollection
        hdr.Item("Cache-Control") = "no-cache, no-store"
        hdr.Item("Pragma") = "no-cache"

        ' This 404 is returned unless one of the branches below finds an existing file.
        Dim retval As CacheResponse = New CacheResponse(0, Nothing, Nothing, Nothing, System.Net.HttpStatusCode.NotFound, "Not Found", DateTime.Now, True)

        If sourcefile = "stream.ismc" Then
            Dim manifestFile As String
            manifestFile = filepath + "\stream.ismc"
            mimetype = "application/dash+xml"
            If System.IO.File.Exists(manifestFile) = True Then
                Dim fileinfo As New IO.FileInfo(manifestFile)
                ' The whole file is copied into memory so the file handle can be closed before
                ' returning, and the position is reset so the reader starts at byte 0.
                Dim sr As IO.FileStream = IO.File.Open(manifestFile, IO.FileMode.Open, IO.FileAccess.Read)
                Dim bytes As New IO.MemoryStream()
                sr.CopyTo(bytes)
                bytes.Position = 0
                retval = New CacheResponse(fileinfo.Length, mimetype, hdr, bytes, System.Net.HttpStatusCode.OK, "OK", fileinfo.LastWriteTime, True)

                sr.Close()
                sr.Dispose()
                sr = Nothing
                fileinfo = Nothing
                GC.Collect()
            End If

        Else
            Dim param As String = ""
            ' Takes the first query item of the form param=..., for example
            ' "?param=fileno-3+fname-audio/seg1.m4s"; later param items are ignored.
            For Each queryItem As String In uri.Query.TrimStart("?"c).Split("&"c)
                Dim paramMatch = Regex.Match(queryItem, "^param=(.*)$")
                If paramMatch.Success Then
                    param = paramMatch.Groups(1).Value
                    Exit For
                End If
            Next

            If param <> "" Then
                Dim dic As New Dictionary(Of String, String)
                For Each item As String In param.Split("+"c)
                    ' Splits at the first hyphen only, so values may contain hyphens; a repeated
                    ' key keeps its last value.
                    Dim keyValue() As String = Split(item, "-", 2)
                    If Not dic.ContainsKey(keyValue(0)) Then dic.Add(keyValue(0), "")
                    dic(keyValue(0)) = keyValue(1)
                Next
                ' Only the presence of fileno is checked; fname alone decides which file is
                ' served.
                If dic.ContainsKey("fileno") AndAlso dic.ContainsKey("fname") Then
                    ' "audio/seg1.m4s" maps to the folder's "audio\seg1.m4s" and is served as
                    ' audio/mp4; any other first part is served as video/mp4.
                    Dim nameParts() As String = dic("fname").Split("/"c)
                    Dim segmentPath As String = filepath + "\" + String.Join("\", nameParts)
                    Dim mediamime As String = "video/mp4"
                    If nameParts(0) = "audio" Then mediamime = "audio/mp4"
                    ' The screening runs before File.Exists, so names containing separators,
                    ' colons or dot-only parts never reach the file system.
                    If HasOnlyPlainSegments(nameParts) AndAlso System.IO.File.Exists(segmentPath) = True Then
                        Dim fileinfo As New IO.FileInfo(segmentPath)
                        Dim sr As IO.FileStream = IO.File.Open(segmentPath, IO.FileMode.Open, IO.FileAccess.Read)
                        Dim bytes As New IO.MemoryStream()
                        sr.CopyTo(bytes)
                        bytes.Position = 0
                        retval = New CacheResponse(fileinfo.Length, mediamime, hdr, bytes, System.Net.HttpStatusCode.OK, "OK", fileinfo.LastWriteTime, True)

                        sr.Close()
                        sr.Dispose()
                        sr = Nothing
                        fileinfo = Nothing
                        GC.Collect()
                    End If


                End If
            End If


        End If
        Return retval

    End Function

    ''' <summary>
    ''' Hands the given response straight back through the async result; nothing is stored.
    ''' </summary>
    Public Function BeginPersist(request As CacheRequest, response As CacheResponse, callback As AsyncCallback, state As Object) As IAsyncResult Implements ISmoothStreamingCache.BeginPersist
        Dim ar As New CacheAsyncResult()
        ar.strUrl = request.CanonicalUri.ToString()
        ar.Complete(response, True)
        Return ar
    End Function

    Public Function EndPersist(ar As IAsyncResult) As Boolean Implements ISmoothStreamingCache.EndPersist
        ar.AsyncWaitHandle.WaitOne()
        ' Always reports that nothing was persisted.
        Return False
    End Function

    ''' <summary>
    ''' Rejects null, any piece made only of spaces and dots such as "." or "..", and any piece
    ''' containing a backslash, slash or colon; empty strings pass.
    ''' </summary>
    Private Shared Function HasOnlyPlainSegments(parts As String()) As Boolean
        For Each part As String In parts
            If part Is Nothing Then Return False
            If part <> "" AndAlso part.Trim(" "c, "."c) = "" Then Return False
            If part.IndexOfAny(New Char() {"\"c, "/"c, ":"c}) >= 0 Then Return False
        Next
        Return True
    End Function


End Class
