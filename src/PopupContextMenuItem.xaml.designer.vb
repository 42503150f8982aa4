<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class PopupContextMenuItem
    
    '''<summary>
    '''LayoutRoot name field.
    '''</summary>
    Friend WithEvents LayoutRoot As Global.System.Windows.Controls.Grid
    
    '''<summary>
    '''CheckedRectangle name field.
    '''</summary>
    Friend WithEvents CheckedRectangle As Global.System.Windows.Shapes.Rectangle
    
    '''<summary>
    '''CheckedEllipse name field.
    '''</summary>
    Friend WithEvents CheckedEllipse As Global.System.Windows.Shapes.Ellipse
    
    '''<summary>
    '''FillColor name field.
    '''</summary>
    Friend WithEvents FillColor As Global.System.Windows.Shapes.Rectangle
    
    '''<summary>
    '''MenuText name field.
    '''</summary>
    Friend WithEvents MenuText As Global.System.Windows.Controls.TextBlock
    
    '''<summary>
    '''MenuHyperlink name field.
    '''</summary>
    Friend WithEvents MenuHyperlink As Global.System.Windows.Controls.HyperlinkButton
    
    '''<summary>
    '''SubMenuMark name field.
    '''</summary>
    Friend WithEvents SubMenuMark As Global.System.Windows.Controls.Image
    
    '''<summary>
    '''FocusVisualElement name field.
    '''</summary>
    Friend WithEvents FocusVisualElement As Global.System.Windows.Shapes.Rectangle

    Private _contentLoaded As Boolean

    <Global.System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub InitializeComponent()
        If _contentLoaded Then
            Return
        End If
        _contentLoaded = True
        Global.System.Windows.Application.LoadComponent(Me, New Global.System.Uri("/LorvaRio;component/UserControl/PopupContextMenuItem.xaml", Global.System.UriKind.Relative))
        Me.LayoutRoot = CType(Me.FindName("LayoutRoot"), Global.System.Windows.Controls.Grid)
        Me.CheckedRectangle = CType(Me.FindName("CheckedRectangle"), Global.System.Windows.Shapes.Rectangle)
        Me.CheckedEllipse = CType(Me.FindName("CheckedEllipse"), Global.System.Windows.Shapes.Ellipse)
        Me.FillColor = CType(Me.FindName("FillColor"), Global.System.Windows.Shapes.Rectangle)
        Me.MenuText = CType(Me.FindName("MenuText"), Global.System.Windows.Controls.TextBlock)
        Me.MenuHyperlink = CType(Me.FindName("MenuHyperlink"), Global.System.Windows.Controls.HyperlinkButton)
        Me.SubMenuMark = CType(Me.FindName("SubMenuMark"), Global.System.Windows.Controls.Image)
        Me.FocusVisualElement = CType(Me.FindName("FocusVisualElement"), Global.System.Windows.Shapes.Rectangle)
    End Sub
End Class
