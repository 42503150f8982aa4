' Defines the data shapes this player sends to and receives from its server, plus the objects its
' WPF views bind to, all nested inside MainClass. Most nested classes come in request/response
' pairs; the requests carry a session pair (DRMSessionUser with DRMSessionVars, or DRMSessionVers
' in a few classes) and the responses carry Status and Message. Several list entry types
' (KeiyakuData, MonthlyData, BookmarkData, FavoriteData, PlayHistoryData, DownloadData) each
' convert by a widening operator into ProductListData, so the different lists end up in one row
' type. DashManifest and its helper classes map a DASH MPD document through XmlSerializer
' attributes. The view-facing classes implement INotifyPropertyChanged and raise the event from
' every setter. ContentsListBoxItem also exposes DelegateCommand objects, created on first use,
' that forward to handler delegates which can be replaced at any time.
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Input
Imports System.Windows.Media.Imaging
Imports System.Xml.Serialization

''' <summary>
''' Has no members of its own and only holds nested types, so outside code names each one as
''' MainClass.X; ContentsListBoxItem.xs uses that form for its own return type.
''' </summary>
Public Class MainClass

#Region "共通設定クラス - MoviePlayerSettings"

    ''' <summary>
    ''' ムービープレーヤーの設定クラス
    ''' </summary>
    Public Class MoviePlayerSettings

        ''' <summary>
        ''' セキュリティパスコード（暗号化済み）
        ''' </summary>
        Public PassCodeSha256 As String = ""

        ''' <summary>
        ''' メインウインドウの上座標
        ''' </summary>
        Public MainWindowTop As Double = 0

        ''' <summary>
        ''' メインウインドウの左座標
        ''' </summary>
        Public MainWindowLeft As Double = 0

        ''' <summary>
        ''' メインウインドウの高さ
        ''' </summary>
        Public MainWindowHeight As Double = 0

        ''' <summary>
        ''' メインウインドウの幅
        ''' </summary>
        Public MainWindowWidth As Double = 0

    End Class


#End Region

#Region "ダウンロード一覧取得 - DownloadContentsList"

    ''' <summary>
    ''' ContentsID has no initializer, so a new instance holds Nothing rather than an empty array;
    ''' code that reads it must test for Nothing before using Length or looping.
    ''' </summary>
    Public Class DownloadContentsList
        Public ContentsID() As Long         '会員保有コンテンツ管理ID（複数配列）省略の場合全件ダウンロード処理を行う
    End Class

#End Region

#Region "ダウンロードリクエスト - MoviePlayerDownloadRequest"

    ''' <summary>
    ''' The identifiers, paths, modes and session values have no initializer and start as Nothing,
    ''' SiteKB starts at 0, and the five client-description strings start empty, so a partly filled
    ''' request mixes Nothing and empty values. ViewType and Mode are strings here, whereas
    ''' MoviePlayerGetMovieInfoRequest types ViewType as Integer, so a value copied between the two
    ''' needs a conversion.
    ''' </summary>
    Public Class MoviePlayerDownloadRequest
        Public ProductID As String                  '商品ID（必須）
        Public SiteKB As Integer                    'サイト区分
        Public ViewType As String                   'ビュータイプコード（必須）
        Public FileName As String                   'ファイル名（必須）
        Public TestMode As String                   'TestMode
        Public RequestURL As String                 'リクエストURL（必須）
        Public DLClient As String                   'DL Client（必須）
        Public PlayMode As String                   '再生モード（必須）
        Public ServerType As String                 'サーバタイプ（必須）
        Public Mode As String                       '処理モード（必須）
        Public DRMSessionUser As String              'DRMログインID（必須）
        Public DRMSessionVars As String              'DRMログインパスワード（必須）
        Public ApplicationID As String = ""         'アプリケーションID
        Public ApplicationVersion As String = ""    'アプリケーションバージョン
        Public OSPlatform As String = ""            'OSプラットホーム
        Public OSVersion As String = ""             'OSバージョン
        Public PluginVersion As String = ""         'プラグインバージョン
        Public DownloadMode As String               'ダウンロードモード
        ''' <summary>
        ''' SSLMode and SiteKB are the only Integer fields in this class; SSLMode starts at 0
        ''' through its initializer, and SiteKB starts at 0 as the Integer default.
        ''' </summary>
        Public SSLMode As Integer = 0               'SSLモード

    End Class

#End Region

#Region "ダウンロードレスポンス - MoviePlayerDownloadResponse"

    ''' <summary>
    ''' All three fields start as Nothing, so a reply that lacks DownloadPath leaves it Nothing, and
    ''' a caller must check before it uses the value.
    ''' </summary>
    Public Class MoviePlayerDownloadResponse
        Public Status As String                     'レスポンスステータス
        Public Message As String                    'レスポンスメッセージ
        Public DownloadPath As String               'ダウンロードパス（暗号化）

    End Class

#End Region

#Region "ムービー情報取得リクエスト - MoviePlayerGetMovieInfoRequest"

    ''' <summary>
    ''' ViewType, AdminTest and TempMode are Integer here and default to 0, so a value that is
    ''' missing cannot be told apart from an explicit 0. The session pair is spelled DRMSessionUser
    ''' and DRMSessionVers in this class, and anything that maps fields by name has to use that
    ''' exact spelling.
    ''' </summary>
    Public Class MoviePlayerGetMovieInfoRequest
        Public ProductID As String                  '商品ID（必須）
        Public SiteKB As Integer                    'サイト区分
        Public ViewType As Integer                  'ビュータイプコード（必須）
        Public FileType As String                   'ファイルタイプ
        Public StartFile As String                  '開始ファイル
        Public PlayMode As String                   'プレーヤーモード（必須）
        Public ServerType As String                 'サーバータイプ（必須）
        Public AdminTest As Integer                 '管理者テスト（必須）
        Public TempMode As Integer                  'DVDモード
        Public DRMSessionUser As String = ""        'DRMログインID（必須）
        Public DRMSessionVers As String = ""        'DRMログインパスワード（必須）
        Public ApplicationID As String = ""         'アプリケーションID
        Public ApplicationVersion As String = ""    'アプリケーションバージョン
        Public OSPlatform As String = ""            'OSプラットホーム
        Public OSVersion As String = ""             'OSバージョン
        Public PluginVersion As String = ""         'プラグインバージョン
    End Class

#End Region

#Region "ムービー情報取得リクエスト - MoviePlayerGetMovieInfoResponse"

    ''' <summary>
    ''' Groups the movie files into three bitrate tiers, each a label string plus an array of
    ''' MoviePlayerGetMovieInfoResponseFile. The arrays are initialized to Nothing, so a tier the
    ''' reply leaves out stays Nothing and must be checked before indexing. The preview thumbnails
    ''' are described by SmallPreviewStep, the SmallPreviewCountX by SmallPreviewCountY grid and the
    ''' SmallPreviewURL entries together.
    ''' </summary>
    Public Class MoviePlayerGetMovieInfoResponse
        Public Status As String                     'レスポンスステータス
        Public Message As String                    'レスポンスメッセージ
        ''' <summary>
        ''' SiteMemberID and the two session fields start empty, while Status, Message and
        ''' ContentsName start as Nothing, so different fields signal absence in different ways.
        ''' </summary>
        Public SiteMemberID As String = ""          'サイト会員ID
        Public DRMSessionUser As String = ""        'DRMログインID（暗号化）
        Public DRMSessionVers As String = ""        'DRMログインパスワード
        Public ContentsID As Long = 0               'コンテンツID
        Public ContentsName As String               'コンテンツ名
        Public LowBitrate As String                 '特殊ビットレート（SD_HQ、HD_720p、etc）
        Public LowMovieFiles() As MoviePlayerGetMovieInfoResponseFile = Nothing   '低ビットレート動画ファイル群

        Public MiddleBitrate As String              'ビットレート（SD_HQ、etc）
        Public MiddleMovieFiles() As MoviePlayerGetMovieInfoResponseFile = Nothing   '中ビットレート動画ファイル群

        Public HighBitrate As String                'ビットレート（SD_HQ、etc）
        Public HighMovieFiles() As MoviePlayerGetMovieInfoResponseFile = Nothing   '高ビットレート動画ファイル群

        ''' <summary>
        ''' The position is in milliseconds held as a Double; a resume point of one minute thirty
        ''' seconds is 90000.
        ''' </summary>
        Public ResumePosMilliSec As Double          'レジュームポジション
        ''' <summary>
        ''' Has no initializer, unlike the file arrays above, but still starts as Nothing, so
        ''' chapters must be null-checked just like the tiers.
        ''' </summary>
        Public MovieChapterList() As ChapterData    'チャプターデータ
        ''' <summary>
        ''' All three preview numbers start at 0, so a reply without preview data gives a 0 by 0
        ''' grid and a 0 step; any code that divides by them has to guard against zero.
        ''' </summary>
        Public SmallPreviewStep As Long = 0         'プレビュー画像 コマ間隔（コマ毎に秒を含む）
        Public SmallPreviewCountX As Long = 0       'プレビュー画像 横数
        Public SmallPreviewCountY As Long = 0       'プレビュー画像 縦数
        Public SmallPreviewURL() As MoviePlayerPreviewFile = Nothing   'プレビュー画像
    End Class

    'ムービーファイル情報
    Public Class MoviePlayerGetMovieInfoResponseFile
        ''' <summary>
        ''' FileSize is a Long byte count. Adding two files of 1500000000 and 1000000000 bytes gives
        ''' 2500000000, which is beyond Integer range, so any running total of these sizes also
        ''' needs a Long, as DownloadQueueItem.TotalBytes is.
        ''' </summary>
        Public Name As String           'ファイル名
        Public Sec As Long              '再生時間
        ''' <summary>
        ''' Start is Integer while Sec and FileSize are Long; all three default to 0.
        ''' </summary>
        Public Start As Integer         '連番開始番号
        Public FileSize As Long         'ファイルサイズ（バイト）
        Public DownloadURL As String    'ダウンロードURL
    End Class

#End Region

#Region "ムービー情報取得2 - MoviePlayerGetMovieTypeRequest/Response"
    ''' <summary>
    ''' Every field has an initializer, so a new instance holds empty strings and zeros and never
    ''' Nothing. SiteKB, AdminTest and TempMode are strings here, whereas
    ''' MoviePlayerGetMovieInfoRequest types them as Integer.
    ''' </summary>
    Public Class MoviePlayerGetMovieTypeRequest
        Public ProductID As String = ""   'コンテンツID（必須）
        Public ViewType As Integer = 0    'ビュータイプコード（必須）
        Public Quality As String = ""     'コンテンツ画質（必須）
        Public SampleFlag As Integer = 0  'オリジナルフラグ 1:オリジナル 0:サンプル
        Public BaseFile As String = ""    'ベースファイル名
        Public SiteKB As String = ""      'サイト区分
        Public PlayMode As String = ""    'プレーヤーモード
        Public ListType As String = ""    'リストタイプ
        Public AdminTest As String = ""   '管理者テスト
        Public TempMode As String = ""    'DVDモード
        Public DRMSessionUser As String = ""      'DRMログインID（必須）
        Public DRMSessionVars As String = ""      'DRMログインパスワード（必須）
        Public ApplicationID As String = ""                'アプリケーションID
        Public ApplicationVersion As String = ""           'アプリケーションバージョン
        Public OSPlatform As String = ""                   'OSプラットホーム
        Public OSVersion As String = ""                    'OSバージョン
        Public PluginVersion As String = ""                'プラグインバージョン
    End Class

    ''' <summary>
    ''' The XmlArray and XmlArrayItem attributes fix the wire names: chapters are read from a
    ''' MovieChapterList wrapper of ChapterData elements, and previews from a SmallPreviewURL
    ''' wrapper of MoviePlayerPreviewFile elements. Both lists are created by their initializers, so
    ''' they stay empty rather than Nothing when the wrapper is absent. The three bitrate info
    ''' objects have no initializer and remain Nothing when absent. ContentsID and ResumePosMilliSec
    ''' are strings here, unlike the numeric fields in MoviePlayerGetMovieInfoResponse, so callers
    ''' must parse them.
    ''' </summary>
    Public Class MoviePlayerGetMovieTypeResponse
        Public Status As String                            'レスポンスステータス
        Public Message As String                           'レスポンスメッセージ
        Public SiteMemberID As String                      'サイト会員ID
        Public ContentsID As String                        'コンテンツID
        Public ContentsName As String                      'コンテンツ名
        Public ResumePosMilliSec As String                 'レジュームポジション
        <XmlArray("MovieChapterList")>
        <XmlArrayItem("ChapterData")>
        Public MovieChapterList As New List(Of ChapterData)      'チャプターデータ
        Public LowBitrate As String = ""                   '特殊ビットレート（SD_HQ、HD_720p、etc）
        ''' <summary>
        ''' Each tier pairs a label string with a MoviePlayerBitrateInfo; check the info object for
        ''' Nothing before reading Streaming or Download from it.
        ''' </summary>
        Public LowBitrateInfo As MoviePlayerBitrateInfo    '低ビットレート情報
        Public MiddleBitrate As String = ""                'ビットレート（SD_HQ、etc）
        Public MiddleBitrateInfo As MoviePlayerBitrateInfo 'ビットレート情報
        Public HighBitrate As String = ""                  'ビットレート（SD_HQ、etc）
        Public HighBitrateInfo As MoviePlayerBitrateInfo   '特殊ビットレート（SD_HQ、HD_720p、etc）
        Public SmallPreviewStep As Long = 0                     'プレビュー画像 コマ間隔（コマ毎に秒を含む）
        Public SmallPreviewCountX As Long = 0                   'プレビュー画像 横数
        Public SmallPreviewCountY As Long = 0                   'プレビュー画像 縦数
        <XmlArray("SmallPreviewURL")>
        <XmlArrayItem("MoviePlayerPreviewFile")>
        Public SmallPreviewURL As New List(Of MoviePlayerPreviewFile)   'プレビュー画像
    End Class

    'プレビューサマリー情報クラス
    Public Class MoviePlayerPreviewSummary
        ''' <summary>
        ''' Holds the same grid numbers as the responses but lists MoviePlayerPreviewInfo items,
        ''' which have no URL field; the list starts empty through its initializer, so it is never
        ''' Nothing on a new instance.
        ''' </summary>
        Public SmallPreviewStep As Long = 0                     'プレビュー画像 コマ間隔（コマ毎に秒を含む）
        Public SmallPreviewCountX As Long = 0                   'プレビュー画像 横数
        Public SmallPreviewCountY As Long = 0                   'プレビュー画像 縦数
        Public SmallPreviewList As New List(Of MoviePlayerPreviewInfo)

    End Class

    'プレビュー情報クラス
    Public Class MoviePlayerPreviewInfo
        ''' <summary>
        ''' Has the same fields as MoviePlayerPreviewFile except URL, which is why the two widening
        ''' operators can copy field by field in both directions.
        ''' </summary>
        Public FileNo As String = ""             'ファイル番号
        ''' <summary>
        ''' FileSize is a Double here and in MoviePlayerPreviewFile, but a Long in the movie file
        ''' classes, so moving a size between the two families needs an explicit conversion.
        ''' </summary>
        Public FileSize As Double = 0            'ファイルサイズ
        Public Name As String = ""               '名前
        Public ImageNo As Long = 0                'イメージNo
        Public Count As Long = 0                 'コマ数
        Public Second As Long = 0                '秒数

        'プレビュー情報→ムービープレーヤープレビュークラスへ変換するために使用
        Public Shared Widening Operator CType(objSource As MoviePlayerPreviewInfo) As MoviePlayerPreviewFile
            ' Because this operator is Widening, VB applies it implicitly even under Option
            ' Strict, for example when an info item is assigned to a MoviePlayerPreviewFile
            ' variable. A fresh object is built on each call, so later edits to either object do
            ' not reach the other. URL keeps its empty default because the source has no URL. If
            ' the operator runs with a Nothing source, the first field read throws
            ' NullReferenceException.
            Dim objTarget As New MoviePlayerPreviewFile
            With objTarget
                .FileNo = objSource.FileNo
                .FileSize = objSource.FileSize
                .Name = objSource.Name
                .ImageNo = objSource.ImageNo
                .Count = objSource.Count
                .Second = objSource.Second
            End With
            Return objTarget
        End Operator

    End Class

    'ムービープレーヤー用プレビュークラス
    Public Class MoviePlayerPreviewFile
        ''' <summary>
        ''' This is the wire form of one preview image; SmallPreviewURL in
        ''' MoviePlayerGetMovieInfoResponse and MoviePlayerGetMovieTypeResponse holds these.
        ''' </summary>
        Public FileNo As String = ""             'ファイル番号
        Public FileSize As Double = 0            'ファイルサイズ
        Public Name As String = ""               '名前
        ''' <summary>
        ''' Only this class has URL. Converting to MoviePlayerPreviewInfo and back therefore returns
        ''' an object with an empty URL, even though every other field survives the round trip.
        ''' </summary>
        Public URL As String = ""                'プレビューURL
        Public ImageNo As Long = 0                'イメージNo
        Public Count As Long = 0                 'コマ数
        Public Second As Long = 0                '秒数

        'ムービープレーヤープレビュークラス→プレビュー情報クラスへ変換するために使用
        Public Shared Widening Operator CType(objSource As MoviePlayerPreviewFile) As MoviePlayerPreviewInfo
            ' Copies the six shared fields into a new MoviePlayerPreviewInfo and drops URL, which
            ' the target cannot hold; a Nothing source fails on the first field read, as in the
            ' reverse operator.
            Dim objTarget As New MoviePlayerPreviewInfo
            With objTarget
                .FileNo = objSource.FileNo
                .FileSize = objSource.FileSize
                .Name = objSource.Name
                .ImageNo = objSource.ImageNo
                .Count = objSource.Count
                .Second = objSource.Second
            End With
            Return objTarget
        End Operator

    End Class

    'ビットレート情報
    Public Class MoviePlayerBitrateInfo
        ''' <summary>
        ''' All three strings start as Nothing. BitrateListData keeps a reference to one of these,
        ''' so a chosen bitrate carries its streaming and download values together.
        ''' </summary>
        Public Streaming As String      'ビットレート(ストリーミング)
        Public Download As String       'ビットレート(ダウンロード)
        Public KeiyakuType As String    'チェック
    End Class

#End Region

#Region "ムービー情報取得3 - MoviePlayerGetMovieDetailRequest/Response"
    'リクエスト
    Public Class MoviePlayerGetMovieDetailRequest
        ''' <summary>
        ''' Has the same fields as MoviePlayerGetMovieTypeRequest plus DLType, and every field is
        ''' initialized, so no value starts as Nothing.
        ''' </summary>
        Public ProductID As String = ""   'コンテンツID（必須）
        Public ViewType As Integer = 0    'ビュータイプコード（必須）
        Public Quality As String = ""     'コンテンツ画質（必須）
        Public SampleFlag As Integer = 0  'オリジナルフラグ 1:オリジナル 0:サンプル
        Public BaseFile As String = ""    'ベースファイル名
        Public DLType As String = ""      'ビットレート区分（低ビットレート・中ビットレート・高ビットレート）
        Public SiteKB As String = ""      'サイト区分
        Public PlayMode As String = ""    'プレーヤーモード
        Public ListType As String = ""    'リストタイプ
        Public AdminTest As String = ""   '管理者テスト
        Public TempMode As String = ""    'DVDモード
        Public DRMSessionUser As String = ""      'DRMログインID（必須）
        Public DRMSessionVars As String = ""      'DRMログインパスワード（必須）
        Public ApplicationID As String = ""                'アプリケーションID
        Public ApplicationVersion As String = ""           'アプリケーションバージョン
        Public OSPlatform As String = ""                   'OSプラットホーム
        Public OSVersion As String = ""                    'OSバージョン
        Public PluginVersion As String = ""                'プラグインバージョン

    End Class

    ''' <summary>
    ''' Each tier list reads elements named MoviePlayerGetMovieDetailResponseFile into
    ''' MoviePlayerMovieFileInfo objects. Renaming the class leaves the wire format unchanged, while
    ''' editing an XmlArrayItem string changes it. The lists have no initializer: a tier whose
    ''' wrapper element is missing stays Nothing, while a wrapper that is present but empty yields
    ''' an empty list.
    ''' </summary>
    Public Class MoviePlayerGetMovieDetailResponse
        Public Status As String         'レスポンスステータス
        Public Message As String        'レスポンスメッセージ
        Public SiteMemberID As String   'サイト会員ID
        Public ContentsID As String     'コンテンツID
        <XmlArray("LowMovieFiles")>
        <XmlArrayItem("MoviePlayerGetMovieDetailResponseFile")>
        Public LowMovieFiles As List(Of MoviePlayerMovieFileInfo)   '低ビットレート 動画ファイル群
        <XmlArray("MiddleMovieFiles")>
        <XmlArrayItem("MoviePlayerGetMovieDetailResponseFile")>
        Public MiddleMovieFiles As List(Of MoviePlayerMovieFileInfo) '中ビットレート 動画ファイル群
        <XmlArray("HighMovieFiles")>
        <XmlArrayItem("MoviePlayerGetMovieDetailResponseFile")>
        Public HighMovieFiles As List(Of MoviePlayerMovieFileInfo)   '高ビットレート 動画ファイル群
    End Class

    ''' <summary>
    ''' Matches MoviePlayerGetMovieInfoResponseFile without Start and DownloadURL; no conversion
    ''' between the two is defined in this file, so moving data between them is done field by field.
    ''' </summary>
    Public Class MoviePlayerMovieFileInfo
        Public Name As String          'ファイル名
        Public Sec As Long             '再生時間
        Public FileSize As Long        'ファイルサイズ（バイト）

    End Class
