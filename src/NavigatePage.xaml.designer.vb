Option Strict On
Option Explicit On


<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class NavigatePage

    Friend WithEvents LayoutRoot As Global.System.Windows.Controls.Grid

    Friend WithEvents btnLogin As Global.System.Windows.Controls.Button

    Friend WithEvents Grid1 As Global.System.Windows.Controls.Grid

    Friend WithEvents imgPlayerLogo As Global.System.Windows.Controls.Image

    Friend WithEvents tnbProductList As Global.LorvaRio.TopNavigationButton

    Friend WithEvents tnbOpenFile As Global.LorvaRio.TopNavigationButton

    Friend WithEvents tnbChapterList As Global.LorvaRio.TopNavigationButton

    Friend WithEvents tnbRecordList As Global.LorvaRio.TopNavigationButton

    Friend WithEvents hlbSiteLink As Global.LorvaRio.TopNavigationButton

    Friend WithEvents tnbInformationPage As Global.LorvaRio.TopNavigationButton

    Friend WithEvents tnbHelpPage As Global.LorvaRio.TopNavigationButton

    Friend WithEvents tnbSettings As Global.LorvaRio.TopNavigationButton

    Friend WithEvents chkOfflineMode As Global.System.Windows.Controls.CheckBox

    Friend WithEvents txbSessionName As Global.System.Windows.Controls.TextBlock

    Friend WithEvents ctlLoadingBox As Global.LorvaRio.LoadingBox

    Friend WithEvents btnDebug As Global.System.Windows.Controls.Button

    Private _contentLoaded As Boolean

    '''<summary>
    '''InitializeComponent
    '''</summary>
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Public Sub InitializeComponent()
        If _contentLoaded Then
            Return
        End If
        _contentLoaded = true
        Global.System.Windows.Application.LoadComponent(Me, New Global.System.Uri("/LorvaRio;component/UserPage/NavigatePage.xaml", Global.System.UriKind.Relative))
        Me.LayoutRoot = CType(Me.FindName("LayoutRoot"),Global.System.Windows.Controls.Grid)
        Me.btnLogin = CType(Me.FindName("btnLogin"),Global.System.Windows.Controls.Button)
        Me.Grid1 = CType(Me.FindName("Grid1"),Global.System.Windows.Controls.Grid)
        Me.imgPlayerLogo = CType(Me.FindName("imgPlayerLogo"),Global.System.Windows.Controls.Image)
        Me.tnbProductList = CType(Me.FindName("tnbProductList"),Global.LorvaRio.TopNavigationButton)
        Me.tnbOpenFile = CType(Me.FindName("tnbOpenFile"),Global.LorvaRio.TopNavigationButton)
        Me.tnbChapterList = CType(Me.FindName("tnbChapterList"),Global.LorvaRio.TopNavigationButton)
        Me.tnbRecordList = CType(Me.FindName("tnbRecordList"),Global.LorvaRio.TopNavigationButton)
        Me.hlbSiteLink = CType(Me.FindName("hlbSiteLink"),Global.LorvaRio.TopNavigationButton)
        Me.tnbInformationPage = CType(Me.FindName("tnbInformationPage"),Global.LorvaRio.TopNavigationButton)
        Me.tnbHelpPage = CType(Me.FindName("tnbHelpPage"),Global.LorvaRio.TopNavigationButton)
        Me.tnbSettings = CType(Me.FindName("tnbSettings"),Global.LorvaRio.TopNavigationButton)
        Me.chkOfflineMode = CType(Me.FindName("chkOfflineMode"),Global.System.Windows.Controls.CheckBox)
        Me.txbSessionName = CType(Me.FindName("txbSessionName"),Global.System.Windows.Controls.TextBlock)
        Me.ctlLoadingBox = CType(Me.FindName("ctlLoadingBox"),Global.LorvaRio.LoadingBox)
        Me.btnDebug = CType(Me.FindName("btnDebug"),Global.System.Windows.Controls.Button)
    End Sub
End Class
