' A WPF user control for one entry of a popup context menu, showing its caption either as plain
' text or as a hyperlink. Each property setter stores its value in a backing field and at once
' pushes it onto named XAML elements, so the visuals follow the last assignment. Getters return
' the field, except the caption, which is read back from the text element. Hyperlink clicks are
' re-raised as MenuHyperlinkClick with this control as sender. The constructor does not push the
' initial field values onto the elements; only a setter call does.
Imports System.Windows
Imports System.Windows.Controls

Partial Public Class PopupContextMenuItem
    Inherits UserControl

    Public Delegate Sub MenuHyperlinkClickEventHandler(sender As Object, e As RoutedEventArgs)
    ''' <summary>
    ''' Handlers receive the menu item itself as sender, not the inner Hyperlink, so they can read
    ''' its key or link.
    ''' </summary>
    Public Event MenuHyperlinkClick As MenuHyperlinkClickEventHandler

#Region "Member variables"
    ''' <summary>
    ''' Stored only; setting it has no effect on the visuals.
    ''' </summary>
    Private _ContextMenuKey As String
    Private _ContextMenuChecked As Boolean = False
    Private _ContextMenuEnabled As Boolean = True
    Private _ContextMenuType As ContextMenuTypeList
    Private _ContextMenuLink As Uri
    Private _ContextMenuBoldStyle As Boolean = True
    Private _ContextMenuSubMenu As PopupContextMenu = Nothing
#End Region

    Public Sub New()
        ' Must run before any setter, because every setter touches elements created by the XAML.
        Me.InitializeComponent()
    End Sub

#Region "User functions"
    Public Property ContextMenuText() As String
        Get
            Return Me.MenuText.Text
        End Get
        Set(value As String)
            ' The caption is written to both elements, so a later change of ContextMenuType shows
            ' the same text without setting it again.
            Me.MenuText.Text = value
            Me.MenuHyperlink.Content = value
        End Set
    End Property

    Public Property ContextMenuKey() As String
        Get
            Return _ContextMenuKey
        End Get
        Set(value As String)
            _ContextMenuKey = value
        End Set
    End Property

    Public Property ContextMenuChecked() As Boolean
        Get
            Return Me._ContextMenuChecked
        End Get
        Set(value As Boolean)
            Me._ContextMenuChecked = value

            'Visibility for CheckMark
            Me.CheckedRectangle.Visibility = If(Me._ContextMenuChecked, Windows.Visibility.Visible, Windows.Visibility.Collapsed)
            ' Both parts of the check mark switch together, and Collapsed removes them from layout
            ' instead of leaving blank space.
            Me.CheckedEllipse.Visibility = If(Me._ContextMenuChecked, Windows.Visibility.Visible, Windows.Visibility.Collapsed)
        End Set
    End Property

    Public Property ContextMenuEnabled() As Boolean
        Get
            Return Me._ContextMenuEnabled
        End Get
        Set(value As Boolean)
            Me._ContextMenuEnabled = value

            'Visibility for disabled MenuItem
            Me.MenuText.Opacity = If(Me._ContextMenuEnabled, 1, 0.55)
            ' Plain text is only dimmed to 55% opacity, while the hyperlink is truly disabled,
            ' which blocks its Click and therefore MenuHyperlinkClick.
            Me.MenuHyperlink.IsEnabled = Me._ContextMenuEnabled
        End Set
    End Property

    Public Property ContextMenuType() As ContextMenuTypeList
        Get
            Return Me._ContextMenuType
        End Get
        Set(value As ContextMenuTypeList)
            ' Exactly one caption element is visible afterwards; any type other than Hyperlink
            ' shows the plain text.
            Me._ContextMenuType = value

            'MenuHyperlink or MenuText
            If Me._ContextMenuType = ContextMenuTypeList.Hyperlink Then
                Me.MenuText.Visibility = Windows.Visibility.Collapsed
                Me.MenuHyperlink.Visibility = Windows.Visibility.Visible
            Else
                Me.MenuText.Visibility = Windows.Visibility.Visible
                Me.MenuHyperlink.Visibility = Windows.Visibility.Collapsed
            End If
        End Set
    End Property

    Public Property ContextMenuLink() As Uri
        Get
            Return Me._ContextMenuLink
        End Get
        Set(value As Uri)
            Me._ContextMenuLink = value
            ' Passed straight to the Hyperlink, so Nothing clears its target.
            Me.MenuHyperlink.NavigateUri = Me._ContextMenuLink
        End Set
    End Property

    Public Property ContextMenuBoldStyle() As Boolean
        Get
            Return Me._ContextMenuBoldStyle
        End Get
        Set(value As Boolean)
            Me._ContextMenuBoldStyle = value

            'Set Font to Bold or Normal
            Me.MenuText.FontWeight = If(Me._ContextMenuBoldStyle, Windows.FontWeights.Bold, Windows.FontWeights.Normal)
            ' Text and hyperlink always share one weight.
            Me.MenuHyperlink.FontWeight = If(Me._ContextMenuBoldStyle, Windows.FontWeights.Bold, Windows.FontWeights.Normal)
        End Set
    End Property
    Public Property ContextMenuSubMenu() As PopupContextMenu
        Get
            Return Me._ContextMenuSubMenu
        End Get
        Set(value As PopupContextMenu)
            ' The mark shows for any non-Nothing menu; the sub menu is only stored here, not
            ' opened.
            Me._ContextMenuSubMenu = value

            'Show Sub Menu Mark if there is a Sub Menu
            Me.SubMenuMark.Visibility = If(Me._ContextMenuSubMenu Is Nothing, Windows.Visibility.Collapsed, Windows.Visibility.Visible)
        End Set
    End Property


    Private Sub MenuHyperlink_Click(sender As Object, e As RoutedEventArgs) Handles MenuHyperlink.Click
        ' The original event args are forwarded unchanged, so handlers see the same routed event
        ' object.
        RaiseEvent MenuHyperlinkClick(Me, e)
    End Sub
#End Region

End Class