#End Region

#Region "DASH Licenseカスタムデータ・セッション"

    ''' <summary>
    ''' Every field starts as an empty string, so a reply missing a field gives an empty value
    ''' rather than Nothing.
    ''' </summary>
    Public Class MoviePlayerGetDashSessionResponse
        Public Status As String = ""          'ステータス（OK or NG）
        Public Message As String = ""         'メッセージ
        Public SessionID As String = ""       '暗号化前のセッションID
        Public StreamDomain As String = ""    'Streamドメイン

    End Class

#End Region

#Region "ムービープレーヤー連携情報 - MoviePlayerHelper"

    ''' <summary>
    ''' Fields default to empty strings and 0. Command is free text, and this class defines no set
    ''' of allowed values for it.
    ''' </summary>
    Public Class MoviePlayerHelper
        Public Command As String = ""       'コマンド
        Public ProductID As String = ""     'コンテンツID
        Public ViewType As Integer = 0      'ビュータイプ
        Public Quality As String = ""       '画質
        Public FileType As String = ""      'ファイルタイプ
    End Class

#End Region

#Region "楽天ログインURL取得リクエスト - MoviePlayerGetRakutenLoginURLRequest"

    ''' <summary>
    ''' Carries only client-description fields, each defaulting to an empty string; unlike most
    ''' requests here, it has no session pair.
    ''' </summary>
    Public Class MoviePlayerGetRakutenLoginURLRequest
        Public ApplicationID As String = ""         'アプリケーションID
        Public ApplicationVersion As String = ""    'アプリケーションバージョン
        Public OSPlatform As String = ""            'OSプラットホーム
        Public OSVersion As String = ""             'OSバージョン
        Public PluginVersion As String = ""         'プラグインバージョン

    End Class

#End Region

#Region "楽天ログインURL取得レスポンス - MoviePlayerGetRakutenLoginURLResponse"

    ''' <summary>
    ''' Status has no initializer and starts as Nothing, while the URL starts empty, so a caller
    ''' should test Status before it uses the URL.
    ''' </summary>
    Public Class MoviePlayerGetRakutenLoginURLResponse
        Public Status As String                         'レスポンスステータス
        Public RakutenLoginURL As String = ""           '楽天サイトログインURL
    End Class

#End Region

#Region "コンテンツデータ - ContentsData"

    ''' <summary>
    ''' Describes one content item and is returned in the ContentsList array of the list responses,
    ''' next to the list-specific entries. Both carry ContentsID, the field that pairs an entry with
    ''' its ContentsData.
    ''' </summary>
    Public Class ContentsData
        Public ContentsID As Long                   'コンテンツID
        Public ProductID As String = ""             '商品ID
        ''' <summary>
        ''' SiteKB and AdultFlag have no initializer and start at 0 as Integers, so a missing flag
        ''' reads the same as an explicit 0.
        ''' </summary>
        Public SiteKB As Integer                    'サイト区分
        Public MonthPID As String = ""              '商品ID（月額）
        Public ContentsName As String = ""          'コンテンツ名
        Public ImageURL As String = ""              '画像URL
        ''' <summary>
        ''' Both image sizes start at 0, so any layout that scales by ImageWidth divided by
        ''' ImageHeight must guard against a division by zero when a reply leaves them out.
        ''' </summary>
        Public ImageWidth As Long = 0               '画像幅（像素）
        Public ImageHeight As Long = 0              '画像高（像素）
        Public CategoryID As String = ""            'カテゴリID
        Public CategoryName As String = ""          'カテゴリ名
        Public AdultFlag As Integer                 'アダルトフラグ
        Public FavoriteListAddDate As String = ""   'お気に入り一覧追加日時
        Public ContentsURL As String = ""           'コンテンツURL
        Public ContentsMonthURL As String = ""      'コンテンツURL（月額）

    End Class

#End Region

#Region "商品一覧データ - ProductListData"

    ''' <summary>
    ''' This is the common row type that the six list entry classes convert into. Each source fills
    ''' only the fields it has, so the values in a row depend on where it came from. For example, a
    ''' row built from MonthlyData always has an empty KeiyakuID and a ViewType of 0.
    ''' </summary>
    Public Class ProductListData
        Public ContentsID As Long = 0                   'コンテンツID
        ''' <summary>
        ''' Only the BookmarkData and PlayHistoryData operators copy SiteKB; rows from the other
        ''' sources keep 0.
        ''' </summary>
        Public SiteKB As Integer                        'サイト区分
        ''' <summary>
        ''' The BookmarkData, FavoriteData and PlayHistoryData operators copy ViewType; rows from
        ''' KeiyakuData, MonthlyData and DownloadData keep 0.
        ''' </summary>
        Public ViewType As Integer = 0                  'ビュータイプコード
        Public KeiyakuID As String = ""                 '契約ID
        Public ProductTypeID As Long = 0                '商品タイプID
        ''' <summary>
        ''' ProductTypeName has no initializer, unlike its neighbours, so a row from MonthlyData
        ''' leaves it Nothing rather than empty.
        ''' </summary>
        Public ProductTypeName As String                '商品タイプ名
        Public OpenDate As String = ""                  '公開開始日
        Public DownloadLimitDate As String = ""         'ダウンロード期限日時
        Public RactDay As String = ""                   '課金開始日
        Public UnSubdate As String = ""                 '課金停止日
        ''' <summary>
        ''' Rows from MonthlyData and DownloadData keep this empty, because neither source has the
        ''' field.
        ''' </summary>
        Public PlayLimitDate As String = ""             '視聴期限日
        Public DownloadType As String = ""              'ダウンロード種別
        ''' <summary>
        ''' Each of the three dates below LastPlayDate is filled by exactly one operator:
        ''' LastPlayDate by PlayHistoryData, FavoriteListAddDate by FavoriteData and
        ''' BookmarkListAddDate by BookmarkData.
        ''' </summary>
        Public LastPlayDate As String = ""              '最終視聴日時
        Public FavoriteListAddDate As String = ""       'お気に入り一覧追加日時
        Public BookmarkListAddDate As String = ""       'ブックマークリスト追加日時
        ''' <summary>
        ''' Only the DownloadData operator copies SalesType, DownloadDate and Quality; rows from the
        ''' other sources keep 0 or an empty string.
        ''' </summary>
        Public SalesType As Integer = 0                 '販売方法
        Public DownloadDate As String = ""              'ダウンロード日時
        Public Quality As String = ""                   'エントリー画質
        ''' <summary>
        ''' Defaults to Waiting, and only the DownloadData operator overwrites it, so a row from any
        ''' other list always reports Waiting.
        ''' </summary>
        Public QueueStatus As DownloadQueueStatus = DownloadQueueStatus.Waiting   'ダウンロード状態
    End Class

#End Region

#Region "商品数取得リクエスト - MoviePlayerGetProductCountRequest"

    ''' <summary>
    ''' The four query strings start as Nothing while the session pair starts empty, so this request
    ''' mixes the two kinds of blank value.
    ''' </summary>
    Public Class MoviePlayerGetProductCountRequest
        Public ListType As String                   'リストタイプ
        Public SalesType As String                  '販売区分
        Public MonthlyID As String                  '月額ID
        Public SearchWord As String                 '検索キーワード
        Public DRMSessionUser As String = ""        'DRMログインID
        Public DRMSessionVars As String = ""        'DRMログインパスワード
    End Class

#End Region

#Region "商品数取得レスポンス - MoviePlayerGetProductCountResponse"

    ''' <summary>
    ''' The three counts are Longs that default to 0, so a reply missing one reads as an empty list
    ''' of that kind.
    ''' </summary>
    Public Class MoviePlayerGetProductCountResponse
        Public Status As String                     'レスポンスステータス
        Public Message As String                    'レスポンスメッセージ
        Public ItemCountPPV As Long                 '商品リスト数（PPV）
        Public ItemCountMonthly As Long             '商品リスト数（月額）
        Public ItemCountBookmarkList As Long        'ブックマークリスト数
    End Class

#End Region

#Region "商品リスト取得リクエスト - MoviePlayerGetProductListRequest"

    ''' <summary>
    ''' Every string, including the session pair, starts as Nothing, and Offset, Limit and DigiOnly
    ''' start at 0. This differs from MoviePlayerGetProductCountRequest, where the session pair
    ''' starts empty.
    ''' </summary>
    Public Class MoviePlayerGetProductListRequest
        Public Offset As Long                       'オフセット
        Public Limit As Long                        'リミット数
        Public Sort As String                       'ソート項目
        Public Order As String                      '並び順
        Public ListType As String                   'リストタイプ
        Public DigiOnly As Integer                  'デジタル本屋買上フラグ
        Public SearchWord As String                 '検索キーワード
        Public ProductID As String                  '商品ID
        Public DRMSessionUser As String             'DRMログインID
        Public DRMSessionVars As String             'DRMログインパスワード
    End Class

#End Region

#Region "商品リスト取得レスポンス - MoviePlayerGetProductListResponse"

    ''' <summary>
    ''' ListItemCount is sent apart from the two arrays, so it can differ from either array's
    ''' Length; both arrays start as Nothing.
    ''' </summary>
    Public Class MoviePlayerGetProductListResponse
        Public Status As String                     'レスポンスステータス
        Public Message As String                    'レスポンスメッセージ
        Public ListItemCount As Long                'リスト件数
        Public KeiyakuList() As KeiyakuData         '契約データ
        Public ContentsList() As ContentsData       'コンテンツデータ

    End Class

#End Region

#Region "契約データ - KeiyakuData"

    ''' <summary>
    ''' This is a contract entry from the product list. Of the fields below, KeiyakuID and the dates
    ''' start empty, while ContentsID and ProductTypeID start at 0 and ProductTypeName starts as
    ''' Nothing.
    ''' </summary>
    Public Class KeiyakuData
        Public KeiyakuID As String = ""             '契約ID
        Public ContentsID As Long                   'コンテンツID
        Public ProductTypeID As Long                '商品タイプID
        Public ProductTypeName As String            '商品タイプ名
        Public OpenDate As String = ""              '公開開始日時
        Public DownloadLimitDate As String = ""     'ダウンロード期限日時
        Public RactDay As String = ""               '課金対象日時
        Public UnSubdate As String = ""             '課金取消日時
        Public PlayLimitDate As String = ""         '視聴期限日時
        Public DownloadType As String = ""          'ダウンロード種別

        ''' <summary>
        ''' Copies the contract and date fields into a new ProductListData; SiteKB, ViewType,
        ''' SalesType, Quality and the list-add dates keep their defaults, and QueueStatus stays
        ''' Waiting. For example, an entry with ContentsID 123 becomes a row with ContentsID 123,
        ''' SiteKB 0 and ViewType 0. A Nothing source throws on the first field read.
        ''' </summary>
        Public Shared Widening Operator CType(objSource As KeiyakuData) As ProductListData
            Dim objTarget As New ProductListData
            With objTarget
                .ContentsID = objSource.ContentsID
                .KeiyakuID = objSource.KeiyakuID
                .ProductTypeID = objSource.ProductTypeID
                .ProductTypeName = objSource.ProductTypeName
                .OpenDate = objSource.OpenDate
                .DownloadLimitDate = objSource.DownloadLimitDate
                .RactDay = objSource.RactDay
                .UnSubdate = objSource.UnSubdate
                .PlayLimitDate = objSource.PlayLimitDate
                .DownloadType = objSource.DownloadType
            End With
            Return objTarget
        End Operator

    End Class

#End Region

#Region "有効な契約一覧取得リクエスト - MoviePlayerGetValidKeiyakuListRequest"

    ''' <summary>
    ''' ValidateContentsList has no initializer, so the caller sets it before sending; each element
    ''' carries only a ContentsID.
    ''' </summary>
    Public Class MoviePlayerGetValidKeiyakuListRequest
        Public ListType As String                           'リストタイプ
        Public DRMSessionUser As String                      'DRMログインID
        Public DRMSessionVars As String                      'DRMログインパスワード
        Public ValidateContentsList() As ValidateContentsData 'ダウンロード状態検証用コンテンツデータ

    End Class

#End Region

#Region "有効な契約一覧取得レスポンス - MoviePlayerGetValidKeiyakuListResponse"

    ''' <summary>
    ''' ValidKeiyakuList starts as Nothing, and Status and Message have no defaults either.
    ''' </summary>
    Public Class MoviePlayerGetValidKeiyakuListResponse
        Public Status As String                     'レスポンスステータス
        Public Message As String                    'レスポンスメッセージ
        Public ValidKeiyakuList() As ValidKeiyakuData   '有効な契約一覧

    End Class

