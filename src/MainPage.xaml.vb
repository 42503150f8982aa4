Imports System.Windows.Controls

''' <summary>
''' メインウインドウの中身。ページ表示領域、プレーヤー、ログインダイアログを持ち、ホーム画面を表示する。
''' </summary>
Partial Public Class MainPage
    Inherits UserControl

    Public Sub New()
        InitializeComponent()

        '画面オブジェクトの登録
        PageObjectMainPage = Me
        ' ShowNavigatePage reads MainContentControl and PageObjectNavigatePage, so both are
        ' assigned before it is called.
        MainContentControl = Me.frmMainContent
        MediaPlayerControl = Me.ctlMediaPlayer
        PageObjectMediaPlayer = Me.ctlMediaPlayer
        PageObjectNavigatePage = New NavigatePage

        ShowNavigatePage()
    End Sub

End Class
