' Holds the set of files to download and keeps each item's LocalPath pointing into
' DownloadDirectory. Paths are rewritten when the directory changes and when items are added
' through the Add or AddRange defined here. DownloadSize gives a cached total for the whole list.
Imports System.IO
Imports System.ComponentModel
Imports System.Collections.Generic

<Serializable()> _
<TypeConverter(GetType(CollectionConverter))> _
Public Class clsDownloadFileList
    Inherits List(Of clsDownloadFile)
    Private _Size As Int64 = -1
    Private _DownloadDirectory As String
    Public ReadOnly Property DownloadSize() As Int64
        Get
            ' Sums every file's size once and caches it in _Size, using DefaultFileSize for
            ' unknown ones; for example, known sizes 500 and 700 plus one unknown give 500 + 700 +
            ' 1,048,576 = 1,049,776. Reading f.FileSize may query the web for each unknown file.
            ' An empty list returns 0.
            If Me.Count > 0 Then
                If _Size = -1 Then
                    Dim s As Long
                    s = 0
                    For Each f As clsDownloadFile In Me
                        s += If(f.FileSize < 0, clsDownloadFile.DefaultFileSize, f.FileSize)
                    Next
                    _Size = s
                    Return _Size
                Else
                    Return _Size
                End If
            Else
                Return 0
            End If
        End Get
    End Property
    Public Property DownloadDirectory As String
        Get
            Return _DownloadDirectory
        End Get
        Set(ByVal value As String)
            _DownloadDirectory = value
            For Each it As clsDownloadFile In Me
                it.LocalPath = Path.Combine(_DownloadDirectory, it.FileName)
            Next
        End Set
    End Property
    Public Sub Add(ByVal item As clsDownloadFile)
        ' In VB an unset (Nothing) string equals "", so without a directory the item's LocalPath
        ' is left as is. This Add shadows List.Add, so calls made through a List(Of
        ' clsDownloadFile) reference skip the path assignment.
        If _DownloadDirectory <> "" Then
            item.LocalPath = Path.Combine(_DownloadDirectory, item.FileName)
        End If
        MyBase.Add(item)
    End Sub
    Public Overloads Sub AddRange(ByVal collection As IEnumerable(Of clsDownloadFile))
        If _DownloadDirectory <> "" Then
            ' Paths are assigned before the base AddRange, so the collection is enumerated twice.
            For Each item As clsDownloadFile In collection
                item.LocalPath = Path.Combine(_DownloadDirectory, item.FileName)
            Next
        End If
        MyBase.AddRange(collection)
    End Sub
    Public Sub New()

    End Sub

End Class