#End Region

#Region "ダウンロード状態検証用コンテンツデータ - ValidateContentsData"

    ''' <summary>
    ''' Holds a single ContentsID that defaults to 0, so an element left unset sends 0.
    ''' </summary>
    Public Class ValidateContentsData
        Public ContentsID As Long                   'コンテンツID

    End Class

#End Region

#Region "有効な契約データ - ValidKeiyakuData"

    ''' <summary>
    ''' SalesType is a Long here, while DownloadData and ProductListData use Integer; copying it
    ''' across is a narrowing conversion, and a value outside Integer range throws
    ''' OverflowException. No widening operator to ProductListData is defined for this class.
    ''' </summary>
    Public Class ValidKeiyakuData
        Public ContentsID As Long                   'コンテンツID
        Public SalesType As Long                    '販売方法
        Public KeiyakuID As String = ""             '契約ID
        Public ProductTypeID As Long                '商品タイプID
        Public ProductTypeName As String            '商品タイプ名
        Public OpenDate As String = ""              '公開開始日時
        Public DownloadLimitDate As String = ""     'ダウンロード期限日時
        Public RactDay As String = ""               '課金対象日時
        Public UnSubdate As String = ""             '課金取消日時
        Public PlayLimitDate As String = ""         '視聴期限日時
        Public DownloadType As String = ""          'ダウンロード種別
        ''' <summary>
        ''' This is the only entry class besides FavoriteData that carries FavoriteListAddDate, and
        ''' unlike FavoriteData it has no operator that moves it into a row.
        ''' </summary>
        Public FavoriteListAddDate As String = ""   'お気に入り一覧追加日時
    End Class

#End Region

#Region "月額リスト取得リクエスト - MoviePlayerGetMonthlyListRequest"

    ''' <summary>
    ''' Same shape as MoviePlayerGetProductListRequest, except that MonthlyID takes the place of
    ''' ProductID; the strings again start as Nothing.
    ''' </summary>
    Public Class MoviePlayerGetMonthlyListRequest
        Public Offset As Long                       'オフセット
        Public Limit As Long                        'リミット数
        Public Sort As String                       'ソート項目
        Public Order As String                      '並び順
        Public ListType As String                   'リストタイプ
        Public DigiOnly As Integer                  'デジタル本屋買上フラグ
        Public MonthlyID As String                  '月額ID
        Public SearchWord As String                 '検索キーワード
        Public DRMSessionUser As String             'DRMログインID
        Public DRMSessionVars As String             'DRMログインパスワード
    End Class

#End Region

#Region "月額リスト取得レスポンス - MoviePlayerGetMonthlyListResponse"

    ''' <summary>
    ''' MonthlyList and ContentsList are separate arrays that both start as Nothing; entries in them
    ''' share ContentsID.
    ''' </summary>
    Public Class MoviePlayerGetMonthlyListResponse
        Public Status As String                     'レスポンスステータス
        Public Message As String                    'レスポンスメッセージ
        Public ListItemCount As Long                'リスト件数
        Public MonthlyList() As MonthlyData         '月額データ
        Public ContentsList() As ContentsData       'コンテンツデータ

    End Class

#End Region

#Region "月額データ - MonthlyData"

    ''' <summary>
    ''' Carries dates and DownloadType but no contract or product type fields, so conversion leaves
    ''' those at their defaults.
    ''' </summary>
    Public Class MonthlyData
        Public ContentsID As Long                   'コンテンツID
        Public OpenDate As String = ""              '公開開始日時
        Public DownloadLimitDate As String = ""     'ダウンロード期限日時
        Public RactDay As String = ""               '課金対象日時
        Public UnSubdate As String = ""             '課金取消日時
        Public DownloadType As String = ""          'ダウンロード種別

        ''' <summary>
        ''' Fills only ContentsID, the four dates and DownloadType. KeiyakuID and PlayLimitDate stay
        ''' empty, ProductTypeID stays 0 and ProductTypeName stays Nothing, so code that groups rows
        ''' by contract sees every monthly row under the same empty KeiyakuID.
        ''' </summary>
        Public Shared Widening Operator CType(objSource As MonthlyData) As ProductListData
            Dim objTarget As New ProductListData
            With objTarget
                .ContentsID = objSource.ContentsID
                .OpenDate = objSource.OpenDate
                .DownloadLimitDate = objSource.DownloadLimitDate
                .RactDay = objSource.RactDay
                .UnSubdate = objSource.UnSubdate
                .DownloadType = objSource.DownloadType
            End With
            Return objTarget
        End Operator

    End Class

#End Region

#Region "ブックマークリスト取得リクエスト - MoviePlayerGetBookmarkListRequest"

    ''' <summary>
    ''' Same shape as the product list request, without ProductID; the strings start as Nothing.
    ''' </summary>
    Public Class MoviePlayerGetBookmarkListRequest
        Public Offset As Long                       'オフセット
        Public Limit As Long                        'リミット数
        Public Sort As String                       'ソート項目
        Public Order As String                      '並び順
        Public ListType As String                   'リストタイプ
        Public DigiOnly As Integer                  'デジタル本屋買上フラグ
        Public SearchWord As String                 '検索キーワード
        Public DRMSessionUser As String             'DRMログインID
        Public DRMSessionVars As String             'DRMログインパスワード
    End Class

#End Region

#Region "ブックマークリスト取得レスポンス - MoviePlayerGetBookmarkListResponse"

    ''' <summary>
    ''' ListItemCount, BookmarkList and ContentsList come back together; both arrays start as
    ''' Nothing.
    ''' </summary>
    Public Class MoviePlayerGetBookmarkListResponse
        Public Status As String                     'レスポンスステータス
        Public Message As String                    'レスポンスメッセージ
        Public ListItemCount As Long                'リスト件数
        Public BookmarkList() As BookmarkData       'ブックマークデータ
        Public ContentsList() As ContentsData       'コンテンツデータ

    End Class

#End Region

#Region "ブックマークデータ - BookmarkData"

    ''' <summary>
    ''' Every field here has a field of the same name in ProductListData, so this is the one entry
    ''' class whose conversion loses nothing.
    ''' </summary>
    Public Class BookmarkData
        Public ContentsID As Long                       'コンテンツID
        Public SiteKB As Integer                        'サイト区分
        Public ViewType As Integer = 0                  'ビュータイプコード
        Public KeiyakuID As String = ""                 '契約ID
        Public ProductTypeID As Long                    '商品タイプID
        Public ProductTypeName As String                '商品タイプ名
        Public OpenDate As String = ""                  '公開開始日時
        Public DownloadLimitDate As String = ""         'ダウンロード期限日時
        Public RactDay As String = ""                   '課金対象日時
        Public UnSubdate As String = ""                 '課金取消日時
        Public PlayLimitDate As String = ""             '視聴期限日時
        Public DownloadType As String = ""              'ダウンロード種別
        Public BookmarkListAddDate As String = ""       'ブックマークリスト追加日時

        ''' <summary>
        ''' Copies all thirteen fields of BookmarkData into a new row, leaving only SalesType, the
        ''' other list dates, Quality and QueueStatus at their defaults.
        ''' </summary>
        Public Shared Widening Operator CType(objSource As BookmarkData) As ProductListData
            Dim objTarget As New ProductListData
            With objTarget
                .ContentsID = objSource.ContentsID
                .SiteKB = objSource.SiteKB
                .ViewType = objSource.ViewType
                .KeiyakuID = objSource.KeiyakuID
                .ProductTypeID = objSource.ProductTypeID
                .ProductTypeName = objSource.ProductTypeName
                .OpenDate = objSource.OpenDate
                .DownloadLimitDate = objSource.DownloadLimitDate
                .RactDay = objSource.RactDay
                .UnSubdate = objSource.UnSubdate
                .PlayLimitDate = objSource.PlayLimitDate
                .DownloadType = objSource.DownloadType
                .BookmarkListAddDate = objSource.BookmarkListAddDate
            End With
            Return objTarget
        End Operator

    End Class

#End Region

#Region "ブックマーク削除リクエスト - MoviePlayerDeleteBookmarkRequest"

    ''' <summary>
    ''' DeleteList sends whole BookmarkData objects rather than bare IDs, so each entry carries
    ''' every field it was loaded with.
    ''' </summary>
    Public Class MoviePlayerDeleteBookmarkRequest
        Public DRMSessionUser As String             'DRMログインID
        Public DRMSessionVars As String             'DRMログインパスワード
        Public DeleteList() As BookmarkData         '削除リスト
    End Class

#End Region

#Region "ブックマーク削除レスポンス - MoviePlayerDeleteBookmarkResponse"

    ''' <summary>
    ''' Status and Message start as Nothing, as in the other delete and clear responses.
    ''' </summary>
    Public Class MoviePlayerDeleteBookmarkResponse
        Public Status As String                     'レスポンスステータス
        Public Message As String                    'レスポンスメッセージ
    End Class

#End Region

#Region "ダウンロードリスト取得リクエスト - MoviePlayerGetDownloadListRequest"

    ''' <summary>
    ''' TargetContentsList starts as Nothing; each element carries only a ContentsID.
    ''' </summary>
    Public Class MoviePlayerGetDownloadListRequest
        Public ListType As String                           'リストタイプ
        Public SearchWord As String                         '検索キーワード
        Public DRMSessionUser As String                      'DRMログインID
        Public DRMSessionVars As String                      'DRMログインパスワード
        Public TargetContentsList() As TargetContentsData     '対象コンテンツデータ

    End Class

#End Region

#Region "ダウンロードリスト取得レスポンス - MoviePlayerGetDownloadListResponse"

    ''' <summary>
    ''' DownloadList starts as Nothing when the reply has none.
    ''' </summary>
    Public Class MoviePlayerGetDownloadListResponse
        Public Status As String             'レスポンスステータス
        Public Message As String            'レスポンスメッセージ
        Public DownloadList() As DownloadData   '購入コンテンツ

    End Class

#End Region

#Region "対象コンテンツデータ - TargetContentsData"

    ''' <summary>
    ''' Holds a single ContentsID that defaults to 0.
    ''' </summary>
    Public Class TargetContentsData
        Public ContentsID As Long               'コンテンツID

    End Class

#End Region

#Region "ダウンロードデータ - DownloadData"

    ''' <summary>
    ''' Unlike the other entry classes, this one carries QueueStatus and Quality, so download state
    ''' can travel into a ProductListData row.
    ''' </summary>
    Public Class DownloadData
        Public ContentsID As Long                       'コンテンツID
        Public SalesType As Integer = 0                 '販売方法
        Public KeiyakuID As String = ""                 '契約ID
        Public ProductTypeID As Long                    '商品タイプID
        Public ProductTypeName As String                '商品タイプ名
        Public OpenDate As String = ""                  '公開開始日時
        Public DownloadLimitDate As String = ""         'ダウンロード期限日時
        Public RactDay As String = ""                   '課金対象日時
        Public UnSubdate As String = ""                 '課金取消日時
        Public DownloadType As String = ""              'ダウンロード種別
        Public DownloadDate As String = ""              'ダウンロード日時
        ''' <summary>
        ''' Quality has no initializer and starts as Nothing, while the other strings in this class
        ''' start empty.
        ''' </summary>
        Public Quality As String                        'ダウンロード画質
        Public QueueStatus As DownloadQueueStatus = DownloadQueueStatus.Waiting   'ダウンロード状態

        ''' <summary>
        ''' Copies all thirteen fields of DownloadData; because this class has no SiteKB, ViewType
        ''' or PlayLimitDate, those stay at 0 or empty in the resulting row.
        ''' </summary>
        Public Shared Widening Operator CType(objSource As DownloadData) As ProductListData
            Dim objTarget As New ProductListData
            With objTarget
                .ContentsID = objSource.ContentsID
                .SalesType = objSource.SalesType
                .KeiyakuID = objSource.KeiyakuID
                .ProductTypeID = objSource.ProductTypeID
                .ProductTypeName = objSource.ProductTypeName
                .OpenDate = objSource.OpenDate
                .DownloadLimitDate = objSource.DownloadLimitDate
                .RactDay = objSource.RactDay
                .UnSubdate = objSource.UnSubdate
                .DownloadType = objSource.DownloadType
                .DownloadDate = objSource.DownloadDate
                .Quality = objSource.Quality
                .QueueStatus = objSource.QueueStatus
            End With
            Return objTarget
        End Operator

    End Class

#End Region

#Region "月額情報一覧取得リクエスト - MoviePlayerGetMonthlyInfoListRequest"

    ''' <summary>
    ''' DigiOnly defaults to 0 and the session pair to Nothing.
    ''' </summary>
    Public Class MoviePlayerGetMonthlyInfoListRequest
        Public DigiOnly As Integer                      'デジタル本屋買上フラグ
        Public DRMSessionUser As String                  'DRMログインID
        Public DRMSessionVars As String                  'DRMログインパスワード
    End Class

#End Region

#Region "月額情報一覧取得リクエスト - MoviePlayerGetMonthlyInfoListResponse"

    ''' <summary>
    ''' MonthlyInfoList starts as Nothing.
    ''' </summary>
    Public Class MoviePlayerGetMonthlyInfoListResponse
        Public Status As String                         'レスポンスステータス
        Public Message As String                        'レスポンスメッセージ
        Public MonthlyInfoList() As MonthlyInfoData     '月額情報

    End Class

#End Region

#Region "月額情報データ - MonthlyInfoData"

    ''' <summary>
    ''' MonthlyID and MonthlyName start as Nothing, while the two dates start empty.
    ''' </summary>
    Public Class MonthlyInfoData
        Public MonthlyID As String                  '月額ID
        Public MonthlyName As String                '月額名
        Public RactDay As String = ""               '課金開始日
        Public UnSubdate As String = ""             '課金停止日
    End Class

#End Region

#Region "レジューム位置取得リクエスト - MoviePlayerGetResumePosRequest"

    ''' <summary>
    ''' ContentsID and SampleFlag default to 0, so a request missing either refers to ContentsID 0
    ''' with SampleFlag 0.
    ''' </summary>
    Public Class MoviePlayerGetResumePosRequest
        Public ProductID As String                  '商品ID
        Public ContentsID As Long                   'コンテンツID
        Public SampleFlag As Integer                'サンプルフラグ
        Public DRMSessionUser As String              'DRMログインID
        Public DRMSessionVars As String              'DRMログインパスワード
    End Class

#End Region

#Region "レジューム位置取得レスポンス - MoviePlayerGetResumePosResponse"

    ''' <summary>
    ''' PositionMilliSec is a Double in milliseconds and defaults to 0, which is also the start of
    ''' the movie.
    ''' </summary>
    Public Class MoviePlayerGetResumePosResponse
        Public Status As String                     'レスポンスステータス
        Public Message As String                    'レスポンスメッセージ
        Public PositionMilliSec As Double           'レジューム位置（ミリ秒）
    End Class

#End Region

#Region "レジューム位置設定リクエスト - MoviePlayerSetResumePosRequest"

    ''' <summary>
    ''' Carries SiteKB, unlike the request that gets the resume position, so the write request and
    ''' the read request do not share field sets.
    ''' </summary>
    Public Class MoviePlayerSetResumePosRequest
        Public ContentsID As Long                   'コンテンツID
        Public SiteKB As Integer                    'サイト区分
        Public SampleFlag As Integer                'サンプルフラグ
        Public PositionMilliSec As Double           'レジューム位置（ミリ秒）
        Public DRMSessionUser As String              'DRMログインID
        Public DRMSessionVars As String              'DRMログインパスワード
    End Class

#End Region

#Region "レジューム位置設定レスポンス - MoviePlayerSetResumePosResponse"

    Public Class MoviePlayerSetResumePosResponse
        Public Status As String                     'レスポンスステータス
        Public Message As String                    'レスポンスメッセージ
    End Class

#End Region

#Region "レジュームリスト一括更新リクエスト - MoviePlayerSetResumeListRequest"

    ''' <summary>
    ''' ResumeList starts as Nothing, so a caller builds the array before sending.
    ''' </summary>
    Public Class MoviePlayerSetResumeListRequest
        Public DRMSessionUser As String              'DRMログインID
        Public DRMSessionVars As String              'DRMログインパスワード
        Public ResumeList() As ResumeData           'レジュームデータ
    End Class

