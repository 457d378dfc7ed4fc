''' <summary>
''' Two EventArgs types carry download notifications. DownloadProgressEventArgs holds a file name, a
''' received byte count, an overall and a per-file progress value, and a speed. clsDownloadEventArgs
''' holds whether a download succeeded or was canceled, and which file it concerned. Both only store
''' values behind read-write properties and do no checks, so whoever raises them supplies the
''' values. The download classes in this document raise WebClient's own argument types instead of
''' these.
''' </summary>
Public Class DownloadProgressEventArgs
    Inherits EventArgs
    Private _FileName As String
    Private _BytesReceived As Int64
    Private _Progress As Int32
    Private _FileProgress As Int32
    Private _Speed As Int64
    Public Sub New()

    End Sub
    ''' <summary>
    ''' Sets only the two progress values and the name; BytesReceived and Speed stay 0 until their
    ''' setters are used.
    ''' </summary>
    Public Sub New(ByVal fullprogress As Int32, ByVal currfileprogress As Int32, ByVal filename As String)
        _Progress = fullprogress
        _FileProgress = currfileprogress
        _FileName = filename
    End Sub
    Public Property FileName As String
        Get
            Return _FileName
        End Get
        Set(ByVal value As String)
            _FileName = value
        End Set
    End Property
    Public Property BytesReceived As Int64
        Get
            Return _BytesReceived
        End Get
        Set(ByVal value As Int64)
            _BytesReceived = value
        End Set
    End Property
    Public Property Progress As Int32
        Get
            Return _Progress
        End Get
        Set(ByVal value As Int32)
            _Progress = value
        End Set
    End Property
    Public Property FileProgress As Int32
        Get
            Return _FileProgress
        End Get
        Set(ByVal value As Int32)
            _FileProgress = value
        End Set
    End Property
    Public Property Speed As Int64
        Get
            Return _Speed
        End Get
        Set(ByVal value As Int64)
            _Speed = value
        End Set
    End Property
End Class
''' <summary>
''' Completion result. Success and Canceled are independent flags, so a handler must read both to
''' tell a finished, aborted or failed transfer apart.
''' </summary>
Public Class clsDownloadEventArgs
    Inherits EventArgs
    Private _Success As Boolean
    Private _Canceled As Boolean
    Private _FileName As String

    Public Sub New()

    End Sub

    ''' <summary>
    ''' FileName stays Nothing with this overload; handlers that need the name must use the
    ''' three-argument constructor.
    ''' </summary>
    Public Sub New(ByVal success As Boolean, ByVal canceled As Boolean)
        _Success = success
        _Canceled = canceled
    End Sub
    Public Sub New(ByVal success As Boolean, ByVal canceled As Boolean, ByVal filename As String)
        _Success = success
        _Canceled = canceled
        _FileName = filename
    End Sub

    Public Property Success As Boolean
        Get
            Return _Success
        End Get
        Set(ByVal value As Boolean)
            _Success = value
        End Set
    End Property

    Public Property Canceled As Boolean
        Get
            Return _Canceled
        End Get
        Set(ByVal value As Boolean)
            _Canceled = value
        End Set
    End Property
    Public Property FileName As String
        Get
            Return _FileName
        End Get
        Set(ByVal value As String)
            _FileName = value
        End Set
    End Property
End Class
