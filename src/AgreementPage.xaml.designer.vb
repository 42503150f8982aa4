Option Strict On
Option Explicit On


<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class AgreementPage
    Inherits System.Windows.Controls.Page

    '''<summary>
    '''LayoutRoot コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成フィールド。
    '''変更するには、フィールドの宣言をコード ファイルから
    '''デザイナー ファイルに移動します。
    '''</remarks>
    Friend WithEvents LayoutRoot As Global.System.Windows.Controls.Grid

    '''<summary>
    '''Grid1 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成フィールド。
    '''変更するには、フィールドの宣言をコード ファイルから
    '''デザイナー ファイルに移動します。
    '''</remarks>
    Friend WithEvents Grid1 As Global.System.Windows.Controls.Grid

    '''<summary>
    '''Rectangle1 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成フィールド。
    '''変更するには、フィールドの宣言をコード ファイルから
    '''デザイナー ファイルに移動します。
    '''</remarks>
    Friend WithEvents Rectangle1 As Global.System.Windows.Shapes.Rectangle

    '''<summary>
    '''Grid2 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成フィールド。
    '''変更するには、フィールドの宣言をコード ファイルから
    '''デザイナー ファイルに移動します。
    '''</remarks>
    Friend WithEvents Grid2 As Global.System.Windows.Controls.Grid

    '''<summary>
    '''ctlPageTitleNavigator コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成フィールド。
    '''変更するには、フィールドの宣言をコード ファイルから
    '''デザイナー ファイルに移動します。
    '''</remarks>
    Friend WithEvents ctlPageTitleNavigator As Global.LorvaRio.PageTitleNavigator

    '''<summary>
    '''webMain コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成フィールド。
    '''変更するには、フィールドの宣言をコード ファイルから
    '''デザイナー ファイルに移動します。
    '''</remarks>
    Friend WithEvents webMain As Global.System.Windows.Controls.WebBrowser

    '''<summary>
    '''Grid5 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成フィールド。
    '''変更するには、フィールドの宣言をコード ファイルから
    '''デザイナー ファイルに移動します。
    '''</remarks>
    Friend WithEvents Grid5 As Global.System.Windows.Controls.Grid

    '''<summary>
    '''ctlPageBackNavigator コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成フィールド。
    '''変更するには、フィールドの宣言をコード ファイルから
    '''デザイナー ファイルに移動します。
    '''</remarks>
    Friend WithEvents ctlPageBackNavigator As Global.LorvaRio.PageBackNavigator

    '''<summary>
    '''lsvLeftMenu コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成フィールド。
    '''変更するには、フィールドの宣言をコード ファイルから
    '''デザイナー ファイルに移動します。
    '''</remarks>
    Friend WithEvents lsvLeftMenu As Global.System.Windows.Controls.ListBox

    '''<summary>
    '''ctlAlertDialogBox コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成フィールド。
    '''変更するには、フィールドの宣言をコード ファイルから
    '''デザイナー ファイルに移動します。
    '''</remarks>
    Friend WithEvents ctlAlertDialogBox As Global.LorvaRio.AlertDialogBox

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
        Global.System.Windows.Application.LoadComponent(Me, New Global.System.Uri("/LorvaRio;component/UserPage/AgreementPage.xaml", Global.System.UriKind.Relative))
        Me.LayoutRoot = CType(Me.FindName("LayoutRoot"),Global.System.Windows.Controls.Grid)
        Me.Grid1 = CType(Me.FindName("Grid1"),Global.System.Windows.Controls.Grid)
        Me.Rectangle1 = CType(Me.FindName("Rectangle1"),Global.System.Windows.Shapes.Rectangle)
        Me.Grid2 = CType(Me.FindName("Grid2"),Global.System.Windows.Controls.Grid)
        Me.ctlPageTitleNavigator = CType(Me.FindName("ctlPageTitleNavigator"),Global.LorvaRio.PageTitleNavigator)
        Me.webMain = CType(Me.FindName("webMain"),Global.System.Windows.Controls.WebBrowser)
        Me.Grid5 = CType(Me.FindName("Grid5"),Global.System.Windows.Controls.Grid)
        Me.ctlPageBackNavigator = CType(Me.FindName("ctlPageBackNavigator"),Global.LorvaRio.PageBackNavigator)
        Me.lsvLeftMenu = CType(Me.FindName("lsvLeftMenu"),Global.System.Windows.Controls.ListBox)
        Me.ctlAlertDialogBox = CType(Me.FindName("ctlAlertDialogBox"),Global.LorvaRio.AlertDialogBox)
    End Sub
End Class