#End Region

#Region "レジュームリスト一括更新レスポンス"

    Public Class MoviePlayerSetResumeListResponse
        Public Status As String                     'レスポンスステータス
        Public Message As String                    'レスポンスメッセージ
    End Class

    ''' <summary>
    ''' StopDate is a string with no initializer and starts as Nothing; no date format is enforced
    ''' here.
    ''' </summary>
    Public Class ResumeData
        Public ContentsID As Long                   'コンテンツID
        Public SampleFlag As Integer                'サンプルフラグ
        Public PositionMilliSec As Double           'レジューム位置（ミリ秒）
        Public StopDate As String                  '停止位置記録日時
    End Class

#End Region

#Region "チャプター追加リクエスト - MoviePlayerSetChapterRequest"

    ''' <summary>
    ''' PositionMilliSec is a Double in milliseconds; a chapter at two minutes is sent as 120000.
    ''' </summary>
    Public Class MoviePlayerSetChapterRequest
        Public ContentsID As Long                   'コンテンツID
        Public SiteKB As Integer                    'サイト区分
        Public SampleFlag As Integer                'サンプルフラグ
        Public PositionMilliSec As Double           'チャプター位置（ミリ秒）
        Public DRMSessionUser As String              'DRMログインID
        Public DRMSessionVars As String              'DRMログインパスワード
    End Class

#End Region

#Region "チャプター追加レスポンス - MoviePlayerSetChapterResponse"

    ''' <summary>
    ''' ChapterID is a Long that defaults to 0, so a reply missing it cannot be told apart from an
    ''' ID of 0.
    ''' </summary>
    Public Class MoviePlayerSetChapterResponse
        Public ChapterID As Long                    'チャプターID
        Public Status As String                     'レスポンスステータス
        Public Message As String                    'レスポンスメッセージ
    End Class

#End Region

#Region "チャプターリスト取得リクエスト - MoviePlayerGetChapterListRequest"

    ''' <summary>
    ''' DownloadList and the session pair start empty, while ListType starts as Nothing.
    ''' </summary>
    Public Class MoviePlayerGetChapterListRequest
        Public Offset As Long                       'オフセット
        Public Limit As Long                        'リミット数
        Public ListType As String                   'リストタイプ
        Public DigiOnly As Integer                  'デジタル本屋買上フラグ
        Public DownloadList As String = ""          'ダウンロードリスト（1の場合、ダウンロード済みアイテムのみ返します）
        Public DRMSessionUser As String = ""        'DRMログインID
        Public DRMSessionVars As String = ""        'DRMログインパスワード
    End Class

#End Region

#Region "チャプターリスト取得レスポンス - MoviePlayerGetChapterListResponse"

    ''' <summary>
    ''' ListItemCount comes separately from the ChapterList and ContentsList arrays, both of which
    ''' start as Nothing.
    ''' </summary>
    Public Class MoviePlayerGetChapterListResponse
        Public Status As String                     'レスポンスステータス
        Public Message As String                    'レスポンスメッセージ
        Public ListItemCount As Long                'リスト数
        Public ChapterList() As ChapterData         'チャプターデータリスト
        Public ContentsList() As ContentsData       'コンテンツデータリスト
    End Class

#End Region

#Region "チャプターリスト一括更新リクエスト - MoviePlayerSetChapterListRequest"

    ''' <summary>
    ''' The three arrays are initialized to Nothing, so any list the caller does not fill is sent as
    ''' Nothing rather than as an empty array.
    ''' </summary>
    Public Class MoviePlayerSetChapterListRequest
        Public DRMSessionUser As String = ""        'DRMログインID
        Public DRMSessionVars As String = ""        'DRMログインパスワード
        Public OldList() As ChapterData = Nothing        '以前の状態のチャプターリスト
        Public NewList() As ChapterData = Nothing        '新たに追加されたチャプターリスト
        Public UpdateList() As ChapterData = Nothing     '更新されたチャプターリスト
    End Class

#End Region

#Region "チャプターリスト一括更新レスポンス - MoviePlayerSetChapterListResponse"

    Public Class MoviePlayerSetChapterListResponse
        Public Status As String                     'レスポンスステータス
        Public Message As String                    'レスポンスメッセージ
    End Class

#End Region

#Region "チャプターデータ - ChapterData"

    ''' <summary>
    ''' ActionFlag starts at 0 and ActionDate starts empty; DownloadType has no initializer and
    ''' starts as Nothing.
    ''' </summary>
    Public Class ChapterData
        Public ChapterID As Long                    'チャプターID
        Public ContentsID As Long                   'コンテンツID
        Public SiteKB As Integer                    'サイト区分
        Public SampleFlag As Integer                'サンプルフラグ
        Public SalesType As Integer                 '販売方法
        Public PositionMilliSec As Double           'チャプター位置（ミリ秒）
        Public DownloadType As String               'ダウンロードフラグ
        Public ActionFlag As Integer = 0            '操作フラグ
        Public ActionDate As String = ""            '操作日時
    End Class

#End Region

#Region "レコード設定リクエスト - MoviePlayerSetRecordRequest"

    ''' <summary>
    ''' The start and end positions are Doubles in milliseconds; a range from one minute to ninety
    ''' seconds is 60000 and 90000. Nothing in this class requires the start to be below the end.
    ''' </summary>
    Public Class MoviePlayerSetRecordRequest
        Public ContentsID As Long                   'コンテンツID
        Public SiteKB As Integer                    'サイト区分
        Public SampleFlag As Integer                'サンプルフラグ
        Public RecStartMilliSec As Double           'レコード開始位置（ミリ秒）
        ''' <summary>
        ''' Note the field names: this request uses RecStartMilliSec and RecEndMilliSec, while
        ''' RecordData uses RecordStartMilliSec and RecordEndMilliSec, so copying between them has
        ''' to map the names by hand.
        ''' </summary>
        Public RecEndMilliSec As Double             'レコード終了開始位置（ミリ秒）
        Public DRMSessionUser As String              'DRMログインID
        Public DRMSessionVars As String              'DRMログインパスワード
    End Class

#End Region

#Region "レコード設定レスポンス - MoviePlayerSetRecordResponse"

    ''' <summary>
    ''' RecordID is a Long that defaults to 0.
    ''' </summary>
    Public Class MoviePlayerSetRecordResponse
        Public RecordID As Long                     'レコードID
        Public Status As String                     'レスポンスステータス
        Public Message As String                    'レスポンスメッセージ
    End Class

#End Region

#Region "レコードリスト取得リクエスト - MoviePlayerGetRecordListRequest"

    ''' <summary>
    ''' Order is the only sort field here, with no Sort field beside it; DownloadList and the
    ''' session pair start empty.
    ''' </summary>
    Public Class MoviePlayerGetRecordListRequest
        Public Offset As Long                       'オフセット
        Public Limit As Long                        'リミット数
        Public Order As String                      '並び順
        Public ListType As String                   'リストタイプ
        Public DigiOnly As Integer                  'デジタル本屋買上フラグ
        Public DownloadList As String = ""          'ダウンロードリスト（1の場合、ダウンロード済みアイテムのみ返します）
        Public DRMSessionUser As String = ""        'DRMログインID
        Public DRMSessionVars As String = ""        'DRMログインパスワード

    End Class

#End Region

#Region "レコードリスト取得レスポンス - MoviePlayerGetRecordListResponse"

    ''' <summary>
    ''' ListItemCount comes separately from RecordList and ContentsList, both of which start as
    ''' Nothing.
    ''' </summary>
    Public Class MoviePlayerGetRecordListResponse
        Public Status As String                     'レスポンスステータス
        Public Message As String                    'レスポンスメッセージ
        Public ListItemCount As Long                'リスト数
        Public RecordList() As RecordData          'レコードデータリスト
        Public ContentsList() As ContentsData       'コンテンツデータリスト

    End Class

#End Region

#Region "レコードリスト一括更新リクエスト - MoviePlayerSetRecordListRequest"

    ''' <summary>
    ''' All three arrays are initialized to Nothing, the same as in
    ''' MoviePlayerSetChapterListRequest.
    ''' </summary>
    Public Class MoviePlayerSetRecordListRequest
        Public DRMSessionUser As String = ""        'DRMログインID
        Public DRMSessionVars As String = ""        'DRMログインパスワード
        Public OldList() As RecordData = Nothing         '以前の状態のレコードリスト
        Public NewList() As RecordData = Nothing         '新たに追加されたレコードリスト
        Public UpdateList() As RecordData = Nothing      '更新されたレコードリスト
    End Class

#End Region

#Region "レコードリスト一括更新レスポンス - MoviePlayerSetRecordListResponse"

    Public Class MoviePlayerSetRecordListResponse
        Public Status As String                     'レスポンスステータス
        Public Message As String                    'レスポンスメッセージ
    End Class

#End Region

#Region "レコードデータ - RecordData"

    ''' <summary>
    ''' ActionFlag starts at 0 and ActionDate starts empty, the same as in ChapterData.
    ''' </summary>
    Public Class RecordData
        Public RecordID As Long                         'レコードID
        Public ContentsID As Long                       'コンテンツID
        Public SiteKB As Integer                        'サイト区分
        Public SampleFlag As Integer                    'サンプルフラグ
        Public SalesType As Integer                     '販売方法
        Public RecordStartMilliSec As Double            'レコード開始位置（ミリ秒）
        Public RecordEndMilliSec As Double              'レコード終了開始位置（ミリ秒）
        Public DownloadType As String                   'ダウンロードフラグ
        Public ActionFlag As Integer = 0                '操作フラグ
        Public ActionDate As String = ""                '操作日時
    End Class

#End Region

#Region "ダウンロード契約データ - DownloadKeiyakuData"

    ''' <summary>
    ''' Combines a contract with its product: ProductID and ProductTypeName have no initializer and
    ''' start as Nothing, while MonthPID and the dates start empty.
    ''' </summary>
    Public Class DownloadKeiyakuData
        Public KeiyakuID As String = ""              '契約ID
        Public SalesType As Integer                  '販売方法
        Public ContentsID As Long                    'コンテンツID
        Public ProductID As String                   '商品ID
        Public MonthPID As String = ""               '月額商品ID
        Public ProductTypeID As Long                 '商品タイプID
        Public ProductTypeName As String             '商品タイプ名
        Public OpenDate As String = ""               '公開開始日時
        Public DownloadLimitDate As String = ""      'ダウンロード期限日時
        Public RactDay As String = ""                '課金対象日時
        Public UnSubdate As String = ""              '課金取消日時
        Public DownloadType As String = ""           'ダウンロード種別
    End Class

#End Region

#Region "ダウンロードキューアイテムデータ - DownloadQueueItem"

    ''' <summary>
    ''' TotalBytes is a Long while DownloadBytes is a Double, so a comparison between the two widens
    ''' the Long. TotalBytes starts at 0, so any ratio of DownloadBytes to TotalBytes must guard
    ''' against zero.
    ''' </summary>
    Public Class DownloadQueueItem
        Public ContentsID As Long = 0               'コンテンツID
        Public ProductID As String = ""             '商品ID
        Public ViewType As Integer = 0              'ビュータイプ
        Public Quality As String = ""               'コンテンツ画質
        Public Bitrate As String = ""               'ビットレート
        Public TotalBytes As Long = 0               '全ダウンロードファイルサイズ（合計）
        ''' <summary>
        ''' New DownloadFileItem(-1) {} builds a zero-length array rather than Nothing, so Length is
        ''' 0 and For Each runs no iterations on a new item without a null check.
        ''' </summary>
        Public DownloadFiles() As DownloadFileItem = New DownloadFileItem(-1) {}         'ダウンロードファイル
        Public DownloadBytes As Double = 0          'ダウンロード済サイズ(0-)
        Public DownloadPercent As Double = 0        'ダウンロード率(0-100)
        Public DownloadDate As String = ""          'ダウンロード日時
        Public DownloadType As String = ""          'ダウンロードタイプ
        ''' <summary>
        ''' Starts as Waiting, the 0 member of DownloadQueueStatus.
        ''' </summary>
        Public QueueStatus As DownloadQueueStatus = DownloadQueueStatus.Waiting    'ダウンロード状態
    End Class

    ''' <summary>
    ''' PlaySec is a Double here, while the movie file classes keep duration as a Long Sec.
    ''' </summary>
    Public Class DownloadFileItem
        Public FilePath As String       'ファイルパス
        Public FileSize As Long         'ファイルサイズ（バイト）
        Public PlaySec As Double        '再生時間
    End Class

#End Region

#Region "ダウンロード進捗率 - DownloadProgress"

    ''' <summary>
    ''' DownloadBytes is a Long here but a Double in DownloadQueueItem, so assigning from the queue
    ''' item needs a conversion that rounds any fraction.
    ''' </summary>
    Public Class DownloadProgress
        Public DownloadBytes As Long = 0        'バイト
        Public DownloadPercent As Double = 0    '進捗率（0-100）
    End Class

#End Region

#Region "お気に入り一覧設定リクエスト - MoviePlayerSetFavoriteListRequest"

    ''' <summary>
    ''' FavoriteList starts as Nothing.
    ''' </summary>
    Public Class MoviePlayerSetFavoriteListRequest
        Public DRMSessionUser As String              'DRMログインID
        Public DRMSessionVars As String              'DRMログインパスワード
        Public FavoriteList() As FavoriteSetData   'お気に入りリスト

    End Class

#End Region

#Region "お気に入り一覧設定レスポンス - MoviePlayerSetFavoriteListResponse"

    ''' <summary>
    ''' Status and Message start as Nothing.
    ''' </summary>
    Public Class MoviePlayerSetFavoriteListResponse
        Public Status As String                 'レスポンスステータス
        Public Message As String                '送信レスポンス

    End Class

#End Region

#Region "お気に入り一覧取得リクエスト - MoviePlayerGetFavoriteListRequest"

    ''' <summary>
    ''' DownloadList starts empty, while every other string, including the session pair, starts as
    ''' Nothing.
    ''' </summary>
    Public Class MoviePlayerGetFavoriteListRequest
        Public Offset As Long                       'オフセット
        Public Limit As Long                        'リミット数
        Public Sort As String                       'ソート項目
        Public Order As String                      '並び順
        Public ListType As String                   'リストタイプ
        Public DigiOnly As Integer                  'デジタル本屋買上フラグ
        Public SearchWord As String                 '検索キーワード
        Public DownloadList As String = ""          'ダウンロードリスト（1の場合、ダウンロード済みアイテムのみ返します）
        Public DRMSessionUser As String             'DRMログインID
        Public DRMSessionVars As String             'DRMログインパスワード
    End Class

#End Region

#Region "お気に入り一覧取得レスポンス - MoviePlayerGetFavoriteListResponse"

    ''' <summary>
    ''' FavoriteList and ContentsList start as Nothing, and ListItemCount comes apart from both
    ''' arrays.
    ''' </summary>
    Public Class MoviePlayerGetFavoriteListResponse
        Public Status As String                     'レスポンスステータス
        Public Message As String                    'レスポンスメッセージ
        Public ListItemCount As Long                'リスト件数
        Public FavoriteList() As FavoriteData       'お気に入りデータ
        Public ContentsList() As ContentsData       'コンテンツデータ

    End Class

#End Region

