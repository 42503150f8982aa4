' Stand-in for Silverlight's System.Runtime.InteropServices.Automation.AutomationFactory and for the
' COM "Scripting.FileSystemObject" it was asked for. There is no COM here: CreateObject makes the
' class of this assembly whose ProgId fits, and FileSystemObject answers from System.IO.
Imports System.Reflection
Imports System.Runtime.InteropServices

Namespace Global.System.Runtime.InteropServices.Automation

    Public NotInheritable Class AutomationFactory

        Public Shared Function CreateObject(progId As String) As Object
            Dim objTypes As Type()
            Try
                objTypes = Assembly.GetExecutingAssembly().GetTypes()
            Catch ex As ReflectionTypeLoadException
                ' WPF の無い環境（Mono のテスト）では、読み込めた型だけから探す
                objTypes = ex.Types
            End Try
            For Each objType As Type In objTypes
                If objType Is Nothing Then Continue For
                Dim objProgId As ProgIdAttribute = objType.GetCustomAttribute(Of ProgIdAttribute)()
                ' Only types in this assembly that carry a matching ProgIdAttribute can be
                ' created, and a miss throws a plain Exception; Silverlight's AutomationFactory
                ' instead creates the COM object registered for the ProgID.
                If objProgId IsNot Nothing AndAlso objProgId.Value = progId Then Return Activator.CreateInstance(objType)
            Next
            Throw New Exception("ProgId が見つかりません: " & progId)
        End Function

    End Class

End Namespace

Namespace Global.Scripting

    <ProgId("Scripting.FileSystemObject")>
    Public Class FileSystemObject

        Public ReadOnly Property Drives As List(Of Drive)
            Get
                ' Gives a List indexed by position, unlike FileSystemObject's Drives collection,
                ' whose Item is keyed by drive letter.
                Return IO.DriveInfo.GetDrives().Select(Function(objInfo) New Drive(objInfo)).ToList()
            End Get
        End Property

        Public Function GetFolder(strPath As String) As Folder
            Return New Folder(New IO.DirectoryInfo(strPath))
        End Function

    End Class

    Public Class Drive
        Private ReadOnly objInfo As IO.DriveInfo

        Private Declare Unicode Function WNetGetConnection Lib "mpr.dll" Alias "WNetGetConnectionW" (strLocalName As String, sbRemoteName As Text.StringBuilder, ByRef lngLength As Integer) As Integer

        Public Sub New(objDriveInfo As IO.DriveInfo)
            objInfo = objDriveInfo
        End Sub

        ' "C:\" → "C"
        Public ReadOnly Property DriveLetter As String
            Get
                Return objInfo.Name.Substring(0, 1)
            End Get
        End Property

        Public ReadOnly Property IsReady As Boolean
            Get
                Return objInfo.IsReady
            End Get
        End Property

        Public ReadOnly Property VolumeName As String
            Get
                Return objInfo.VolumeLabel
            End Get
        End Property

        ' FileSystemObject の番号: 0 不明, 1 リムーバブル, 2 固定, 3 ネットワーク, 4 CD-ROM, 5 RAM ディスク
        Public ReadOnly Property DriveType As Integer
            Get
                Select Case objInfo.DriveType
                    Case IO.DriveType.Removable : Return 1
                    Case IO.DriveType.Fixed : Return 2
                    Case IO.DriveType.Network : Return 3
                    Case IO.DriveType.CDRom : Return 4
                    Case IO.DriveType.Ram : Return 5
                    Case Else : Return 0
                End Select
            End Get
        End Property

        ' ネットワークドライブの共有名（"\\server\share"）、それ以外は ""
        Public ReadOnly Property ShareName As String
            Get
                If DriveType <> 3 Then Return ""
                Dim sbRemoteName As New Text.StringBuilder(512)
                Dim lngLength As Integer = sbRemoteName.Capacity
                If WNetGetConnection(DriveLetter & ":", sbRemoteName, lngLength) <> 0 Then Return ""
                Return sbRemoteName.ToString()
            End Get
        End Property

    End Class

    Public Class Folder
        Private ReadOnly objInfo As IO.DirectoryInfo

        Public Sub New(objDirectoryInfo As IO.DirectoryInfo)
            objInfo = objDirectoryInfo
        End Sub

        Public ReadOnly Property Name As String
            Get
                Return objInfo.Name
            End Get
        End Property

        ' FileAttributes の値は FileSystemObject の属性ビットと同じ（Hidden 2, System 4, Directory 16 ...）
        Public ReadOnly Property Attributes As Long
            Get
                Return CLng(objInfo.Attributes)
            End Get
        End Property

        Public ReadOnly Property SubFolders As List(Of Folder)
            Get
                Return objInfo.GetDirectories().Select(Function(objDir) New Folder(objDir)).ToList()
            End Get
        End Property

    End Class

End Namespace
