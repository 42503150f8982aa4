Option Strict On
Option Explicit On


<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class TopNavigationButton
    Inherits System.Windows.Controls.UserControl

    '''<summary>
    '''LayoutRoot 名前付け要素。
    '''</summary>
    Friend WithEvents LayoutRoot As System.Windows.Controls.Grid

    '''<summary>
    '''btnNavigateButton 名前付け要素。
    '''</summary>
    Friend WithEvents btnNavigateButton As System.Windows.Controls.Button

    '''<summary>
    '''btnHyperlinkButton 名前付け要素。
    '''</summary>
    Friend WithEvents btnHyperlinkButton As System.Windows.Controls.HyperlinkButton

    '''<summary>
    '''txtNavigateTitle 名前付け要素。
    '''</summary>
    Friend WithEvents txtNavigateTitle As System.Windows.Controls.TextBlock

    '''<summary>
    '''grdNoticeArea 名前付け要素。
    '''</summary>
    Friend WithEvents grdNoticeArea As System.Windows.Controls.Grid

    '''<summary>
    '''Rectangle1 名前付け要素。
    '''</summary>
    Friend WithEvents Rectangle1 As System.Windows.Shapes.Rectangle

    '''<summary>
    '''txtNoticeText 名前付け要素。
    '''</summary>
    Friend WithEvents txtNoticeText As System.Windows.Controls.TextBlock

    Private _contentLoaded As Boolean

    '''<summary>
    ''' InitializeComponent
    '''</summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Public Sub InitializeComponent()
        If _contentLoaded Then
            Return
        End If
        _contentLoaded = true
        System.Windows.Application.LoadComponent(Me, New System.Uri("/LorvaRio;component/UserLayout/TopNavigationButton.xaml", System.UriKind.Relative))

        Me.LayoutRoot = CType(Me.FindName("LayoutRoot"),System.Windows.Controls.Grid)
        Me.btnNavigateButton = CType(Me.FindName("btnNavigateButton"),System.Windows.Controls.Button)
        Me.btnHyperlinkButton = CType(Me.FindName("btnHyperlinkButton"),System.Windows.Controls.HyperlinkButton)
        Me.txtNavigateTitle = CType(Me.FindName("txtNavigateTitle"),System.Windows.Controls.TextBlock)
        Me.grdNoticeArea = CType(Me.FindName("grdNoticeArea"),System.Windows.Controls.Grid)
        Me.Rectangle1 = CType(Me.FindName("Rectangle1"),System.Windows.Shapes.Rectangle)
        Me.txtNoticeText = CType(Me.FindName("txtNoticeText"),System.Windows.Controls.TextBlock)
    End Sub
End Class
