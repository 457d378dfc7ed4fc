Imports System.Threading

Public Class DownloadTests
    ''' <summary>
    ''' Every test gets its own new folder, and the download test removes this folder through
    ''' DeleteDownloadDirectory.
    ''' </summary>
    Private ReadOnly _Dir As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName

    <Fact>
    Sub DownloadFileWritesItsNodeOnlyWithKnownValues()
        Dim doc As New XmlDocument
        Dim plain As XmlNode = New clsDownloadFile("http://127.0.0.1/dir/setup.tar.gz").ToXMLNode(doc)
        ' When size and executable flag are unknown, only the URL attribute is written.
        Assert.Equal("<File URL=""http://127.0.0.1/dir/setup.tar.gz"" />", plain.OuterXml)
        Dim f As clsDownloadFile = clsDownloadFile.FromXMLNode(New clsDownloadFile("http://127.0.0.1/a.exe") With {.FileSize = 5, .IsExecutable = True}.ToXMLNode(doc))
        Assert.Equal({"http://127.0.0.1/a.exe", "5", "True"}, {f.URL, f.FileSize(True).ToString, f.IsExecutable.ToString})
        ' 3000000000 is beyond the Integer range, so this checks that the size survives the round
        ' trip as a Long.
        Assert.Equal(3000000000L, clsDownloadFile.FromXMLNode(New clsDownloadFile("x") With {.FileSize = 3000000000L}.ToXMLNode(doc)).FileSize(True))
        ' An unknown size stays -1 through two round trips. A Length of 0 in release XML also ends
        ' as -1.
        Assert.Equal(-1, clsDownloadFile.FromXMLNode(clsDownloadFile.FromXMLNode(plain).ToXMLNode(doc)).FileSize(True))
        Assert.Equal(-1, clsDownloadFile.FromXMLNode(ReleaseList.FromXML("<ReleaseList><Release><File URL=""x"" Length=""0"" /></Release></ReleaseList>").Item(0).Files(0).ToXMLNode(doc)).FileSize(True))
        Dim named As New clsDownloadFile("http://127.0.0.1/dir/setup.tar.gz")
        Assert.Equal({"setup.tar.gz", ".gz"}, {named.FileName, named.Extention})
        ' When the name has no dot, the whole name becomes the extension with a leading dot.
        Assert.Equal(".setup", New clsDownloadFile("http://127.0.0.1/setup").Extention)
    End Sub

    <Fact>
    Sub DownloadFileAsksItsSizeLoadsClonesAndDeletes()
        Using server As New TestServer
            server.Add("a.txt", "hello")
            Dim f As New clsDownloadFile(server.Url & "a.txt") With {.LocalPath = Path.Combine(_Dir, "a.txt")}
            ' FileSize with no argument asks the server, and the HEAD answer gives the length 5.
            ' FileSize(True) gives the stored value: 5 on the original and -1 on the clone.
            Assert.Equal(5, f.FileSize)
            f.Load()
            Assert.Equal("hello", File.ReadAllText(f.LocalPath))
            Dim copy As clsDownloadFile = f.Clone()
            Assert.Equal({f.URL, f.LocalPath, "-1"}, {copy.URL, copy.LocalPath, copy.FileSize(True).ToString})
            Assert.Equal(5, f.FileSize(True))
            ' The clone shares the LocalPath, so deleting through it removes the downloaded file.
            copy.Delete()
            Assert.False(File.Exists(f.LocalPath))
        End Using
    End Sub

    <Fact>
    Sub FileListSumsSizesOnceAndRetargetsLocalPaths()
        Using server As New TestServer
            Dim list As New clsDownloadFileList
            Assert.Equal(0, list.DownloadSize)
            list.Add(New clsDownloadFile("http://127.0.0.1/a.exe") With {.FileSize = 500, .LocalPath = "old"})
            ' Until a download directory is set, a given LocalPath stays as it is.
            Assert.Equal("old", list(0).LocalPath)
            list.Add(New clsDownloadFile(server.Url & "missing.bin"))
            ' Setting the directory retargets the files already in the list and also those added
            ' later by AddRange or Add, each to the directory joined with its file name.
            list.DownloadDirectory = _Dir
            list.AddRange({New clsDownloadFile("http://127.0.0.1/c.dll") With {.FileSize = 2000}})
            list.Add(New clsDownloadFile("http://127.0.0.1/d.txt") With {.FileSize = 1})
            Assert.Equal({"a.exe", "missing.bin", "c.dll", "d.txt"}.Select(Function(n) Path.Combine(_Dir, n)), list.Select(Function(f) f.LocalPath))
            ' missing.bin has no size and the server answers 404, so DefaultFileSize is counted
            ' for it.
            Assert.Equal(500 + clsDownloadFile.DefaultFileSize + 2000 + 1, list.DownloadSize)
            list(0).FileSize = 1
            ' Changing a size after the first sum leaves the total unchanged, which shows the sum
            ' is computed once and kept.
            Assert.Equal(500 + clsDownloadFile.DefaultFileSize + 2000 + 1, list.DownloadSize)
        End Using
    End Sub

    ''' <summary>
    ''' Loads the files with a clsDownload, its notices coming on this thread as in a form, and
    ''' gives its completion and progress notices.
    ''' </summary>
    Private Function Load(ByVal server As TestServer, ByVal cancel As Boolean, ParamArray names() As String) As Tuple(Of clsDownload, clsDownloadEventArgs, List(Of DownloadProgressEventArgs))
        Dim dl As New clsDownload
        For Each n As String In names
            dl.Files.Add(New clsDownloadFile(server.Url & n))
        Next
        dl.DownloadDirectory = _Dir
        Dim result As clsDownloadEventArgs = Nothing
        Dim progress As New List(Of DownloadProgressEventArgs)
        ' With a WindowsFormsSynchronizationContext on the test thread, notices posted through it
        ' run only while this thread pumps messages. WaitFor pumps them with Application.DoEvents.
        ' It is set before LoadAsync is called.
        SynchronizationContext.SetSynchronizationContext(New WindowsFormsSynchronizationContext)
        AddHandler dl.ProgressChanged, Sub(s, e) progress.Add(e)
        AddHandler dl.DownloadCompleted, Sub(s, e) result = e
        dl.LoadAsync()
        ' IsBusy must already be True when LoadAsync returns, so a cancel hits a running download.
        Assert.True(dl.IsBusy)
        If cancel Then dl.CancelDownload()
        ' Only the completion handler sets result, so the wait ends when DownloadCompleted has
        ' been raised.
        Assert.True(TestServer.WaitFor(Function() result IsNot Nothing))
        Assert.False(dl.IsBusy)
        Return Tuple.Create(dl, result, progress)
    End Function

    <Fact>
    Sub DownloadLoadsAllFilesWithProgressAndDeletesItsFolder()
        Using server As New TestServer
            ' New Byte(199999) holds 200000 bytes, and "bbb" adds 3, which gives the expected Size
            ' of 200003.
            server.Files("big.bin") = New Byte(199999) {}
            server.Add("b.txt", "bbb")
            Dim r = Load(server, False, "big.bin", "b.txt")
            Assert.Equal({True, False, Nothing}, {r.Item2.Success, r.Item2.Canceled, r.Item2.FileName})
            Assert.Equal(200003, r.Item1.Size)
            Assert.Equal("bbb", File.ReadAllText(Path.Combine(_Dir, "b.txt")))
            Assert.True(r.Item1.Files.All(Function(f) f.Downloaded))
            Dim last As DownloadProgressEventArgs = r.Item3.Last
            ' The last notice must show 100 for both overall and file progress and the full 200003
            ' bytes received.
            Assert.Equal({100, 100, 200003}, {last.Progress, last.FileProgress, last.BytesReceived})
            Assert.Equal("b.txt", last.FileName)
            ' At least one notice for big.bin comes before it is complete, so progress arrives in
            ' steps.
            Assert.Contains(r.Item3, Function(p) p.FileName = "big.bin" AndAlso p.Progress < 100)
            Assert.True(last.Speed > 0)
            ' Passing False still removes the whole folder, which the next assertion checks.
            r.Item1.DeleteDownloadDirectory(False)
            Assert.False(Directory.Exists(_Dir))
        End Using
    End Sub

    <Fact>
    Sub DownloadReportsCancelAndAFailedFile()
        Using server As New TestServer
            ' New Byte(20000000) holds 20000001 bytes, so the download is still running when the
            ' cancel arrives.
            server.Files("big.bin") = New Byte(20000000) {}
            server.Add("a.txt", "a")
            Dim canceled = Load(server, True, "big.bin").Item2
            Assert.Equal({False, True}, {canceled.Success, canceled.Canceled})
            ' The second file answers 404, so the run fails without being cancelled and FileName
            ' names the file that failed.
            Dim failed = Load(server, False, "a.txt", "missing.txt").Item2
            Assert.Equal({False, False}, {failed.Success, failed.Canceled})
            Assert.Equal("missing.txt", failed.FileName)
        End Using
    End Sub
End Class
