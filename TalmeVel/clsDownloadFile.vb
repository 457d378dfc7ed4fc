' Describes one remote file and downloads it with WebClient to LocalPath, either blocking (Load)
' or in the background (LoadAsync). The WebClient's DownloadFileCompleted and
' DownloadProgressChanged events reach the owner through onFileDownloadCompleted and
' onDownloadProgressChanged, which re-raise them under this class's own events. File name,
' extension and size are derived lazily from the URL or a web size query and then cached in
' fields. ToXMLNode and FromXMLNode turn the URL, known size and executable flag into a File
' element and back.
Imports System.Xml
Imports System.IO
Imports System.Net
Imports System.ComponentModel
<Serializable()> _
Partial Public Class clsDownloadFile : Implements ICloneable
    Private WithEvents _Client As WebClient
    Public Event DownloadProgressChanged(ByVal sender As Object, ByVal e As System.Net.DownloadProgressChangedEventArgs)
    Public Event FileDownloadCompleted(ByVal sender As Object, ByVal e As AsyncCompletedEventArgs)
    Private _URL As String
    Private _Downloaded As Boolean = False
    Private _LocalPath As String
    Private _Extention As String = ""
    Private _FileName As String = ""
    Private _IsExecutable As Boolean
    ''' <summary>
    ''' -1 means the size is unknown; the FileSize getters treat any negative value as a reason to
    ''' query the web.
    ''' </summary>
    Private _FileSize As Int64 = -1
    ''' <summary>
    ''' 1 MiB (1,048,576 bytes), used by clsDownloadFileList as the estimate for files whose size is
    ''' unknown.
    ''' </summary>
    Public Const DefaultFileSize As Int64 = 1 * 1024 * 1024
    Public Property URL As String
        Get
            Return _URL
        End Get
        Set(ByVal value As String)
            _URL = value
        End Set
    End Property
    Public Property Downloaded As Boolean
        Get
            Return _Downloaded
        End Get
        Set(ByVal value As Boolean)
            _Downloaded = value
        End Set
    End Property
    Public Property LocalPath As String
        Get
            Return _LocalPath
        End Get
        Set(ByVal value As String)
            _LocalPath = value
        End Set
    End Property

    <Browsable(False)> _
    Public ReadOnly Property Extention As String
        Get
            If _Extention = "" Then
                Dim sas As String() = _URL.Split("/")
                Dim sa As String() = sas(sas.GetUpperBound(0)).Split(".")
                _Extention = "." & sa(sa.GetUpperBound(0))
                Return _Extention
            Else
                Return _Extention
            End If
        End Get
    End Property
    <Browsable(False)> _
    Public ReadOnly Property FileName As String
        Get
            ' The last "/"-separated URL segment, cached on first read; a URL ending in "/" yields
            ' an empty segment, which is recomputed on every read.
            If _FileName = "" Then
                Dim sa As String() = _URL.Split("/")
                _FileName = sa(sa.GetUpperBound(0))
                Return _FileName
            Else
                Return _FileName
            End If
        End Get
    End Property
    Public Property IsExecutable As Boolean
        Get
            Return _IsExecutable
        End Get
        Set(ByVal value As Boolean)
            _IsExecutable = value
        End Set
    End Property
    Public Property FileSize As Int64
        Get
            ' A failed query is swallowed and leaves -1, so the next read queries again.
            If _FileSize < 0 Then
                Try
                    _FileSize = WebAid.WebFileSize(_URL)
                Catch ex As Exception

                End Try
            End If
            Return _FileSize
        End Get
        Set(ByVal value As Int64)
            _FileSize = value
        End Set
    End Property
    Public Property FileSize(ByVal lockrequest As Boolean) As Int64
        Get
            ' With lockrequest True this only returns the cached value and never touches the
            ' network, which is why FromXMLNode uses it.
            If _FileSize < 0 And lockrequest = False Then
                Try
                    _FileSize = WebAid.WebFileSize(_URL)
                Catch ex As Exception

                End Try
            End If
            Return _FileSize
        End Get
        Set(ByVal value As Int64)
            _FileSize = value
        End Set
    End Property
    <Browsable(False)> _
    Public ReadOnly Property IsLoading() As Boolean
        Get
            If Not _Client Is Nothing Then
                Return _Client.IsBusy
            Else
                Return False
            End If
        End Get
    End Property
    Public Sub New()

    End Sub
    Public Sub New(ByVal url As String)
        _URL = url
    End Sub
    ''' <summary>
    ''' Each call creates a fresh WebClient using the system proxy and the default credentials;
    ''' completion and progress arrive through the Handles methods below because _Client is declared
    ''' WithEvents.
    ''' </summary>
    Public Sub LoadAsync()
        _Client = New WebClient()
        _Client.Proxy = WebRequest.GetSystemWebProxy
        _Client.Proxy.Credentials = CredentialCache.DefaultCredentials
        Try
            ' Errors raised while starting the download are shown in a message box and then, like
            ' errors during the transfer, arrive in FileDownloadCompleted through e.Error.
            _Client.DownloadFileAsync(New Uri(_URL), _LocalPath)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)
            onFileDownloadCompleted(_Client, New AsyncCompletedEventArgs(ex, False, Nothing))
        End Try
    End Sub
    ''' <summary>
    ''' Blocking variant: Downloaded becomes True only when DownloadFile returns without error, and
    ''' no completion event is raised. LoadAsync does not set Downloaded.
    ''' </summary>
    Public Sub Load()
        _Client = New WebClient()
        _Client.Proxy = WebRequest.GetSystemWebProxy
        _Client.Proxy.Credentials = CredentialCache.DefaultCredentials
        Try
            _Client.DownloadFile(_URL, _LocalPath)
            _Downloaded = True
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)
        End Try
    End Sub
    Public Sub CancelDownload()
        ' Requires a client created by an earlier Load or LoadAsync; otherwise _Client is Nothing.
        _Client.CancelAsync()
    End Sub
    Friend Overridable Sub onFileDownloadCompleted(ByVal sender As Object, ByVal e As AsyncCompletedEventArgs) Handles _Client.DownloadFileCompleted
        ' Subscribers run before the client is disposed, so they can still use the sender.
        RaiseEvent FileDownloadCompleted(sender, e)
        _Client.Dispose()
    End Sub
    Friend Overridable Sub onDownloadProgressChanged(ByVal sender As Object, ByVal e As DownloadProgressChangedEventArgs) Handles _Client.DownloadProgressChanged
        RaiseEvent DownloadProgressChanged(sender, e)
    End Sub
    Public Function ToXMLNode(ByVal doc As XmlDocument) As XmlNode
        Dim mynode As XmlNode = doc.CreateElement("File")
        Dim murl As XmlAttribute = doc.CreateAttribute("URL")
        murl.Value = _URL
        mynode.Attributes.Append(murl)
        ' Reads the field rather than the property, so serializing never triggers a size query;
        ' unknown sizes (-1) and 0 are omitted.
        If _FileSize > 0 Then
            Dim mlength As XmlAttribute = doc.CreateAttribute("Length")
            mlength.Value = _FileSize.ToString
            mynode.Attributes.Append(mlength)
        End If
        ' The attribute is written only when True, so a missing attribute reads back as False.
        If _IsExecutable = True Then
            Dim mexec As XmlAttribute = doc.CreateAttribute("Executable")
            mexec.Value = _IsExecutable.ToString
            mynode.Attributes.Append(mexec)
        End If
        Return mynode
    End Function
    Public Shared Function FromXMLNode(ByVal node As XmlNode) As clsDownloadFile
        Dim mydownfile As New clsDownloadFile
        ' Unrecognized attributes are ignored, and missing ones keep the defaults of a new
        ' instance.
        For Each att As XmlAttribute In node.Attributes
            Select Case att.Name
                Case "URL"
                    mydownfile.URL = att.Value
                Case "Length"
                    ' Length is parsed as Int64. The check uses FileSize(True) so it triggers no
                    ' web query, and values below 1 go back to unknown.
                    mydownfile.FileSize = CType(att.Value, Int64)
                    If mydownfile.FileSize(True) < 1 Then
                        mydownfile.FileSize = -1
                    End If
                Case "Executable"
                    ' Parses the "True"/"False" text that ToXMLNode writes via Boolean.ToString.
                    mydownfile.IsExecutable = CType(att.Value, Boolean)
            End Select
        Next
        Return mydownfile
    End Function

    Private Function CloneMe() As Object Implements System.ICloneable.Clone
        ' MemberwiseClone is shallow, so the clone shares the current WebClient reference; the
        ' size is reset so the clone queries it again.
        Dim lpobj As clsDownloadFile = CType(Me.MemberwiseClone(), clsDownloadFile)
        lpobj.FileSize = -1
        Return lpobj
    End Function
    Public Function Clone() As clsDownloadFile
        Return CType(Me.CloneMe(), clsDownloadFile)
    End Function
    Public Sub Delete()
        ' Removes the file at LocalPath; Downloaded is left unchanged.
        File.Delete(_LocalPath)
    End Sub
    Public Shared Function GetTempPath() As String
        ' Each call yields a new random subfolder under the temp directory, application title and
        ' "Download", and creates it if needed.
        Dim tp As String = Path.GetTempPath & My.Application.Info.Title & "\Download\" & Path.GetRandomFileName
        If Not Directory.Exists(tp) Then
            Directory.CreateDirectory(tp)
        End If
        Return tp
    End Function
End Class