#Region "お気に入り一覧設定データ - FavoriteSetData"

    ''' <summary>
    ''' Action is free text; this class does not check it against a set of values.
    ''' </summary>
    Public Class FavoriteSetData
        Public ContentsID As Long       'コンテンツID
        Public SiteKB As Integer        'サイト区分
        Public Action As String         '操作（ADD:追加　DEL:削除)
        Public ModifyDate As String   '修正日時

    End Class

#End Region

#Region "お気に入り一覧データ - FavoriteData"

    ''' <summary>
    ''' Has no SiteKB or SalesType, so rows converted from it keep those at 0.
    ''' </summary>
    Public Class FavoriteData
        Public ContentsID As Long                       'コンテンツID
        Public ViewType As Integer = 0                  'ビュータイプコード
        Public KeiyakuID As String = ""                 '契約ID
        Public ProductTypeID As Long                    '商品タイプID
        Public ProductTypeName As String                '商品タイプ名
        Public OpenDate As String = ""                  '公開開始日時
        Public DownloadLimitDate As String = ""         'ダウンロード期限日時
        Public RactDay As String = ""                   '課金対象日時
        Public UnSubdate As String = ""                 '課金取消日時
        Public PlayLimitDate As String = ""             '視聴期限日時
        Public DownloadType As String = ""              'ダウンロード種別
        Public FavoriteListAddDate As String = ""       'お気に入り一覧追加日時

        ''' <summary>
        ''' Copies twelve fields, including FavoriteListAddDate, into a new row; SiteKB, SalesType,
        ''' LastPlayDate, BookmarkListAddDate, DownloadDate and Quality keep their defaults, and
        ''' QueueStatus stays Waiting.
        ''' </summary>
        Public Shared Widening Operator CType(objSource As FavoriteData) As ProductListData
            Dim objTarget As New ProductListData
            With objTarget
                .ContentsID = objSource.ContentsID
                .ViewType = objSource.ViewType
                .KeiyakuID = objSource.KeiyakuID
                .ProductTypeID = objSource.ProductTypeID
                .ProductTypeName = objSource.ProductTypeName
                .OpenDate = objSource.OpenDate
                .DownloadLimitDate = objSource.DownloadLimitDate
                .RactDay = objSource.RactDay
                .UnSubdate = objSource.UnSubdate
                .PlayLimitDate = objSource.PlayLimitDate
                .DownloadType = objSource.DownloadType
                .FavoriteListAddDate = objSource.FavoriteListAddDate
            End With
            Return objTarget
        End Operator

    End Class

#End Region

#Region "ページ最終チェックリスト - PageLastCheckInfo"

    ''' <summary>
    ''' Both strings start empty; LastCheckDate is plain text, and no format is enforced here.
    ''' </summary>
    Public Class PageLastCheckInfo
        Public PageName As String = ""                              'ページ画面名
        Public LastCheckDate As String = ""                         '最終チェック日時

    End Class

#End Region

#Region "新着情報取得リクエスト - MoviePlayerGetNewArrivalsInfoRequest"

    ''' <summary>
    ''' PageLastCheckInfoList starts as Nothing, while DownloadList and the session pair start
    ''' empty.
    ''' </summary>
    Public Class MoviePlayerGetNewArrivalsInfoRequest
        Public ListType As String                       'リストタイプ
        Public DigiOnly As Integer                      'デジタル本屋購入フラグ
        Public DownloadList As String = ""              'ダウンロードリスト（1の場合、ダウンロード済みアイテムのみ返します）
        Public PageLastCheckInfoList() As PageLastCheckInfo     'ページ最終チェックリスト
        Public DRMSessionUser As String = ""         'DRMログインID
        Public DRMSessionVars As String = ""         'DRMログインパスワード
    End Class

#End Region

#Region "新着情報データ - NewArrivalsInfo"

    ''' <summary>
    ''' NewArrivalsCount is a Long that defaults to 0, so a page missing from a reply reads as
    ''' having no new items.
    ''' </summary>
    Public Class NewArrivalsInfo
        Public PageName As String = ""                  'ページ画面名
        Public NewArrivalsCount As Long = 0             '新着数
        Public CheckDate As String = ""                 '最終更新チェック日時

    End Class

#End Region

#Region "新着情報取得レスポンス - MoviePlayerGetNewArrivalsInfoResponse"

    ''' <summary>
    ''' NewArrivalsInfoList starts as Nothing.
    ''' </summary>
    Public Class MoviePlayerGetNewArrivalsInfoResponse
        Public Status As String         'レスポンスステータス
        Public Message As String        'レスポンスメッセージ
        Public NewArrivalsInfoList() As NewArrivalsInfo        '新着情報データ

    End Class

#End Region

#Region "視聴履歴設定リクエスト - MoviePlayerSetPlayHistoryRequest"

    ''' <summary>
    ''' ContentsID and SiteKB default to 0, and the session pair to Nothing.
    ''' </summary>
    Public Class MoviePlayerSetPlayHistoryRequest
        Public ContentsID As Long                   'コンテンツID
        Public SiteKB As Integer                    'サイト区分
        Public DRMSessionUser As String              'DRMログインID
        Public DRMSessionVars As String              'DRMログインパスワード

    End Class

#End Region

#Region "視聴履歴設定レスポンス - MoviePlayerSetPlayHistoryResponse"

    Public Class MoviePlayerSetPlayHistoryResponse
        Public Status As String                     'レスポンスステータス
        Public Message As String                    'レスポンスメッセージ

    End Class

#End Region

#Region "視聴履歴一覧取得リクエスト - MoviePlayerGetPlayHistoryRequest"

    ''' <summary>
    ''' Same shape as MoviePlayerGetFavoriteListRequest, with DownloadList starting empty and the
    ''' other strings as Nothing.
    ''' </summary>
    Public Class MoviePlayerGetPlayHistoryRequest
        Public Offset As Long                       'オフセット
        Public Limit As Long                        'リミット数
        Public Sort As String                       'ソート項目
        Public Order As String                      '並び順
        Public ListType As String                   'リストタイプ
        Public DigiOnly As Integer                  'デジタル本屋買上フラグ
        Public SearchWord As String                 '検索キーワード
        Public DownloadList As String = ""          'ダウンロードリスト（1の場合、ダウンロード済みアイテムのみ返します）
        Public DRMSessionUser As String             'DRMログインID
        Public DRMSessionVars As String             'DRMログインパスワード

    End Class

#End Region

#Region "視聴履歴一覧取得レスポンス - MoviePlayerGetPlayHistoryResponse"

    ''' <summary>
    ''' PlayHistory and ContentsList start as Nothing, and ListItemCount comes apart from both
    ''' arrays.
    ''' </summary>
    Public Class MoviePlayerGetPlayHistoryResponse
        Public Status As String                     'レスポンスステータス
        Public Message As String                    'レスポンスメッセージ
        Public ListItemCount As Long                'リスト件数
        Public PlayHistory() As PlayHistoryData     '視聴履歴データ
        Public ContentsList() As ContentsData       'コンテンツデータ

    End Class

#End Region

#Region "視聴履歴データ - PlayHistoryData"

    ''' <summary>
    ''' Carries SiteKB and ViewType, so unlike FavoriteData its rows keep the site value.
    ''' </summary>
    Public Class PlayHistoryData
        Public ContentsID As Long                       'コンテンツID
        Public SiteKB As Integer                        'サイト区分
        Public ViewType As Integer = 0                  'ビュータイプコード
        Public KeiyakuID As String = ""                 '契約ID
        Public ProductTypeID As Long                    '商品タイプID
        Public ProductTypeName As String                '商品タイプ名
        Public OpenDate As String = ""                  '公開開始日時
        Public DownloadLimitDate As String = ""         'ダウンロード期限日時
        Public RactDay As String = ""                   '課金対象日時
        Public UnSubdate As String = ""                 '課金取消日時
        Public PlayLimitDate As String = ""             '視聴期限日時
        Public DownloadType As String = ""              'ダウンロード種別
        Public LastPlayDate As String = ""              '最終視聴日時

        ''' <summary>
        ''' Copies all thirteen fields of PlayHistoryData, including LastPlayDate; SalesType,
        ''' DownloadDate, Quality and the favorite and bookmark dates keep their defaults.
        ''' </summary>
        Public Shared Widening Operator CType(objSource As PlayHistoryData) As ProductListData
            Dim objTarget As New ProductListData
            With objTarget
                .ContentsID = objSource.ContentsID
                .SiteKB = objSource.SiteKB
                .ViewType = objSource.ViewType
                .KeiyakuID = objSource.KeiyakuID
                .ProductTypeID = objSource.ProductTypeID
                .ProductTypeName = objSource.ProductTypeName
                .OpenDate = objSource.OpenDate
                .DownloadLimitDate = objSource.DownloadLimitDate
                .RactDay = objSource.RactDay
                .UnSubdate = objSource.UnSubdate
                .PlayLimitDate = objSource.PlayLimitDate
                .DownloadType = objSource.DownloadType
                .LastPlayDate = objSource.LastPlayDate
            End With
            Return objTarget
        End Operator

    End Class

#End Region

#Region "視聴履歴全件削除リクエスト - MoviePlayerClearPlayHistoryRequest"

    ''' <summary>
    ''' Carries only the session pair; no list of items is sent.
    ''' </summary>
    Public Class MoviePlayerClearPlayHistoryRequest
        Public DRMSessionUser As String             'DRMログインID
        Public DRMSessionVars As String             'DRMログインパスワード
    End Class

#End Region

#Region "視聴履歴全件削除レスポンス - MoviePlayerClearPlayHistoryResponse"

    Public Class MoviePlayerClearPlayHistoryResponse
        Public Status As String                     'レスポンスステータス
        Public Message As String                    'レスポンスメッセージ
    End Class

#End Region

#Region "視聴履歴削除リクエスト - MoviePlayerDeletePlayHistoryRequest"

    ''' <summary>
    ''' DeleteList sends whole PlayHistoryData objects rather than bare IDs.
    ''' </summary>
    Public Class MoviePlayerDeletePlayHistoryRequest
        Public DRMSessionUser As String             'DRMログインID
        Public DRMSessionVars As String             'DRMログインパスワード
        Public DeleteList() As PlayHistoryData     '削除リスト
    End Class

#End Region

#Region "視聴履歴削除レスポンス - MoviePlayerDeletePlayHistoryResponse"

    Public Class MoviePlayerDeletePlayHistoryResponse
        Public Status As String                     'レスポンスステータス
        Public Message As String                    'レスポンスメッセージ
    End Class

#End Region

#Region "非表示アイテムデータ - HiddenItemData"

    ''' <summary>
    ''' Pairs a ContentsID with a SiteKB, both defaulting to 0.
    ''' </summary>
    Public Class HiddenItemData
        Public ContentsID As Long       'コンテンツID
        Public SiteKB As Integer        'サイト区分

    End Class

#End Region

#Region "閲覧済のお知らせ追加リクエスト - MoviePlayerAddHiddenItemListRequest"

    ''' <summary>
    ''' Has a single ContentsID as well as HiddenItemList, so a caller has two places to put IDs;
    ''' the list starts as Nothing.
    ''' </summary>
    Public Class MoviePlayerAddHiddenItemListRequest
        Public ContentsID As Long                       'コンテンツID
        Public DRMSessionUser As String                 'DRMログインID
        Public DRMSessionVars As String                 'DRMログインパスワード
        Public HiddenItemList() As HiddenItemData       '非表示アイテムリスト
    End Class

#End Region

#Region "閲覧済のお知らせ追加レスポンス - MoviePlayerAddHiddenItemListResponse"

    Public Class MoviePlayerAddHiddenItemListResponse
        Public Status As String                         'レスポンスステータス
        Public Message As String                        'レスポンスメッセージ

    End Class

#End Region

#Region "閲覧済のお知らせ全件削除リクエスト - MoviePlayerClearHiddenItemListRequest"

    ''' <summary>
    ''' Carries only the session pair.
    ''' </summary>
    Public Class MoviePlayerClearHiddenItemListRequest
        Public DRMSessionUser As String             'DRMログインID
        Public DRMSessionVars As String             'DRMログインパスワード
    End Class

#End Region

#Region "閲覧済のお知らせ全件削除レスポンス - MoviePlayerClearHiddenItemListResponse"

    Public Class MoviePlayerClearHiddenItemListResponse
        Public Status As String             'レスポンスステータス
        Public Message As String            'レスポンスメッセージ

    End Class

#End Region

#Region "エラーログ報告リクエスト - MoviePlayerReportErrorLogRequest"
    ''' <summary>
    ''' The two version strings and the error fields start as Nothing, while the session pair starts
    ''' empty.
    ''' </summary>
    Public Class MoviePlayerReportErrorLogRequest
        Public ProductID As String                  '商品ID
        Public SiteKB As Integer                    'サイト区分
        Public ViewType As Integer                  'ビュータイプ
        Public FileName As String                   'ファイル名
        Public ErrorCode As String                  'エラーコード
        Public ErrorMessage As String               'エラーメッセージ
        Public SilverLightVersion As String         'Silverlightバージョン
        Public PlayerVersion As String              'プレーヤーバージョン
        Public DRMSessionUser As String = ""        'DRMログインID
        Public DRMSessionVars As String = ""        'DRMログインパスワード
    End Class
#End Region

#Region "エラーログ報告レスポンス - MoviePlayerReportErrorLogResponse"
    Public Class MoviePlayerReportErrorLogResponse
        Public Status As String     'レスポンスステータス
        Public Message As String    'レスポンスメッセージ
    End Class
#End Region

#Region "参考ログ報告リクエスト - MoviePlayerReportOperationLogRequest"
    ''' <summary>
    ''' Every field except PlayerVersion starts empty; OperationLog is a single string rather than a
    ''' list of entries.
    ''' </summary>
    Public Class MoviePlayerReportOperationLogRequest
        Public PlayerVersion As String              'プレーヤーバージョン
        Public DRMSessionUser As String = ""        'DRMログインID
        Public DRMSessionVars As String = ""        'DRMログインパスワード
        Public OperationLog As String = ""            '操作ログ
        Public SendMode As String = ""                '送信モード
        Public UserMessage As String = ""             'ユーザーメッセージ
        Public ErrorIdentifyCode As String = ""       'エラー識別コード
    End Class
#End Region

#Region "参考ログ報告レスポンス - MoviePlayerReportOperationLogResponse"
    Public Class MoviePlayerReportOperationLogResponse
        Public Status As String     'レスポンスステータス
        Public Message As String    'レスポンスメッセージ
    End Class
#End Region

#Region "プレーヤーログインID存在チェックリクエスト - MoviePlayerCheckPlayerLoginExistsRequest"

    ''' <summary>
    ''' Both session fields start empty.
    ''' </summary>
    Public Class MoviePlayerCheckPlayerLoginExistsRequest
        Public DRMSessionUser As String = ""              'DRMログインID
        Public DRMSessionVars As String = ""              'DRMログインパスワード
    End Class

#End Region

#Region "プレーヤーログインID存在チェックレスポンス - MoviePlayerCheckPlayerLoginExistsResponse"

    ''' <summary>
    ''' PlayerLoginExists is a Long, not a Boolean, and defaults to 0, so a reply missing it reads
    ''' the same as an explicit 0.
    ''' </summary>
    Public Class MoviePlayerCheckPlayerLoginExistsResponse
        Public Status As String = ""
        Public Message As String = ""
        Public PlayerLoginExists As Long = 0
    End Class

#End Region

#Region "プレーヤーログインリクエスト - MoviePlayerGetDRMSessionRequest"
    ''' <summary>
    ''' Sends Username and Password as plain strings that start empty, together with the
    ''' client-description fields.
    ''' </summary>
    Public Class MoviePlayerGetDRMSessionRequest
        Public Username As String = ""
        Public Password As String = ""
        Public ApplicationID As String = ""         'アプリケーションID
        Public ApplicationVersion As String = ""    'アプリケーションバージョン
        Public OSPlatform As String = ""            'OSプラットホーム
        Public OSVersion As String = ""             'OSバージョン
        Public PluginVersion As String = ""         'プラグインバージョン
    End Class
#End Region

#Region "プレーヤーログインレスポンス - MoviePlayerGetDRMSessionResponse"
    ''' <summary>
    ''' Every field starts as an empty string or an empty array, so a reply missing elements still
    ''' gives non-Nothing values. RelateUserList can be looped over without a Nothing check, and its
    ''' Length is 0 when no related users come back.
    ''' </summary>
    Public Class MoviePlayerGetDRMSessionResponse
        Public Status As String = ""
        Public Message As String = ""
        Public ErrorCode As String = ""
        Public DRMSessionUser As String = ""
        Public DRMSessionVers As String = ""
        Public DRMSessionName As String = ""
        Public DRMSessionUUID As String = ""
        Public RelateUserList() As RelateUserData = New RelateUserData() {}

    End Class

    ''' <summary>
    ''' MemberID has no initializer and starts as Nothing.
    ''' </summary>
    Public Class RelateUserData
        Public MemberID As String
    End Class
#End Region
#Region "プレーヤーログイン状態チェックリクエスト - MoviePlayerCheckDRMSessionRequest"
    ''' <summary>
    ''' Shares the session pair and the client-description fields with the other login requests; all
    ''' start empty.
    ''' </summary>
    Public Class MoviePlayerCheckDRMSessionRequest
        Public DRMSessionUser As String = ""
        Public DRMSessionVars As String = ""
        Public ApplicationID As String = ""         'アプリケーションID
        Public ApplicationVersion As String = ""    'アプリケーションバージョン
        Public OSPlatform As String = ""            'OSプラットホーム
        Public OSVersion As String = ""             'OSバージョン
        Public PluginVersion As String = ""         'プラグインバージョン
    End Class
