Imports System.IO
Imports System.Net
Imports System.ComponentModel

''' <summary>
''' Loads the files of a list one after another into one folder.
''' </summary>
Public Class clsDownload
    ''' <summary>
    ''' Files load in list order into one folder; DownloadDirectory and Size are read from and
    ''' written through this list.
    ''' </summary>
    Private ReadOnly _Files As New clsDownloadFileList
    ''' <summary>
    ''' Holds the file now loading, and is Nothing when idle, finished, failed or cancelled; IsBusy
    ''' reports exactly this. WithEvents moves the progress and completion handlers to each new file
    ''' as it is assigned.
    ''' </summary>
    Private WithEvents _Current As clsDownloadFile
    Private _Index As Integer
    ''' <summary>
    ''' Bytes of the files already finished.
    ''' </summary>
    Private _BytesDone As Int64
    Private _Start As Date
    Public Event ProgressChanged(ByVal sender As Object, ByVal e As DownloadProgressEventArgs)
    Public Event DownloadCompleted(ByVal sender As Object, ByVal e As clsDownloadEventArgs)
    Public ReadOnly Property Files As clsDownloadFileList
        Get
            Return _Files
        End Get
    End Property
    Public Property DownloadDirectory As String
        Get
            Return _Files.DownloadDirectory
        End Get
        Set(ByVal value As String)
            _Files.DownloadDirectory = value
        End Set
    End Property
    Public ReadOnly Property Size As Int64
        Get
            Return _Files.DownloadSize
        End Get
    End Property
    Public ReadOnly Property IsBusy As Boolean
        Get
            Return _Current IsNot Nothing
        End Get
    End Property
    Public Sub New()

    End Sub
    ''' <summary>
    ''' Resets the counters and starts the first file. Each completed file starts the next one from
    ''' _Current_FileDownloadCompleted, so only one file loads at a time. An empty list raises a
    ''' successful DownloadCompleted at once.
    ''' </summary>
    Public Sub LoadAsync()
        _Index = 0
        _BytesDone = 0
        _Start = Now
        LoadNext()
    End Sub
    Private Sub LoadNext()
        If _Index < _Files.Count Then
            _Current = _Files(_Index)
            _Current.LoadAsync()
        Else
            _Current = Nothing
            RaiseEvent DownloadCompleted(Me, New clsDownloadEventArgs(True, False))
        End If
    End Sub
    ''' <summary>
    ''' Precondition: a file is loading (IsBusy is True).
    ''' </summary>
    Public Sub CancelDownload()
        _Current.CancelDownload()
    End Sub
    ''' <summary>
    ''' Deletes the files that reached the disk, then the folder. With recursive False,
    ''' Directory.Delete throws if anything else is left in the folder.
    ''' </summary>
    Public Sub DeleteDownloadDirectory(ByVal recursive As Boolean)
        For Each f As clsDownloadFile In _Files
            If File.Exists(f.LocalPath) Then f.Delete()
        Next
        Directory.Delete(DownloadDirectory, recursive)
    End Sub
    Private Sub _Current_DownloadProgressChanged(ByVal sender As Object, ByVal e As DownloadProgressChangedEventArgs) Handles _Current.DownloadProgressChanged
        ' Without a synchronization context a late notice may come after the file has finished.
        Dim running As clsDownloadFile = _Current
        If running Is Nothing Then Exit Sub
        ' Overall bytes are the finished files' bytes plus what this file has received so far.
        ' Example: with a 100000-byte file finished and 20000 bytes of the next received against a
        ' Size of 200000, this gives 120000 bytes and 60 percent.
        Dim received As Int64 = _BytesDone + e.BytesReceived
        Dim args As New DownloadProgressEventArgs(CInt(received * 100 / Size), e.ProgressPercentage, running.FileName)
        args.BytesReceived = received
        ' Averages speed since LoadAsync, with a floor of 1 ms to avoid dividing by zero. Example:
        ' 120000 bytes after 4 s gives 30000 bytes per second.
        args.Speed = CLng(received / Math.Max((Now - _Start).TotalSeconds, 0.001))
        RaiseEvent ProgressChanged(Me, args)
    End Sub
    Private Sub _Current_FileDownloadCompleted(ByVal sender As Object, ByVal e As AsyncCompletedEventArgs) Handles _Current.FileDownloadCompleted
        Dim finished As clsDownloadFile = _Current
        ' A cancel or an error stops the chain, so the remaining files are not loaded; an error
        ' also names the file that failed.
        If e.Cancelled Then
            _Current = Nothing
            RaiseEvent DownloadCompleted(Me, New clsDownloadEventArgs(False, True))
        ElseIf e.Error IsNot Nothing Then
            _Current = Nothing
            RaiseEvent DownloadCompleted(Me, New clsDownloadEventArgs(False, False, finished.FileName))
        Else
            finished.Downloaded = True
            ' Counts the length on disk rather than the announced size, so later progress builds
            ' on what was actually written.
            _BytesDone += New FileInfo(finished.LocalPath).Length
            _Index += 1
            LoadNext()
        End If
    End Sub
End Class
