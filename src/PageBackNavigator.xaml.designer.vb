Option Strict On
Option Explicit On


<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class PageBackNavigator
    Inherits System.Windows.Controls.UserControl

    '''<summary>
    '''ControlRoot 名前付け要素。
    '''</summary>
    Friend WithEvents ControlRoot As System.Windows.Controls.UserControl

    '''<summary>
    '''LayoutRoot 名前付け要素。
    '''</summary>
    Friend WithEvents LayoutRoot As System.Windows.Controls.Grid

    '''<summary>
    '''btnPageBack 名前付け要素。
    '''</summary>
    Friend WithEvents btnPageBack As System.Windows.Controls.Button

    '''<summary>
    '''lblTitle 名前付け要素。
    '''</summary>
    Friend WithEvents lblTitle As System.Windows.Controls.Label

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
        System.Windows.Application.LoadComponent(Me, New System.Uri("/LorvaRio;component/UserLayout/PageBackNavigator.xaml", System.UriKind.Relative))

        Me.ControlRoot = CType(Me.FindName("ControlRoot"),System.Windows.Controls.UserControl)
        Me.LayoutRoot = CType(Me.FindName("LayoutRoot"),System.Windows.Controls.Grid)
        Me.btnPageBack = CType(Me.FindName("btnPageBack"),System.Windows.Controls.Button)
        Me.lblTitle = CType(Me.FindName("lblTitle"),System.Windows.Controls.Label)
    End Sub
End Class