#End Region

#Region "プレーヤーログイン状態チェックレスポンス - MoviePlayerCheckDRMSessionResponse"
    ''' <summary>
    ''' DRMSessionUUID starts empty, so a failed check that sends no UUID cannot be told apart from
    ''' an empty one.
    ''' </summary>
    Public Class MoviePlayerCheckDRMSessionResponse
        Public Status As String = ""
        Public Message As String = ""
        Public DRMSessionUUID As String = ""

    End Class
#End Region

#Region "DashManifest情報 - DashManifest"

    ''' <summary>
    ''' XmlSerializer accepts a document only when its root element is MPD in this namespace; a
    ''' manifest with another root name or namespace fails to deserialize with
    ''' InvalidOperationException.
    ''' </summary>
    <XmlRoot("MPD", Namespace:="urn:mpeg:dash:schema:mpd:2011")>
    Public Class DashManifest
        ''' <summary>
        ''' Kept as raw text; per DASH it is an ISO 8601 duration such as PT1M30S, which
        ''' XmlConvert.ToTimeSpan turns into 1 minute 30 seconds.
        ''' </summary>
        <XmlAttribute("mediaPresentationDuration")>
        Public MediaPresentationDuration As String = ""
        <XmlAttribute("minBufferTime")>
        Public MinBufferTime As String = ""
        <XmlAttribute("profiles")>
        Public Profiles As String = ""
        ''' <summary>
        ''' XmlArray Period with XmlArrayItem AdaptationSet reads the AdaptationSet children of a
        ''' Period element straight into this list. Period attributes have no field here and are not
        ''' kept, and child elements with other names are skipped.
        ''' </summary>
        <XmlArray("Period")>
        <XmlArrayItem("AdaptationSet")>
        Public AdaptationSet As New List(Of DashManifestAdaptationSet)
    End Class

    ''' <summary>
    ''' XmlSerializer converts numeric attributes such as startWithSAP with XmlConvert, so
    ''' non-numeric text in them throws during deserialization.
    ''' </summary>
    Public Class DashManifestAdaptationSet
        <XmlAttribute("mimeType")>
        Public MimeType As String = ""
        <XmlAttribute("segmentAlignment")>
        Public SegmentAlignment As String = ""
        <XmlAttribute("startWithSAP")>
        Public StartWithSAP As Double = 0
        ''' <summary>
        ''' SegmentTemplate and Representation are created by their initializers, and
        ''' deserialization replaces them only when the element is present. An adaptation set
        ''' without the element still has an object with empty strings and zeros, so absence cannot
        ''' be detected by testing for Nothing.
        ''' </summary>
        Public SegmentTemplate As New DashManifestSegmentTemplate
        Public Representation As New DashManifestRepresentation
    End Class

    ''' <summary>
    ''' Initialization and Media hold DASH URL templates; identifiers such as $Number$ or
    ''' $RepresentationID$ inside them stay unexpanded here.
    ''' </summary>
    Public Class DashManifestSegmentTemplate
        <XmlAttribute("initialization")>
        Public Initialization As String = ""
        <XmlAttribute("media")>
        Public Media As String = ""
        ''' <summary>
        ''' StartNumber is the number given to the first segment in the DASH numbering; it defaults
        ''' to 0 when the attribute is missing.
        ''' </summary>
        <XmlAttribute("startNumber")>
        Public StartNumber As Double = 0
        ''' <summary>
        ''' Timeline durations count in units of 1/TimeScale seconds: with a TimeScale of 90000, a d
        ''' of 180000 is 2 seconds. TimeScale defaults to 0, and dividing a Double by it gives
        ''' Infinity, or NaN when the numerator is also 0.
        ''' </summary>
        <XmlAttribute("timescale")>
        Public TimeScale As Double = 0
        ''' <summary>
        ''' Each S element of the SegmentTimeline becomes one entry in this list, in document order.
        ''' </summary>
        <XmlArray("SegmentTimeline")>
        <XmlArrayItem("S")>
        Public SegmentTimeline As New List(Of DashManifestSegmentTimeline)
    End Class

    ''' <summary>
    ''' Per DASH, r counts extra repeats of the same duration, so d 180000 with r 2 at TimeScale
    ''' 90000 describes three 2-second segments, 6 seconds in all, and the default of 0 means a
    ''' single segment. DASH also allows r to be -1, which a Double holds but a plain multiplication
    ''' would turn negative.
    ''' </summary>
    Public Class DashManifestSegmentTimeline
        <XmlAttribute("d")>
        Public Duration As Double = 0
        <XmlAttribute("r")>
        Public Repeat As Double = 0
    End Class

    ''' <summary>
    ''' Bandwidth is in bits per second per DASH. Every numeric attribute defaults to 0 when
    ''' missing. A frameRate written as a fraction such as 30000/1001 is not a valid Double to
    ''' XmlConvert and makes deserialization throw.
    ''' </summary>
    Public Class DashManifestRepresentation
        <XmlAttribute("bandwidth")>
        Public BandWidth As Double = 0
        <XmlAttribute("frameRate")>
        Public FrameRate As Double = 0
        <XmlAttribute("width")>
        Public Width As Double = 0
        <XmlAttribute("height")>
        Public Height As Double = 0
        <XmlAttribute("codecs")>
        Public Codecs As String = ""
        <XmlAttribute("id")>
        Public ID As String = ""
        <XmlAttribute("scanType")>
        Public ScanType As String = ""
    End Class

#End Region

#Region "メニュー用クラス - LeftMenuItem/LeftMenuItems"

    ''' <summary>
    ''' A left-hand menu entry whose setters keep derived display values (NoticeVisibility,
    ''' TitleFontWeight, Opacity) consistent with the values they come from, raising PropertyChanged
    ''' for both the changed property and the derived one.
    ''' </summary>
    Public Class LeftMenuItem
        Implements INotifyPropertyChanged

        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        Public Property Key As String
            Get
                Return _key
            End Get
            Set(value As String)
                _key = value
                RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("Key"))
            End Set
        End Property
        Private _key As String

        Public Property Title As String
            Get
                Return _title
            End Get
            Set(value As String)
                _title = value
                RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("Title"))
            End Set
        End Property
        Private _title As String

        ''' <summary>
        ''' Derives NoticeVisibility from the text and writes the backing field directly, then
        ''' raises events for both names so that bindings on either refresh. In VB a Nothing string
        ''' compares equal to "", so setting Notice to Nothing also collapses it.
        ''' </summary>
        Public Property Notice As String
            Get
                Return _notice
            End Get
            Set(value As String)
                _notice = value
                _noticevisibility = If(_notice = "", Visibility.Collapsed, Visibility.Visible)
                RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("Notice"))
                RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("NoticeVisibility"))
            End Set
        End Property
        Private _notice As String

        ''' <summary>
        ''' Setting this directly overrides the derived value only until Notice is assigned again,
        ''' at which point the text decides once more.
        ''' </summary>
        Public Property NoticeVisibility As Visibility
            Get
                Return _noticevisibility
            End Get
            Set(value As Visibility)
                _noticevisibility = value
                RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("NoticeVisibility"))
            End Set
        End Property
        Private _noticevisibility As Visibility

        Public Property NoticeBackGroundColor As System.Windows.Media.Brush
            Get
                Return _noticebackgroundcolor
            End Get
            Set(value As System.Windows.Media.Brush)
                _noticebackgroundcolor = value
                RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("NoticeBackGroundColor"))
            End Set
        End Property
        Private _noticebackgroundcolor As System.Windows.Media.Brush

        ''' <summary>
        ''' Bold when True and Normal when False. Setting TitleFontWeight directly afterwards holds
        ''' only until Selected is assigned again.
        ''' </summary>
        Public Property Selected As Boolean
            Get
                Return _selected
            End Get
            Set(value As Boolean)
                _selected = value
                _titlefontweight = If(_selected = True, FontWeights.Bold, FontWeights.Normal)
                RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("Selected"))
                RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("TitleFontWeight"))
            End Set
        End Property
        Private _selected As Boolean

        Public Property TitleFontWeight As System.Windows.FontWeight
            Get
                Return _titlefontweight
            End Get
            Set(value As System.Windows.FontWeight)
                _titlefontweight = value
                RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("TitleFontWeight"))
            End Set
        End Property
        Private _titlefontweight As System.Windows.FontWeight

        Public Property IsEnabled As Boolean
            Get
                Return _isenabled
            End Get
            Set(value As Boolean)
                _isenabled = value
                ' Goes through the Opacity property rather than its field, so Opacity raises its
                ' own PropertyChanged. Disabled entries show at 0.7 and enabled ones at 1.0, and a
                ' later direct Opacity assignment holds until IsEnabled changes.
                Opacity = If(_isenabled = False, 0.7, 1.0)
                RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("IsEnabled"))
            End Set
        End Property
        Private _isenabled As Boolean

        Public Property Opacity As Double
            Get
                Return _opacity
            End Get
            Set(value As Double)
                _opacity = value
                RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("Opacity"))
            End Set
        End Property
        Private _opacity As Double

        ''' <summary>
        ''' Assigns through the properties so that each setter computes its derived value. IsEnabled
        ''' = True is what moves Opacity off its default of 0, which would otherwise leave the entry
        ''' fully transparent. NoticeBackGroundColor defaults to Nothing. No handler can be attached
        ''' during construction, so the events raised here reach no one.
        ''' </summary>
        Public Sub New(Key As String, Title As String, Optional Notice As String = "", Optional NoticeBackGroundColor As System.Windows.Media.Brush = Nothing, Optional blnSelected As Boolean = False)
            Me.Key = Key
            Me.Title = Title
            Me.Notice = Notice
            ' The Notice setter has just derived this same value from the same text, so this line
            ' only raises NoticeVisibility once more with the value unchanged.
            Me.NoticeVisibility = If(Notice = "", Visibility.Collapsed, Visibility.Visible)
            Me.NoticeBackGroundColor = NoticeBackGroundColor
            Me.Selected = blnSelected
            Me.IsEnabled = True
        End Sub

    End Class

    ''' <summary>
    ''' ObservableCollection raises CollectionChanged when entries are added, removed or moved;
    ''' changes inside an entry arrive through that entry's own PropertyChanged.
    ''' </summary>
    Public Class LeftMenuItems
        Inherits System.Collections.ObjectModel.ObservableCollection(Of LeftMenuItem)
    End Class

#End Region

#Region "関数実行コマンド - DelegateCommand"

    ''' <summary>
    ''' A minimal ICommand that forwards to two replaceable delegates; ContentsListBoxItem builds
    ''' one per action and supplies both delegates.
    ''' </summary>
    Public Class DelegateCommand
        Implements ICommand

        Public Property ExecuteHandler As Action(Of Object)

        Public Property CanExecuteHandler As Func(Of Object, Boolean)

        Public Event CanExecuteChanged(sender As Object, e As System.EventArgs) Implements System.Windows.Input.ICommand.CanExecuteChanged

        Public Function CanExecute(parameter As Object) As Boolean Implements System.Windows.Input.ICommand.CanExecute
            ' Returns True when no CanExecuteHandler is set, so a command built without one
            ' reports itself as always executable; OrElse stops before calling a missing delegate.
            Return IsNothing(CanExecuteHandler) OrElse CanExecuteHandler(parameter)
        End Function

        Public Sub Execute(parameter As Object) Implements System.Windows.Input.ICommand.Execute
            ' Does nothing when no ExecuteHandler is set, so a command that is executable can
            ' still have no effect.
            If Not IsNothing(ExecuteHandler) Then ExecuteHandler.Invoke(parameter)
        End Sub

        Public Sub RaiseCanExecuteChanged()
            ' Passes Nothing as the EventArgs, so subscribers must not read members of e. WPF
            ' controls bound to the command respond by calling CanExecute again.
            RaiseEvent CanExecuteChanged(Me, Nothing)
        End Sub

    End Class

#End Region

    ''' <summary>
    ''' コンテンツ一覧コントロールアイテムクラス
    ''' </summary>
    ''' <remarks></remarks>
    Public Class ContentsListBoxItem
        Implements INotifyPropertyChanged
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

#Region "変数定義"

        ''' <summary>
        ''' Returns the instance itself, so a binding path that ends in xs resolves to the whole
        ''' item rather than to one of its values.
        ''' </summary>
        Public ReadOnly Property xs As MainClass.ContentsListBoxItem
            Get
                Return Me
            End Get
        End Property

        '画像
        ''' <summary>コンテンツID</summary>
        Public Property ContentsID As Long
            Get
                Return _contentsid
            End Get
            Set(value As Long)
                _contentsid = value
                RaiseEventPropertyChanged("ContentsID")
            End Set
        End Property
        Private _contentsid As Long

        ''' <summary>サイト区分</summary>
        Public Property SiteKB As Integer
            Get
                Return _sitekb
            End Get
            Set(value As Integer)
                _sitekb = value
                RaiseEventPropertyChanged("SiteKB")
            End Set
        End Property
        Private _sitekb As Integer

        ''' <summary>画像URL</summary>
        Public Property ImageSource As BitmapImage
            Get
                Return _imagesource
            End Get
            Set(value As BitmapImage)
                _imagesource = value
                RaiseEventPropertyChanged("ImageSource")
            End Set
        End Property
        Private _imagesource As BitmapImage

        ''' <summary>コンテンツの詳細ページURL</summary>
        Public Property ContentPageURL As String
            Get
                Return _contentpageurl
            End Get
            Set(value As String)
                _contentpageurl = value
                RaiseEventPropertyChanged("ContentPageURL")
            End Set
        End Property
        Private _contentpageurl As String

        'コンテンツ タイトル部分周り
        ''' <summary>タイトル</summary>
        Public Property Title As String
            Get
                Return _title
            End Get
            Set(value As String)
                _title = value
                RaiseEventPropertyChanged("Title")
            End Set
        End Property
        Private _title As String

        ''' <summary>タイトル部分の横幅</summary>
        Public Property TitleAreaWidth As Double
            Get
                Return _titleareawidth
            End Get
            Set(value As Double)
                _titleareawidth = value
                RaiseEventPropertyChanged("TitleAreaWidth")
            End Set
        End Property
        ''' <summary>
        ''' The constructor does not set this, so it stays 0 until other code assigns it, and an
        ''' element whose Width is bound to 0 renders nothing.
        ''' </summary>
        Private _titleareawidth As Double

        ''' <summary>サブテキスト1</summary>
        Public Property SubText1 As String
            Get
                Return _subtext1
            End Get
            Set(value As String)
                _subtext1 = value
                RaiseEventPropertyChanged("SubText1")
            End Set
        End Property
        Private _subtext1 As String

        ''' <summary>サブテキスト2</summary>
        Public Property SubText2 As String
            Get
                Return _subtext2
            End Get
            Set(value As String)
                _subtext2 = value
                RaiseEventPropertyChanged("SubText2")
            End Set
        End Property
        Private _subtext2 As String

        ''' <summary>サブテキスト3</summary>
        Public Property SubText3 As String
            Get
                Return _subtext3
            End Get
            Set(value As String)
                _subtext3 = value
                RaiseEventPropertyChanged("SubText3")
            End Set
        End Property
        Private _subtext3 As String

        ''' <summary>サブテキスト1色</summary>
        Public Property SubTextColor1 As System.Windows.Media.Brush
            Get
                Return _subtextcolor1
            End Get
            Set(value As System.Windows.Media.Brush)
                _subtextcolor1 = value
                RaiseEventPropertyChanged("SubTextColor1")
            End Set
        End Property
        Private _subtextcolor1 As System.Windows.Media.Brush

        ''' <summary>サブテキスト2色</summary>
        Public Property SubTextColor2 As System.Windows.Media.Brush
            Get
                Return _subtextcolor2
            End Get
            Set(value As System.Windows.Media.Brush)
                _subtextcolor2 = value
                RaiseEventPropertyChanged("SubTextColor2")
            End Set
        End Property
        Private _subtextcolor2 As System.Windows.Media.Brush

        ''' <summary>サブテキスト3色</summary>
        Public Property SubTextColor3 As System.Windows.Media.Brush
            Get
                Return _subtextcolor3
            End Get
            Set(value As System.Windows.Media.Brush)
                _subtextcolor3 = value
                RaiseEventPropertyChanged("SubTextColor3")
            End Set
        End Property
        Private _subtextcolor3 As System.Windows.Media.Brush

        ''' <summary>サブテキスト1太字</summary>
        Public Property SubTextFontWeight1 As System.Windows.FontWeight
            Get
                Return _subtextfontweight1
            End Get
            Set(value As System.Windows.FontWeight)
                _subtextfontweight1 = value
                RaiseEventPropertyChanged("SubTextFontWeight1")
            End Set
        End Property
        Private _subtextfontweight1 As System.Windows.FontWeight

        ''' <summary>サブテキスト2太字</summary>
        Public Property SubTextFontWeight2 As System.Windows.FontWeight
            Get
                Return _subtextfontweight2
            End Get
            Set(value As System.Windows.FontWeight)
                _subtextfontweight2 = value
                RaiseEventPropertyChanged("SubTextFontWeight2")
            End Set
        End Property
        Private _subtextfontweight2 As System.Windows.FontWeight

        ''' <summary>サブテキスト3太字</summary>
        Public Property SubTextFontWeight3 As System.Windows.FontWeight
            Get
                Return _subtextfontweight3
            End Get
            Set(value As System.Windows.FontWeight)
                _subtextfontweight3 = value
                RaiseEventPropertyChanged("SubTextFontWeight3")
            End Set
        End Property
        Private _subtextfontweight3 As System.Windows.FontWeight

        ''' <summary>サブテキストアイコン1</summary>
        Public Property SubTextIcon1 As BitmapImage
            Get
                Return _subtexticon1
            End Get
            Set(value As BitmapImage)
                _subtexticon1 = value
                RaiseEventPropertyChanged("SubTextIcon1")
            End Set
        End Property
        Private _subtexticon1 As BitmapImage

        ''' <summary>サブテキストアイコン2</summary>
        Public Property SubTextIcon2 As BitmapImage
            Get
                Return _subtexticon2
            End Get
            Set(value As BitmapImage)
                _subtexticon2 = value
                RaiseEventPropertyChanged("SubTextIcon2")
            End Set
        End Property
        Private _subtexticon2 As BitmapImage

        ''' <summary>サブテキストアイコン3</summary>
        Public Property SubTextIcon3 As BitmapImage
            Get
                Return _subtexticon3
            End Get
            Set(value As BitmapImage)
                _subtexticon3 = value
                RaiseEventPropertyChanged("SubTextIcon3")
            End Set
        End Property
        Private _subtexticon3 As BitmapImage

        ''' <summary>サブテキストアイコン1高さ</summary>
        Public Property SubTextIconHeight1 As Double
            Get
                Return _subtexticonheight1
            End Get
            Set(value As Double)
                _subtexticonheight1 = value
                RaiseEventPropertyChanged("SubTextIconHeight1")
            End Set
        End Property
        ''' <summary>
        ''' The constructor sets none of the six icon sizes or the three images, so they start at 0
        ''' and Nothing. The icons also start Collapsed, so an icon appears only after its image,
        ''' size and visibility are all set.
        ''' </summary>
        Private _subtexticonheight1 As Double

        ''' <summary>サブテキストアイコン2高さ</summary>
        Public Property SubTextIconHeight2 As Double
            Get
                Return _subtexticonheight2
            End Get
            Set(value As Double)
                _subtexticonheight2 = value
                RaiseEventPropertyChanged("SubTextIconHeight2")
            End Set
        End Property
        Private _subtexticonheight2 As Double

        ''' <summary>サブテキストアイコン3高さ</summary>
        Public Property SubTextIconHeight3 As Double
            Get
                Return _subtexticonheight3
            End Get
            Set(value As Double)
                _subtexticonheight3 = value
                RaiseEventPropertyChanged("SubTextIconHeight3")
            End Set
        End Property
        Private _subtexticonheight3 As Double

        ''' <summary>サブテキストアイコン1横幅</summary>
        Public Property SubTextIconWidth1 As Double
            Get
                Return _subtexticonwidth1
            End Get
            Set(value As Double)
                _subtexticonwidth1 = value
                RaiseEventPropertyChanged("SubTextIconWidth1")
            End Set
        End Property
        Private _subtexticonwidth1 As Double

        ''' <summary>サブテキストアイコン2横幅</summary>
        Public Property SubTextIconWidth2 As Double
            Get
                Return _subtexticonwidth2
            End Get
            Set(value As Double)
                _subtexticonwidth2 = value
                RaiseEventPropertyChanged("SubTextIconWidth2")
            End Set
        End Property
        Private _subtexticonwidth2 As Double

        ''' <summary>サブテキストアイコン3横幅</summary>
        Public Property SubTextIconWidth3 As Double
            Get
                Return _subtexticonwidth3
            End Get
            Set(value As Double)
                _subtexticonwidth3 = value
                RaiseEventPropertyChanged("SubTextIconWidth3")
            End Set
        End Property
        Private _subtexticonwidth3 As Double

        ''' <summary>サブテキストアイコン1表示状態</summary>
        Public Property SubTextIconVisibility1 As Visibility
            Get
                Return _subtexticonvisibility1
            End Get
            Set(value As Visibility)
                _subtexticonvisibility1 = value
                RaiseEventPropertyChanged("SubTextIconVisibility1")
            End Set
        End Property
        Private _subtexticonvisibility1 As Visibility

        ''' <summary>サブテキストアイコン2表示状態</summary>
        Public Property SubTextIconVisibility2 As Visibility
            Get
                Return _subtexticonvisibility2
            End Get
            Set(value As Visibility)
                _subtexticonvisibility2 = value
                RaiseEventPropertyChanged("SubTextIconVisibility2")
            End Set
        End Property
        Private _subtexticonvisibility2 As Visibility

        ''' <summary>サブテキストアイコン3表示状態</summary>
        Public Property SubTextIconVisibility3 As Visibility
            Get
                Return _subtexticonvisibility3
            End Get
            Set(value As Visibility)
                _subtexticonvisibility3 = value
                RaiseEventPropertyChanged("SubTextIconVisibility3")
            End Set
        End Property
        Private _subtexticonvisibility3 As Visibility

        ''' <summary>サブテキスト部分の横幅</summary>
        Public Property SubTextAreaWidth As Double
            Get
                Return _subtextareawidth
            End Get
            Set(value As Double)
                _subtextareawidth = value
                RaiseEventPropertyChanged("SubTextAreaWidth")
            End Set
        End Property
        ''' <summary>
        ''' Also left at 0 by the constructor, like TitleAreaWidth.
        ''' </summary>
        Private _subtextareawidth As Double


        ' 右
        ''' <summary>サブテキストのタイトル部分</summary>
        Public Property RightBoxTitle As String
            Get
                Return _rightboxtitle
            End Get
            Set(value As String)
                _rightboxtitle = value
                RaiseEventPropertyChanged("RightBoxTitle")
            End Set
        End Property
        Private _rightboxtitle As String

        ''' <summary>サブテキストの値部分</summary>
        Public Property RightBoxValue As String
            Get
                Return _rightboxvalue
            End Get
            Set(value As String)
                _rightboxvalue = value
                RaiseEventPropertyChanged("RightBoxValue")
            End Set
        End Property
        Private _rightboxvalue As String

        ''' <summary>サブテキストの値部分色</summary>
        Public Property RightBoxValueColor As System.Windows.Media.Brush
            Get
                Return _rightboxvaluecolor
            End Get
            Set(value As System.Windows.Media.Brush)
                _rightboxvaluecolor = value
                RaiseEventPropertyChanged("RightBoxValueColor")
            End Set
        End Property
        Private _rightboxvaluecolor As System.Windows.Media.Brush

        ''' <summary>サブテキストの値部分表示状態</summary>
        Public Property RightBoxVisibility As Visibility
            Get
                Return _rightboxvisibility
            End Get
            Set(value As Visibility)
                _rightboxvisibility = value
                RaiseEventPropertyChanged("RightBoxVisibility")
            End Set
        End Property
        ''' <summary>
        ''' RightBoxTitle, RightBoxValue and RightBoxValueColor have no constructor value, and the
        ''' box starts Collapsed, so the box stays hidden until those values and RightBoxVisibility
        ''' are set.
        ''' </summary>
        Private _rightboxvisibility As Visibility


        '再生関連
        ''' <summary>再生ボタン表示状態</summary>
        Public Property PlayButtonVisibility As Visibility
            Get
                Return _playbuttonvisibility
            End Get
            Set(value As Visibility)
                _playbuttonvisibility = value
                RaiseEventPropertyChanged("PlayButtonVisibility")
            End Set
        End Property
        Private _playbuttonvisibility As Visibility

        ''' <summary>再生ボタンテキスト</summary>
        Public Property PlayButtonCaption As String
            Get
                Return _playbuttoncaption
            End Get
            Set(value As String)
                _playbuttoncaption = value
                RaiseEventPropertyChanged("PlayButtonCaption")
            End Set
        End Property
        Private _playbuttoncaption As String


        'ダウンロード関連
        ''' <summary>ダウンロード進捗率</summary>
        Public Property DownloadPercent As Double
            Get
                Return _downloadpercent
            End Get
            Set(value As Double)
                _downloadpercent = value
                RaiseEventPropertyChanged("DownloadPercent")
            End Set
        End Property
        Private _downloadpercent As Double

        ''' <summary>ダウンロード進捗率テキスト</summary>
        Public Property DownloadPercentText As String
            Get
                Return _downloadpercenttext
            End Get
            Set(value As String)
                _downloadpercenttext = value
                RaiseEventPropertyChanged("DownloadPercentText")
            End Set
        End Property
        Private _downloadpercenttext As String

        ''' <summary>
        ''' ダウンロードメッセージ
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property DownloadMessage As String
            Get
                Return _downloadmessage
            End Get
            Set(value As String)
                _downloadmessage = value
                RaiseEventPropertyChanged("DownloadMessage")
            End Set
        End Property
        Private _downloadmessage As String

        ''' <summary>ダウンロード進捗率表示状態</summary>
        Public Property DownloadProgressVisibility As Visibility
            Get
                Return _downloadprogressvisibility
            End Get
            Set(value As Visibility)
                _downloadprogressvisibility = value
                RaiseEventPropertyChanged("DownloadProgressVisibility")
            End Set
        End Property
        Private _downloadprogressvisibility As Visibility

        ''' <summary>ダウンロード進捗率バー色</summary>
        Public Property DownloadProgressForeground As System.Windows.Media.Brush
            Get
                Return _downloadprogressforeground
            End Get
            Set(value As System.Windows.Media.Brush)
                _downloadprogressforeground = value
                RaiseEventPropertyChanged("DownloadProgressForeground")
            End Set
        End Property
        Private _downloadprogressforeground As System.Windows.Media.Brush

        ''' <summary>ダウンロードボタン表示状態</summary>
        Public Property DownloadButtonVisibility As Visibility
            Get
                Return _downloadbuttonvisibility
            End Get
            Set(value As Visibility)
                _downloadbuttonvisibility = value
                RaiseEventPropertyChanged("DownloadButtonVisibility")
            End Set
        End Property
        Private _downloadbuttonvisibility As Visibility

        ''' <summary>ダウンロードボタンテキスト</summary>
        Public Property DownloadButtonCaption As String
            Get
                Return _downloadbuttoncaption
            End Get
            Set(value As String)
                _downloadbuttoncaption = value
                RaiseEventPropertyChanged("DownloadButtonCaption")
            End Set
        End Property
        Private _downloadbuttoncaption As String

        ''' <summary>ダウンロードボタンを使用可能にするかの状態</summary>
        Public Property DownloadButtonIsEnabled As Boolean
            Get
                Return _downloadbuttonisenabled
            End Get
            Set(value As Boolean)
                _downloadbuttonisenabled = value
                RaiseEventPropertyChanged("DownloadButtonIsEnabled")
            End Set
        End Property
        Private _downloadbuttonisenabled As Boolean

        ''' <summary>ファイル削除ボタン表示状態</summary>
        Public Property FileDeleteButtonVisibility As Visibility
            Get
                Return _filedeletebuttonvisibility
            End Get
            Set(value As Visibility)
                _filedeletebuttonvisibility = value
                RaiseEventPropertyChanged("FileDeleteButtonVisibility")
            End Set
        End Property
        Private _filedeletebuttonvisibility As Visibility

        ''' <summary>外部サイトへのリンクボタン表示状態</summary>
        Public Property PageLinkButtonVisibility As Visibility
            Get
                Return _pagelinkbuttonvisibility
            End Get
            Set(value As Visibility)
                _pagelinkbuttonvisibility = value
                RaiseEventPropertyChanged("PageLinkButtonVisibility")
            End Set
        End Property
        Private _pagelinkbuttonvisibility As Visibility

        ''' <summary>外部サイトリンクアドレス</summary>
        Public Property PageLinkNavigateUri As Uri
            Get
                Return _pagelinknavigateuri
            End Get
            Set(value As Uri)
                _pagelinknavigateuri = value
                RaiseEventPropertyChanged("PageLinkNavigateUri")
            End Set
        End Property
        Private _pagelinknavigateuri As Uri


        '削除関連
        ''' <summary>削除スイッチ表示状態</summary>
        Public Property DeleteSwitchVisibility As Visibility
            Get
                Return _deleteswitchvisibility
            End Get
            Set(value As Visibility)
                _deleteswitchvisibility = value
                RaiseEventPropertyChanged("DeleteSwitchVisibility")
            End Set
        End Property
        Private _deleteswitchvisibility As Visibility

        ''' <summary>削除ボタン表示状態</summary>
        Public Property DeleteButtonVisibility As Visibility
            Get
                Return _deletebuttonvisibility
            End Get
            Set(value As Visibility)
                _deletebuttonvisibility = value
                RaiseEventPropertyChanged("DeleteButtonVisibility")
            End Set
        End Property
        Private _deletebuttonvisibility As Visibility


        '移動関連
        ''' <summary>移動ボタン表示状態</summary>
        Public Property MoveButtonVisibility As Visibility
            Get
                Return _movebuttonvisibility
            End Get
            Set(value As Visibility)
                _movebuttonvisibility = value
                RaiseEventPropertyChanged("MoveButtonVisibility")
            End Set
        End Property
        Private _movebuttonvisibility As Visibility


        'お気に入り関連
        ''' <summary>お気に入りボタン表示状態</summary>
        Public Property FavoriteButtonVisibility As Visibility
            Get
                Return _favoritebuttonvisibility
            End Get
            Set(value As Visibility)
                _favoritebuttonvisibility = value
                RaiseEventPropertyChanged("FavoriteButtonVisibility")
            End Set
        End Property
        Private _favoritebuttonvisibility As Visibility

        ''' <summary>お気に入りボタンの背景色</summary>
        Public Property FavoriteButtonBackground As System.Windows.Media.Brush
            Get
                Return _favoritebuttonbackground
            End Get
            Set(value As System.Windows.Media.Brush)
                _favoritebuttonbackground = value
                RaiseEventPropertyChanged("FavoriteButtonBackground")
            End Set
        End Property
        Private _favoritebuttonbackground As System.Windows.Media.Brush

        ''' <summary>メニューボタン表示状態</summary>
        Public Property MenuButtonVisibility As Visibility
            Get
                Return _menubuttonvisibility
            End Get
            Set(value As Visibility)
                _menubuttonvisibility = value
                RaiseEventPropertyChanged("MenuButtonVisibility")
            End Set
        End Property
        Private _menubuttonvisibility As Visibility

        ''' <summary>コンテンツのアイテム背景色</summary>
        Public Property ItemBackground As System.Windows.Media.Brush
            Get
                Return _itembackground
            End Get
            Set(value As System.Windows.Media.Brush)
                _itembackground = value
                RaiseEventPropertyChanged("ItemBackground")
            End Set
        End Property
        Private _itembackground As System.Windows.Media.Brush

        ''' <summary>ジャケットのリンクボタンの表示状態</summary>
        Public Property JacketLinkVisibility As Visibility
            Get
                Return _jacketlinkvisibility
            End Get
            Set(value As Visibility)
                _jacketlinkvisibility = value
                RaiseEventPropertyChanged("JacketLinkVisibility")
            End Set
        End Property
        Private _jacketlinkvisibility As Visibility

        ''' <summary>
        ''' Raises PropertyChanged for any name it is given, without checking that such a property
        ''' exists or that the value changed. Every setter above calls it unconditionally, so
        ''' assigning the same value again still notifies bindings. It is Public, so outside code
        ''' can also force one binding to refresh by name.
        ''' </summary>
        Public Sub RaiseEventPropertyChanged(propertyName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
        End Sub

#End Region

#Region "コマンドバインディング"

        ''' <summary>
        ''' Setting a handler raises PropertyChanged only for PlayButtonHandler; the command itself
        ''' stays the same object and reads the new handler when it next runs.
        ''' </summary>
        Public Property PlayButtonHandler As Action(Of ContentsListBoxItem)
            Get
                Return _playbuttonhandler
            End Get
            Set(value As Action(Of ContentsListBoxItem))
                _playbuttonhandler = value
                RaiseEventPropertyChanged("PlayButtonHandler")
            End Set
        End Property
        Private _playbuttonhandler As Action(Of ContentsListBoxItem)

        ''' <summary>
        ''' Created on first read and cached, so each item keeps one command for its whole life. The
        ''' lambdas read _playbuttonhandler when they run rather than when they are created, so a
        ''' handler assigned later still takes effect. CanExecute reports False while no handler is
        ''' set, and the handler receives the item itself rather than the command parameter.
        ''' </summary>
        Public ReadOnly Property PlayButtonCommand As System.Windows.Input.ICommand
            Get
                If _playbuttoncommand Is Nothing Then
                    _playbuttoncommand = New DelegateCommand() With
                    {
                        .ExecuteHandler = Sub(param)
                                              If _playbuttonhandler Is Nothing Then Exit Sub
                                              _playbuttonhandler(Me)
                                          End Sub,
                        .CanExecuteHandler = Function(param)
                                                 If _playbuttonhandler Is Nothing Then Return False
                                                 Return True
                                             End Function}
                End If
                Return _playbuttoncommand
            End Get
        End Property
        Private _playbuttoncommand As System.Windows.Input.ICommand

        Public Property FileDownloadHandler As Action(Of ContentsListBoxItem)
            Get
                Return _filedownloadhandler
            End Get
            Set(value As Action(Of ContentsListBoxItem))
                _filedownloadhandler = value
                RaiseEventPropertyChanged("FileDownloadHandler")
            End Set
        End Property
        Private _filedownloadhandler As Action(Of ContentsListBoxItem)

        ''' <summary>
        ''' Built the same way as PlayButtonCommand, with the same lazy creation and handler lookup
        ''' at run time, but it forwards to _filedownloadhandler.
        ''' </summary>
        Public ReadOnly Property FileDownloadCommand As System.Windows.Input.ICommand
            Get
                If _filedownloadcommand Is Nothing Then
                    _filedownloadcommand = New DelegateCommand() With
                    {
                        .ExecuteHandler = Sub(param)
                                              If _filedownloadhandler Is Nothing Then Exit Sub
                                              _filedownloadhandler(Me)
                                          End Sub,
                        .CanExecuteHandler = Function(param)
                                                 If _filedownloadhandler Is Nothing Then Return False
                                                 Return True
                                             End Function}
                End If
                Return _filedownloadcommand
            End Get
        End Property
        Private _filedownloadcommand As System.Windows.Input.ICommand

        Public Property DeleteConfirmHandler As Action(Of ContentsListBoxItem)
            Get
                Return _deleteconfirmhandler
            End Get
            Set(value As Action(Of ContentsListBoxItem))
                _deleteconfirmhandler = value
                RaiseEventPropertyChanged("DeleteConfirmHandler")
            End Set
        End Property
        Private _deleteconfirmhandler As Action(Of ContentsListBoxItem)

        ''' <summary>
        ''' Same pattern as PlayButtonCommand, but it forwards to _deleteconfirmhandler; it is a
        ''' separate command from DeleteButtonCommand even though both pass the item.
        ''' </summary>
        Public ReadOnly Property DeleteConfirmCommand As System.Windows.Input.ICommand
            Get
                If _deleteconfirmcommand Is Nothing Then
                    _deleteconfirmcommand = New DelegateCommand() With
                    {
                        .ExecuteHandler = Sub(param)
                                              If _deleteconfirmhandler Is Nothing Then Exit Sub
                                              _deleteconfirmhandler(Me)
                                          End Sub,
                        .CanExecuteHandler = Function(param)
                                                 If _deleteconfirmhandler Is Nothing Then Return False
                                                 Return True
                                             End Function}
                End If
                Return _deleteconfirmcommand
            End Get
        End Property
        Private _deleteconfirmcommand As System.Windows.Input.ICommand

        Public Property DeleteButtonHandler As Action(Of ContentsListBoxItem)
            Get
                Return _deletebuttonhandler
            End Get
            Set(value As Action(Of ContentsListBoxItem))
                _deletebuttonhandler = value
                RaiseEventPropertyChanged("DeleteButtonHandler")
            End Set
        End Property
        Private _deletebuttonhandler As Action(Of ContentsListBoxItem)

        ''' <summary>
        ''' Same pattern again, but it calls _deletebuttonhandler, so the confirm action and the
        ''' delete action can have different handlers on the same item.
        ''' </summary>
        Public ReadOnly Property DeleteButtonCommand As System.Windows.Input.ICommand
            Get
                If _deletebuttoncommand Is Nothing Then
                    _deletebuttoncommand = New DelegateCommand() With
                    {
                        .ExecuteHandler = Sub(param)
                                              If _deletebuttonhandler Is Nothing Then Exit Sub
                                              _deletebuttonhandler(Me)
                                          End Sub,
                        .CanExecuteHandler = Function(param)
                                                 If _deletebuttonhandler Is Nothing Then Return False
                                                 Return True
                                             End Function}
                End If
                Return _deletebuttoncommand
            End Get
        End Property
        Private _deletebuttoncommand As System.Windows.Input.ICommand

        Public Property FavoriteButtonHandler As Action(Of ContentsListBoxItem)
            Get
                Return _favoritebuttonhandler
            End Get
            Set(value As Action(Of ContentsListBoxItem))
                _favoritebuttonhandler = value
                RaiseEventPropertyChanged("FavoriteButtonHandler")
            End Set
        End Property
        Private _favoritebuttonhandler As Action(Of ContentsListBoxItem)

        ''' <summary>
        ''' Same lazy pattern as the others, forwarding to _favoritebuttonhandler. Nothing here
        ''' changes FavoriteButtonBackground, which the handler must update itself if the look is
        ''' meant to change.
        ''' </summary>
        Public ReadOnly Property FavoriteButtonCommand As System.Windows.Input.ICommand
            Get
                If _favoritebuttoncommand Is Nothing Then
                    _favoritebuttoncommand = New DelegateCommand() With
                    {
                        .ExecuteHandler = Sub(param)
                                              If _favoritebuttonhandler Is Nothing Then Exit Sub
                                              _favoritebuttonhandler(Me)
                                          End Sub,
                        .CanExecuteHandler = Function(param)
                                                 If _favoritebuttonhandler Is Nothing Then Return False
                                                 Return True
                                             End Function}
                End If
                Return _favoritebuttoncommand
            End Get
        End Property
        Private _favoritebuttoncommand As System.Windows.Input.ICommand

        Public Property ItemMenuHandler As Action(Of Object, ContentsListBoxItem)
            Get
                Return _itemmenuhandler
            End Get
            Set(value As Action(Of Object, ContentsListBoxItem))
                _itemmenuhandler = value
                RaiseEventPropertyChanged("ItemMenuHandler")
            End Set
        End Property
        Private _itemmenuhandler As Action(Of Object, ContentsListBoxItem)

        ''' <summary>
        ''' Unlike the other commands, this one passes the command parameter through as the first
        ''' handler argument, next to the item, so the handler gets both the binding's parameter and
        ''' the item.
        ''' </summary>
        Public ReadOnly Property ItemMenuCommand As System.Windows.Input.ICommand
            Get
                If _itemmenucommand Is Nothing Then
                    _itemmenucommand = New DelegateCommand() With
                    {
                        .ExecuteHandler = Sub(sender)
                                              If _itemmenuhandler Is Nothing Then Exit Sub
                                              _itemmenuhandler(sender, Me)
                                          End Sub,
                        .CanExecuteHandler = Function(param)
                                                 If _itemmenuhandler Is Nothing Then Return False
                                                 Return True
                                             End Function}
                End If
                Return _itemmenucommand
            End Get
        End Property
        Private _itemmenucommand As System.Windows.Input.ICommand

#End Region

        Public Sub New(contentsid As Long,
                   sitekb As Integer,
                   title As String,
                   Optional subtext1 As String = "",
                   Optional subtext2 As String = "",
                   Optional subtext3 As String = "")
            ' Assigns through the properties, so each setter raises PropertyChanged, although no
            ' listener can be attached while the item is still being constructed.
            Me.ContentsID = contentsid
            Me.SiteKB = sitekb
            Me.Title = title
            Me.SubText1 = subtext1
            Me.SubText2 = subtext2
            Me.SubText3 = subtext3

            ' Each line creates its own SolidColorBrush, so changing the Color of one subtext
            ' brush later does not affect the other two. Alpha 255 makes them opaque, and equal
            ' red, green and blue components give a neutral gray.
            SubTextColor1 = New System.Windows.Media.SolidColorBrush(System.Windows.Media.Color.FromArgb(255, &H33, &H33, &H33))
            SubTextColor2 = New System.Windows.Media.SolidColorBrush(System.Windows.Media.Color.FromArgb(255, &H33, &H33, &H33))
            SubTextColor3 = New System.Windows.Media.SolidColorBrush(System.Windows.Media.Color.FromArgb(255, &H33, &H33, &H33))

            SubTextFontWeight1 = FontWeights.Normal
            SubTextFontWeight2 = FontWeights.Normal
            SubTextFontWeight3 = FontWeights.Normal

            SubTextIconVisibility1 = Visibility.Collapsed
            SubTextIconVisibility2 = Visibility.Collapsed
            SubTextIconVisibility3 = Visibility.Collapsed

            PlayButtonVisibility = Visibility.Visible
            ' Captions are read from GetTextResource once, at construction, so a caption on an
            ' existing item changes only when it is set again.
            PlayButtonCaption = GetTextResource("ListControl_Play")

            DownloadPercent = 0
            DownloadProgressVisibility = Visibility.Collapsed
            ' The progress bar starts hidden at 0 percent with its own gray brush, and the
            ' download button starts hidden but enabled, so showing the button needs only a
            ' visibility change.
            DownloadProgressForeground = New System.Windows.Media.SolidColorBrush(System.Windows.Media.Color.FromArgb(255, &H97, &H97, &H97))
            DownloadButtonVisibility = Visibility.Collapsed
            DownloadButtonCaption = GetTextResource("ListControl_Download")
            DownloadButtonIsEnabled = True
            FileDeleteButtonVisibility = Visibility.Collapsed

            ' The page link button starts Visible while PageLinkNavigateUri and ContentPageURL are
            ' still Nothing, so a link shown before the Uri is assigned has no target.
            PageLinkButtonVisibility = Visibility.Visible
            DeleteSwitchVisibility = Visibility.Collapsed
            DeleteButtonVisibility = Visibility.Collapsed
            MoveButtonVisibility = Visibility.Collapsed
            RightBoxVisibility = Visibility.Collapsed
            FavoriteButtonVisibility = Visibility.Collapsed
            ' Pack URI into the LorvaRio assembly. The path is resolved only when the image loads,
            ' not at compile time, so moving or renaming the image is not caught by the build.
            FavoriteButtonBackground = New System.Windows.Media.ImageBrush() With
                {.ImageSource = New BitmapImage(New Uri("/LorvaRio;component/NavigationImage/共通_お気に入りOFF.png", UriKind.Relative))}

            ' The menu button is the only control besides play and the page link that starts
            ' Visible; delete, move, favorite and the right box all start Collapsed.
            MenuButtonVisibility = Visibility.Visible
            ' A Nothing brush paints nothing in WPF, so the item has no background of its own
            ' until one is assigned.
            ItemBackground = Nothing

            ' Starts Collapsed; ImageSource is likewise still Nothing after construction.
            JacketLinkVisibility = Visibility.Collapsed
        End Sub

    End Class

    ''' <summary>
    ''' As with LeftMenuItems, the collection reports only membership changes, and value changes
    ''' arrive from each item's own event.
    ''' </summary>
    Public Class ContentsListBoxItems
        Inherits System.Collections.ObjectModel.ObservableCollection(Of ContentsListBoxItem)
    End Class

    ''' <summary>
    ''' A key paired with display text; both setters raise PropertyChanged, and the constructor sets
    ''' both.
    ''' </summary>
    Public Class ProductListComboItem
        Implements INotifyPropertyChanged

        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        Public Property Key As String
            Get
                Return _key
            End Get
            Set(value As String)
                _key = value
                RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("Key"))
            End Set
        End Property
        Private _key As String

        Public Property Content As String
            Get
                Return _content
            End Get
            Set(value As String)
                _content = value
                RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("Content"))
            End Set
        End Property
        Private _content As String

        Public Sub New(key As String,
                   content As String)
            Me.Key = key
            Me.Content = content
        End Sub

    End Class

    ''' <summary>
    ''' Replacing BitrateInfo raises PropertyChanged, but a change to a field inside the referenced
    ''' MoviePlayerBitrateInfo does not, because that class does not implement
    ''' INotifyPropertyChanged.
    ''' </summary>
    Public Class BitrateListData
        Implements INotifyPropertyChanged

        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        Public Property Title As String
            Get
                Return _title
            End Get
            Set(value As String)
                _title = value
                RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("Title"))
            End Set
        End Property
        Private _title As String

        Public Property Bitrate As String
            Get
                Return _bitrate
            End Get
            Set(value As String)
                _bitrate = value
                RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("Bitrate"))
            End Set
        End Property
        Private _bitrate As String

        Public Property Quality As String
            Get
                Return _quality
            End Get
            Set(value As String)
                _quality = value
                RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("Quality"))
            End Set
        End Property
        Private _quality As String

        Public Property BitrateInfo As MoviePlayerBitrateInfo
            Get
                Return _bitrateinfo
            End Get
            Set(value As MoviePlayerBitrateInfo)
                _bitrateinfo = value
                RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("BitrateInfo"))
            End Set
        End Property
        Private _bitrateinfo As MoviePlayerBitrateInfo

    End Class

    ''' <summary>
    ''' Uses differently named backing fields from the other view classes and declares its event
    ''' last, but it behaves the same way: each setter stores the value, then raises PropertyChanged
    ''' for its own name.
    ''' </summary>
    Public Class PlayListData
        Implements INotifyPropertyChanged

        Private objUri As Uri
        Private strFileName As String
        Private strFileTime As String

        Public Property Uri As Uri
            Get
                Return objUri
            End Get
            Set(value As Uri)
                objUri = value
                RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("Uri"))
            End Set
        End Property

        Public Property FileName As String
            Get
                Return strFileName
            End Get
            Set(value As String)
                strFileName = value
                RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("FileName"))
            End Set
        End Property

        Public Property FileTime As String
            Get
                Return strFileTime
            End Get
            Set(value As String)
                strFileTime = value
                RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("FileTime"))
            End Set
        End Property

        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    End Class

    ''' <summary>
    ''' A display name with its code; both setters raise PropertyChanged.
    ''' </summary>
    Public Class LanguageListData
        Implements INotifyPropertyChanged

        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        Public Property Name As String
            Get
                Return _name
            End Get
            Set(value As String)
                _name = value
                RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("Name"))
            End Set
        End Property
        Private _name As String

        Public Property Code As String
            Get
                Return _code
            End Get
            Set(value As String)
                _code = value
                RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("Code"))
            End Set
        End Property
        Private _code As String
    End Class

    '保存情報
    Public Class MoviePlayerLicenseCustomData
        ''' <summary>
        ''' Every field starts as 0 or an empty string. It pairs the site session values with the
        ''' DRM session values and the same client-description fields that the requests carry, plus
        ''' one extra version field.
        ''' </summary>
        Public SiteKB As Integer = 0                        'サイト区分
        Public SiteSessionUser As String = ""               'サイトログインID
        Public SiteSessionVars As String = ""               'サイトログインパスワード
        Public DRMSessionUser As String = ""                'DRMログインID（暗号化）
        Public DRMSessionVars As String = ""                'DRMログインパスワード
        Public ApplicationID As String = ""                 'アプリケーションID
        Public ApplicationVersion As String = ""            'アプリケーションバージョン
        Public OSPlatform As String = ""                    'OSプラットホーム
        Public OSVersion As String = ""                     'OSバージョン
        Public SilverlightVersion As String = ""            'Silverlight バージョン
    End Class

#Region "キューステータスEnumクラス - DownloadQueueStatus"

    ''' <summary>
    ''' Finish is 99, not 4, so a test such as status &lt; Finish holds for every other member,
    ''' while code that walks the values 0 to 4 would not reach it. XmlSerializer writes members by
    ''' name, so renaming a member changes serialized text, whereas the numbers matter only for
    ''' casts and comparisons.
    ''' </summary>
    Public Enum DownloadQueueStatus
        ''' <summary>
        ''' Waiting is the 0 member and so also the default value of the enum; the explicit Waiting
        ''' initializers in DownloadQueueItem, DownloadData and ProductListData give the same value
        ''' an uninitialized field would have.
        ''' </summary>
        Waiting = 0     '待ち状態
        Download = 1    'ダウンロード中
        Pause = 2       '一時停止中
        Resuming = 3    '自動再開中
        Finish = 99     '完了
    End Enum

#End Region

End Class
