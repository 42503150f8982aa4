Imports System.IO
Imports System.Windows

''' <summary>
''' 起動時に前回のウインドウ位置（MoviePlayerSettings）を読み込んでメインウインドウを開き、終了時に保存する。
''' </summary>
Partial Public Class App
    Inherits Application

    ''' <summary>
    ''' The file sits in the same LorvaRio folder as the default data path. On the first exit,
    ''' WriteXmlFile creates that folder, so the first run finds no file and uses the defaults.
    ''' </summary>
    Private strSettingsFilePath As String = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) & "\LorvaRio\movieplayer-settings.xml"
    ''' <summary>
    ''' When the file exists, the deserialized object replaces this instance wholesale. Otherwise
    ''' this instance's own values go through the width and height check below.
    ''' </summary>
    Private objSettings As New MainClass.MoviePlayerSettings
    'ウインドウが閉じるとMainWindowはNothingになるため、保存用に保持する
    Private objMainWindow As Window

    Private Sub App_Startup(ByVal sender As Object, ByVal e As StartupEventArgs) Handles Me.Startup
        If File.Exists(strSettingsFilePath) Then
            objSettings = ReadXmlFile(strSettingsFilePath, GetType(MainClass.MoviePlayerSettings))
        End If

        ' The 1024x720 size stays in effect only when the saved width or height is not positive.
        Dim objWindow As New Window With {.Title = "LorvaRio", .Content = New MainPage, .Width = 1024, .Height = 720}
        '保存された位置があれば復元する
        If objSettings.MainWindowWidth > 0 And objSettings.MainWindowHeight > 0 Then
            ' WPF ignores Top and Left unless the start location is Manual. Both saved sizes must
            ' be above zero, because a single zero falls back to centring.
            objWindow.WindowStartupLocation = WindowStartupLocation.Manual
            objWindow.Top = objSettings.MainWindowTop
            objWindow.Left = objSettings.MainWindowLeft
            objWindow.Width = objSettings.MainWindowWidth
            objWindow.Height = objSettings.MainWindowHeight
        Else
            objWindow.WindowStartupLocation = WindowStartupLocation.CenterScreen
        End If

        ' The window is also kept in objMainWindow, because Application.MainWindow no longer
        ' refers to it once it has closed.
        Me.MainWindow = objWindow
        objMainWindow = objWindow
        objWindow.Show()
    End Sub

    Private Sub App_Exit(ByVal sender As Object, ByVal e As ExitEventArgs) Handles Me.Exit
        With objSettings
            ' Exit runs after the window has closed, so these values are the last ones the closed
            ' window held.
            .MainWindowTop = objMainWindow.Top
            .MainWindowLeft = objMainWindow.Left
            .MainWindowWidth = objMainWindow.Width
            .MainWindowHeight = objMainWindow.Height
        End With
        ' FileMode.Create truncates the old file, so a shorter XML leaves no stale bytes behind.
        WriteXmlFile(strSettingsFilePath, FileMode.Create, objSettings, GetType(MainClass.MoviePlayerSettings))
    End Sub

End Class
