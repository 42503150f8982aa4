Imports System.Windows.Controls

''' <summary>
''' 画面オブジェクト。WPF の型を持つフィールドはこのモジュールだけに置く。
''' </summary>
Module PageObjects
    Public PageObjectNavigatePage As NavigatePage
    Public PageObjectChapterList As ChapterListPage
    Public PageObjectRecordList As RecordListPage
    '商品一覧（種類 "ppv"・"download" ごと）
    Public PageObjectProductList As New Dictionary(Of String, ProductListPage)
    Public PageObjectSettingsPage As SettingsPage
    Public PageObjectMediaPlayer As MediaPlayer
    Public MediaPlayerControl As MediaPlayer
    'ページを表示する領域（Page は Window か Frame にしか置けないため Frame）
    Public MainContentControl As Frame
End Module
