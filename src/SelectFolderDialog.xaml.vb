' Shows an in-page folder picker that fills a TreeView with ready drives and loads subfolders on
' demand through the late-bound COM Scripting.FileSystemObject. Show stores the callback and an
' optional target path, then lists the drives. For the drive that starts the target path,
' LoadFolderList recurses down that path, loading and selecting each folder on the way. Later
' clicks on a node record its path and load its children once, guarded by
' TreeFolderItem.FolderLoaded. OK passes the last recorded path to the stored callback and
' collapses the control; Cancel only collapses it.
Imports System.Windows
Imports System.Windows.Controls

Partial Public Class SelectFolderDialog

    Public Sub New()
        InitializeComponent()
    End Sub

    '★☆ UI操作関連 ☆★
    Public Sub Show(strTitle As String, strMessage As String, objCallBackAction As Action(Of String), Optional strTargetPath As String = "")

        'コールバック保存
        CallBackAction = objCallBackAction
        ' Seeding the last path with the target means pressing OK without clicking any node
        ' returns the target path unchanged.
        strLastSelectedPath = strTargetPath

        txbFolderSelectTitle.Text = strTitle
        txbFolderSelectMessage.Text = strMessage
        Me.Visibility = Windows.Visibility.Visible

        'TreeViewのアイテムをクリア
        trvFolderSelect.Items.Clear()
        trvFolderSelect.UpdateLayout()

        'ドライブの列挙
        Dim fso
        ' The object is created through COM automation and used late-bound, so its members are
        ' resolved only at run time.
        fso = System.Runtime.InteropServices.Automation.AutomationFactory.CreateObject("Scripting.FileSystemObject")
        For Each objDrive In fso.Drives

            'ドライブ状態をチェック
            If objDrive.IsReady = False Then
                'ドライブにアクセスできない場合はスキップする
                Continue For
            End If

            Dim strDriveLetter As String = objDrive.DriveLetter
            Dim strDriveName As String = objDrive.VolumeName
            If objDrive.DriveType = 3 Then
                'ネットワークドライブ
                strDriveName = objDrive.ShareName
            End If
            ' The drive path has no trailing backslash; LoadFolderList adds one for GetFolder and
            ' joins child names with one, so drive D gives child paths like "D:\Docs".
            Dim strDrivePath As String = strDriveLetter & ":"

            'ドライブをTreeViewに追加
            Dim oParentDataItem As New TreeFolderItem()
            oParentDataItem.FolderPath = strDrivePath
            ' A volume named Data on D displays as "Data（D:）", using full-width parentheses.
            oParentDataItem.FolderName = strDriveName & "（" & strDriveLetter & ":）"
            trvFolderSelect.Items.Add(oParentDataItem)

            '目的のフォルダまでのパスが含まれている場合は、下層を追加する
            If Not strTargetPath = "" And strTargetPath.IndexOf(strDrivePath) = 0 Then
                ' Layout is updated first so the generator has a container for the new drive item;
                ' ContainerFromItem can still return Nothing, and LoadFolderList accepts that.
                trvFolderSelect.UpdateLayout()

                Dim objParentTreeView As Controls.TreeViewItem

                objParentTreeView = trvFolderSelect.ItemContainerGenerator.ContainerFromItem(oParentDataItem)
                If Not objParentTreeView Is Nothing Then objParentTreeView.IsSelected = True

                LoadFolderList(objParentTreeView, oParentDataItem, strTargetPath)

            End If

        Next

    End Sub

    Private Sub LoadFolderList(objParentItem As Controls.TreeViewItem, objParentData As TreeFolderItem, Optional strTargetPath As String = "")

        Dim fso = System.Runtime.InteropServices.Automation.AutomationFactory.CreateObject("Scripting.FileSystemObject")
        Dim objSubFolders
        Try
            Dim objFolder = fso.GetFolder(objParentData.FolderPath & "\")

            objSubFolders = objFolder.SubFolders
        Catch ex As Exception
            ' 読めないフォルダー（アクセス権が無い、ドライブが読めない）は展開しない
            Exit Sub
        End Try
        For Each objSubFolder In objSubFolders

            '隠しフォルダかどうか？
            Dim objFolderAttributes = GetFolderAttributes(objSubFolder.Attributes)
            If objFolderAttributes.Hidden Or objFolderAttributes.System Then
                '隠し属性やシステム属性が含まれている場合は、スキップする。
                Continue For
            End If

            Dim strFolderName As String = objSubFolder.Name

            '$で始まるフォルダ（RECYCLE.BINとか）は除外する。
            If System.Text.RegularExpressions.Regex.IsMatch(strFolderName, "^\$") Then
                Continue For
            End If
            ' Child paths are built from the parent path, so every level keeps the drive prefix
            ' without a trailing backslash.
            Dim strFullPath As String = objParentData.FolderPath & "\" & strFolderName

            Dim oDataItem As New TreeFolderItem()
            oDataItem.FolderPath = strFullPath
            oDataItem.FolderName = strFolderName
            ' TreeItems is an ObservableCollection, so its change notifications tell any bound
            ' view about the new child.
            objParentData.TreeItems.Add(oDataItem)

            '目的のフォルダまでのパスが含まれている場合は、下層を追加する
            If Not strTargetPath = "" And (strTargetPath & "\").IndexOf(strFullPath & "\") = 0 Then

                Dim objTreeView As Controls.TreeViewItem = Nothing

                If Not objParentItem Is Nothing Then
                    objParentItem.UpdateLayout()
                    objTreeView = objParentItem.ItemContainerGenerator.ContainerFromItem(oDataItem)
                    If Not objTreeView Is Nothing Then objTreeView.IsSelected = True
                End If
                ' Recursion continues only along folders that start the target path. Siblings are
                ' added but not loaded, so they keep FolderLoaded False and load when clicked.
                LoadFolderList(objTreeView, oDataItem, strTargetPath)

            End If


        Next

        ' This is reached only after the subfolders were enumerated; an unreadable folder exits
        ' earlier and stays unloaded, so a later click tries again.
        objParentData.FolderLoaded = True
    End Sub

    '★☆ Utility ☆★
    Private Class FolderAttributes

        ''' <summary>
        ''' Each field mirrors one FileSystemObject attribute bit and defaults to False, so any bit
        ''' that is not set reads as False.
        ''' </summary>
        Public Normal As Boolean = False
        Public [ReadOnly] As Boolean = False
        Public Hidden As Boolean = False
        Public System As Boolean = False
        Public Volume As Boolean = False
        Public Directory As Boolean = False
        Public Archive As Boolean = False
        Public [Alias] As Boolean = False
        Public Compressed As Boolean = False

    End Class

    ''' <summary>
    ''' For example, 0x12 sets Hidden (0x2) and Directory (0x10) and leaves the other flags False.
    ''' </summary>
    Private Function GetFolderAttributes(lngAttributes As Long) As FolderAttributes

        Dim objFolderAttributes As New FolderAttributes

        If (lngAttributes And &H0) <> 0 Then
            objFolderAttributes.Normal = True
        End If

        If (lngAttributes And &H1) <> 0 Then
            objFolderAttributes.ReadOnly = True
        End If

        If (lngAttributes And &H2) <> 0 Then
            objFolderAttributes.Hidden = True
        End If

        If (lngAttributes And &H4) <> 0 Then
            objFolderAttributes.System = True
        End If

        If (lngAttributes And &H8) <> 0 Then
            objFolderAttributes.Volume = True
        End If

        If (lngAttributes And &H10) <> 0 Then
            objFolderAttributes.Directory = True
        End If

        If (lngAttributes And &H20) <> 0 Then
            objFolderAttributes.Archive = True
        End If

        If (lngAttributes And &H40) <> 0 Then
            objFolderAttributes.Alias = True
        End If

        If (lngAttributes And &H80) <> 0 Then
            objFolderAttributes.Compressed = True
        End If

        Return objFolderAttributes

    End Function

    ''' <summary>
    ''' Flags are appended in a fixed order, so Hidden with Directory gives "[Hidden][Directory]",
    ''' and no flags gives an empty string.
    ''' </summary>
    Private Function GetFolderAttributeNames(objFolderAttributes As FolderAttributes) As String

        Dim strAttributeNames As String = ""

        If objFolderAttributes.Normal Then
            strAttributeNames = strAttributeNames & "[Normal]"
        End If

        If objFolderAttributes.ReadOnly Then
            strAttributeNames = strAttributeNames & "[ReadOnly]"
        End If

        If objFolderAttributes.Hidden Then
            strAttributeNames = strAttributeNames & "[Hidden]"
        End If

        If objFolderAttributes.System Then
            strAttributeNames = strAttributeNames & "[System]"
        End If

        If objFolderAttributes.Volume Then
            strAttributeNames = strAttributeNames & "[Volume]"
        End If

        If objFolderAttributes.Directory Then
            strAttributeNames = strAttributeNames & "[Directory]"
        End If

        If objFolderAttributes.Archive Then
            strAttributeNames = strAttributeNames & "[Archive]"
        End If

        If objFolderAttributes.Alias Then
            strAttributeNames = strAttributeNames & "[Alias]"
        End If

        If objFolderAttributes.Compressed Then
            strAttributeNames = strAttributeNames & "[Compressed]"
        End If

        Return strAttributeNames

    End Function

    '★☆　Eevent ☆★

    Private CallBackAction As Action(Of String) = Nothing
    ''' <summary>
    ''' This holds the target passed to Show until a click replaces it; OK reports whatever value it
    ''' holds then.
    ''' </summary>
    Private strLastSelectedPath As String = ""


    Private Sub trvFolderSelect_MouseLeftButtonUp(sender As Object, e As System.Windows.Input.MouseButtonEventArgs) Handles trvFolderSelect.MouseLeftButtonUp
        If trvFolderSelect.SelectedItem Is Nothing Then Exit Sub

        Dim objFolderData As TreeFolderItem = CType(trvFolderSelect.SelectedItem, TreeFolderItem)
        ' The root generator returns containers only for top-level items, so nested nodes get
        ' Nothing here. That is accepted because LoadFolderList uses the container only while
        ' following a target path, and no target is passed from here.
        Dim objTreeView As Controls.TreeViewItem = trvFolderSelect.ItemContainerGenerator.ContainerFromItem(objFolderData)

        strLastSelectedPath = objFolderData.FolderPath

        ' FolderLoaded makes each node enumerate its children only once, however many times it is
        ' clicked.
        If Not objFolderData.FolderLoaded Then
            'アイテムが未展開ならば下層を展開する
            LoadFolderList(objTreeView, objFolderData)
        End If

    End Sub

    Private Sub btnFolderSelectOK_Click(sender As Object, e As System.Windows.RoutedEventArgs) Handles btnFolderSelectOK.Click
        CallBackAction(strLastSelectedPath)
        Me.Visibility = Windows.Visibility.Collapsed
    End Sub

    Private Sub btnFolderSelectCancel_Click(sender As Object, e As System.Windows.RoutedEventArgs) Handles btnFolderSelectCancel.Click
        Me.Visibility = Windows.Visibility.Collapsed
    End Sub

    Private Sub btnDebug_Click(sender As Object, e As System.Windows.RoutedEventArgs) Handles btnDebug.Click
        ' Opens the dialog with sample texts and a sample target path; the callback shows the
        ' recorded path in a message box.
        Me.Show("test", "テスト", Sub() MessageBox.Show(strLastSelectedPath), "C:\Users\sampleuser\Videos\apexmovie")

    End Sub
End Class

Public Class TreeFolderItem
    Public Property FolderPath As String = ""
    Public Property FolderName As String = ""
    ''' <summary>
    ''' This is set only after a successful enumeration, and it marks TreeItems as complete for this
    ''' folder.
    ''' </summary>
    Public Property FolderLoaded As Boolean = False
    Public Property TreeItems As New System.Collections.ObjectModel.ObservableCollection(Of TreeFolderItem)
End Class
