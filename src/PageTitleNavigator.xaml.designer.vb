Option Strict On
Option Explicit On


<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class PageTitleNavigator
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
    '''lblTitle 名前付け要素。
    '''</summary>
    Friend WithEvents lblTitle As System.Windows.Controls.Label

    '''<summary>
    '''btnReload 名前付け要素。
    '''</summary>
    Friend WithEvents btnReload As System.Windows.Controls.Button

    '''<summary>
    '''btnEditMode 名前付け要素。
    '''</summary>
    Friend WithEvents btnEditMode As System.Windows.Controls.Button

    '''<summary>
    '''Rectangle3 名前付け要素。
    '''</summary>
    Friend WithEvents Rectangle3 As System.Windows.Shapes.Rectangle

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
        System.Windows.Application.LoadComponent(Me, New System.Uri("/LorvaRio;component/UserLayout/PageTitleNavigator.xaml", System.UriKind.Relative))

        Me.ControlRoot = CType(Me.FindName("ControlRoot"),System.Windows.Controls.UserControl)
        Me.LayoutRoot = CType(Me.FindName("LayoutRoot"),System.Windows.Controls.Grid)
        Me.lblTitle = CType(Me.FindName("lblTitle"),System.Windows.Controls.Label)
        Me.btnReload = CType(Me.FindName("btnReload"),System.Windows.Controls.Button)
        Me.btnEditMode = CType(Me.FindName("btnEditMode"),System.Windows.Controls.Button)
        Me.Rectangle3 = CType(Me.FindName("Rectangle3"),System.Windows.Shapes.Rectangle)
    End Sub
End Class
