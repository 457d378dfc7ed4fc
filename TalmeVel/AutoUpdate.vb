Imports System.IO
Imports System.ComponentModel
Imports DalreDex

''' <summary>
''' Reads a release list from UpdateURL, tells whether a newer version is out and shows the
''' update dialog that downloads and installs it.
''' </summary>
Public Class AutoUpdate
    Inherits Component

    ''' <summary>
    ''' Holds the ignored version, written with VALLAREX_Serializer.
    ''' </summary>
    Public Shared ReadOnly IgnoredVersionFile As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData, Environment.SpecialFolderOption.Create), My.Application.Info.Title & ".IgnoredVersion")
    Private WithEvents _Download As clsDownload
    Private _UpdateList As ReleaseList
    Private _Messages As New UpdateMessages
    Private _UpdateURL As String = ""
    Private _CurrentVersion As String = "System"
    Private _Homepage As String = ""
    Private _ShowReleaseComment As Boolean = True
    Private _ShowLicenseDialog As Boolean
    Private _SaveAsDialog As Boolean
    Private _OptionDialog As Form
    Public Event UpdateSearchFinished(ByVal sender As Object, ByVal e As UpdateEventArgs)
    Public Event ProgressChanged(ByVal sender As Object, ByVal e As DownloadProgressEventArgs)
    Public Event DownloadFinished(ByVal sender As Object, ByVal e As clsDownloadEventArgs)

    ''' <summary>
    ''' Address of the release list: text in the one-line format where it ends in ".txt", else XML.
    ''' </summary>
    Public Property UpdateURL As String
        Get
            Return _UpdateURL
        End Get
        Set(ByVal value As String)
            _UpdateURL = value
        End Set
    End Property
    ''' <summary>
    ''' "System" is the application's assembly version, "File" the file version of its executable,
    ''' any other text a version number.
    ''' </summary>
    <TypeConverter(GetType(VersionConverter))> _
    <DefaultValue("System")> _
    Public Property CurrentVersion As String
        Get
            Return _CurrentVersion
        End Get
        Set(ByVal value As String)
            _CurrentVersion = value
        End Set
    End Property
    ''' <summary>
    ''' The version that is not offered, "None" while none is ignored. Setting "None" calls ResetIgnoredVersion, any other text IgnoreVersion.
    ''' </summary>
    <DefaultValue("None")> _
    <TypeConverter(GetType(IgnoredVersionConverter))> _
    Public Property IgnoredVersion As String
        Get
            Return VALLAREX_Serializer.DeSerialize(Of String)(IgnoredVersionFile, "None")
        End Get
        Set(ByVal value As String)
            If value = "None" Then ResetIgnoredVersion() Else IgnoreVersion(value)
        End Set
    End Property
    Public Property Messages As UpdateMessages
        Get
            Return _Messages
        End Get
        Set(ByVal value As UpdateMessages)
            _Messages = value
        End Set
    End Property
    Public Property Homepage As String
        Get
            Return _Homepage
        End Get
        Set(ByVal value As String)
            _Homepage = value
        End Set
    End Property
    <DefaultValue(True)> _
    Public Property ShowReleaseComment As Boolean
        Get
            Return _ShowReleaseComment
        End Get
        Set(ByVal value As Boolean)
            _ShowReleaseComment = value
        End Set
    End Property
    Public Property ShowLicenseDialog As Boolean
        Get
            Return _ShowLicenseDialog
        End Get
        Set(ByVal value As Boolean)
            _ShowLicenseDialog = value
        End Set
    End Property
    ''' <summary>
    ''' True lets the user pick the download folder; False loads into a new temporary folder.
    ''' </summary>
    Public Property SaveAsDialog As Boolean
        Get
            Return _SaveAsDialog
        End Get
        Set(ByVal value As Boolean)
            _SaveAsDialog = value
        End Set
    End Property
    ''' <summary>
    ''' The host's options dialog, opened from the update dialog's Tools menu.
    ''' </summary>
    Public Property OptionDialog As Form
        Get
            Return _OptionDialog
        End Get
        Set(ByVal value As Form)
            _OptionDialog = value
        End Set
    End Property
    <Browsable(False)> _
    Public ReadOnly Property UpdateList As ReleaseList
        Get
            Return _UpdateList
        End Get
    End Property
    <Browsable(False)> _
    Public ReadOnly Property Release As clsRelease
        Get
            Return _UpdateList?.Release
        End Get
    End Property
    <Browsable(False)> _
    Public ReadOnly Property Download As clsDownload
        Get
            Return _Download
        End Get
    End Property
    <Browsable(False)> _
    Public ReadOnly Property IsBusy As Boolean
        Get
            Return _Download IsNot Nothing AndAlso _Download.IsBusy
        End Get
    End Property

    Public Sub IgnoreVersion(ByVal version As String)
        VALLAREX_Serializer.Serialize(Of String)(IgnoredVersionFile, version)
    End Sub
    Public Sub ResetIgnoredVersion()
        File.Delete(IgnoredVersionFile)
    End Sub

    Private Function RunningVersion() As Version
        Select Case _CurrentVersion
            Case "System"
                Return My.Application.Info.Version
            Case "File"
                Return New Version(FileVersionInfo.GetVersionInfo(Application.ExecutablePath).FileVersion)
            Case Else
                Return New Version(_CurrentVersion)
        End Select
    End Function

    ''' <summary>
    ''' Reads the list; Yes where its released version is newer than the running one and not
    ''' ignored, Error where the list can't be read.
    ''' </summary>
    Public Function SearchForUpdate() As UpdateSearchResult
        Dim result As UpdateSearchResult = UpdateSearchResult.No
        Try
            If _UpdateURL.EndsWith(".txt") Then
                _UpdateList = ReleaseList.FromTextFile(_UpdateURL)
            Else
                _UpdateList = ReleaseList.FromURL(_UpdateURL)
            End If
            If Release IsNot Nothing AndAlso Release.Version.ToSystemVersion > RunningVersion() AndAlso Release.Version.ToString <> IgnoredVersion Then
                result = UpdateSearchResult.Yes
            End If
        Catch ex As Exception
            result = UpdateSearchResult.Error
        End Try
        RaiseEvent UpdateSearchFinished(Me, New UpdateEventArgs(result) With {.Release = Release})
        Return result
    End Function

    ''' <summary>
    ''' Shows the update dialog for a newer version, and ends the application when the dialog
    ''' started the installer. Unless silent, No and Error are told in a message box.
    ''' </summary>
    Public Function CheckForUpdate(Optional ByVal silent As Boolean = False) As UpdateSearchResult
        Dim result As UpdateSearchResult = SearchForUpdate()
        Select Case result
            Case UpdateSearchResult.Yes
                Using dlg As New frmUpdateDialog(Me)
                    If dlg.ShowDialog() = DialogResult.Yes Then Application.Exit()
                End Using
            Case UpdateSearchResult.No
                If Not silent Then MsgBox(_Messages.NoNewVersionAvailable, MsgBoxStyle.Information)
            Case UpdateSearchResult.Error
                If Not silent Then MsgBox(_Messages.UpdateServerNotAvailable, MsgBoxStyle.Exclamation)
        End Select
        Return result
    End Function

    ''' <summary>
    ''' Loads clones of the release's files, into a folder the user picks or a new temporary one.
    ''' </summary>
    Public Sub DownloadUpdate()
        Dim folder As String
        If _SaveAsDialog Then
            Using fbd As New FolderBrowserDialog With {.Description = _Messages.SelectTargetDir}
                Do
                    If fbd.ShowDialog() <> DialogResult.OK Then
                        RaiseEvent DownloadFinished(Me, New clsDownloadEventArgs(False, True))
                        Exit Sub
                    End If
                Loop While Release.Files.Exists(Function(f) File.Exists(Path.Combine(fbd.SelectedPath, f.FileName))) AndAlso MsgBox(_Messages.FilesExist, MsgBoxStyle.YesNo) = MsgBoxResult.Yes
                folder = fbd.SelectedPath
            End Using
        Else
            folder = clsDownloadFile.GetTempPath()
        End If
        _Download = New clsDownload
        For Each f As clsDownloadFile In Release.Files
            _Download.Files.Add(f.Clone())
        Next
        _Download.DownloadDirectory = folder
        _Download.LoadAsync()
    End Sub
    Public Sub CancelDownload()
        _Download.CancelDownload()
    End Sub
    Private Sub _Download_ProgressChanged(ByVal sender As Object, ByVal e As DownloadProgressEventArgs) Handles _Download.ProgressChanged
        RaiseEvent ProgressChanged(Me, e)
    End Sub
    Private Sub _Download_DownloadCompleted(ByVal sender As Object, ByVal e As clsDownloadEventArgs) Handles _Download.DownloadCompleted
        RaiseEvent DownloadFinished(Me, e)
    End Sub
End Class
