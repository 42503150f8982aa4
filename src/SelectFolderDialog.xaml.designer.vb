Option Strict On
Option Explicit On
Imports System
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media.Animation
Imports System.Windows.Shapes

<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class SelectFolderDialog
    Inherits System.Windows.Controls.UserControl

    'XAMLのx:Name要素と接続します。
    Friend WithEvents LayoutRoot As System.Windows.Controls.Grid

    'XAMLのx:Name要素と接続します。
    Friend WithEvents Rectangle4 As System.Windows.Shapes.Rectangle

    'XAMLのx:Name要素と接続します。
    Friend WithEvents txbFolderSelectTitle As System.Windows.Controls.TextBlock

    'XAMLのx:Name要素と接続します。
    Friend WithEvents txbFolderSelectMessage As System.Windows.Controls.TextBlock

    'XAMLのx:Name要素と接続します。
    Friend WithEvents Grid2 As System.Windows.Controls.Grid

    'XAMLのx:Name要素と接続します。
    Friend WithEvents trvFolderSelect As System.Windows.Controls.TreeView

    'XAMLのx:Name要素と接続します。
    Friend WithEvents btnFolderSelectOK As System.Windows.Controls.Button

    'XAMLのx:Name要素と接続します。
    Friend WithEvents btnFolderSelectCancel As System.Windows.Controls.Button

    'XAMLのx:Name要素と接続します。
    Friend WithEvents btnDebug As System.Windows.Controls.Button

    Private _contentLoaded As Boolean

    '''<summary>
    '''InitializeComponent
    '''</summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()>
    Public Sub InitializeComponent()
        If _contentLoaded Then
            Return
        End If
        _contentLoaded = true
        System.Windows.Application.LoadComponent(Me, New System.Uri("/LorvaRio;component/UserControl/SelectFolderDialog.xaml", System.UriKind.Relative))
        Me.LayoutRoot = CType(Me.FindName("LayoutRoot"),System.Windows.Controls.Grid)
        Me.Rectangle4 = CType(Me.FindName("Rectangle4"),System.Windows.Shapes.Rectangle)
        Me.txbFolderSelectTitle = CType(Me.FindName("txbFolderSelectTitle"),System.Windows.Controls.TextBlock)
        Me.txbFolderSelectMessage = CType(Me.FindName("txbFolderSelectMessage"),System.Windows.Controls.TextBlock)
        Me.Grid2 = CType(Me.FindName("Grid2"),System.Windows.Controls.Grid)
        Me.trvFolderSelect = CType(Me.FindName("trvFolderSelect"),System.Windows.Controls.TreeView)
        Me.btnFolderSelectOK = CType(Me.FindName("btnFolderSelectOK"),System.Windows.Controls.Button)
        Me.btnFolderSelectCancel = CType(Me.FindName("btnFolderSelectCancel"),System.Windows.Controls.Button)
        Me.btnDebug = CType(Me.FindName("btnDebug"),System.Windows.Controls.Button)
    End Sub
End Class
