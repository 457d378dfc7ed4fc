''' <summary>
''' xUnit tests that serve release lists and files from a local TestServer and drive AutoUpdate and
''' the update dialog from search to install offer. They cover search results for XML and text
''' lists, the stored ignored version, a full two-file download, and a cancelled one. The ignored
''' version lives in one file shared by every AutoUpdate instance, so tests reset it before
''' searching.
''' </summary>
Public Class AutoUpdateTests
    Private Shared Function Search(ByVal url As String, ByVal current As String) As UpdateSearchResult
        Return New AutoUpdate With {.UpdateURL = url, .CurrentVersion = current}.SearchForUpdate()
    End Function

    ''' <summary>
    ''' Searches the whole control tree by name; a missing control throws when index 0 is taken.
    ''' </summary>
    Private Shared Function Find(ByVal dlg As Form, ByVal name As String) As Control
        Return dlg.Controls.Find(name, True)(0)
    End Function

    <Fact>
    Sub SearchForUpdateTellsYesNoAndError()
        Using server As New TestServer
            Dim line As String = "2.0;" & server.Url & "setup.exe;Demo"
            Dim list As ReleaseList = ReleaseList.FromString(line)
            server.Add("list.txt", line)
            server.Add("list.xml", list.ToXMLNode(New XmlDocument).OuterXml)
            ' list.xml was serialized before this change, so only suspended.xml carries the
            ' Suspended state. With no Released entry in it, its search gives No.
            list.Item(0).State = ReleaseState.Suspended
            server.Add("suspended.xml", list.ToXMLNode(New XmlDocument).OuterXml)
            server.Add("new.txt", "999.0;" & server.Url & "setup.exe")
            server.Add("old.txt", "0.0.0.1;" & server.Url & "setup.exe")
            Dim updater As New AutoUpdate With {.UpdateURL = server.Url & "list.xml", .CurrentVersion = "1.9"}
            updater.ResetIgnoredVersion()
            Dim found As UpdateEventArgs = Nothing
            AddHandler updater.UpdateSearchFinished, Sub(s, e) found = e
            Assert.Equal(UpdateSearchResult.Yes, updater.SearchForUpdate())
            Assert.Equal({"Yes", "Demo"}, {found.SearchResult.ToString, found.Release.Name})
            For Each name As String In {"list.txt", "list.xml"}
                ' 2.0 is newer than 1.9.9, equal to 2.0, and older than 10.0, because the versions
                ' compare numerically rather than as text.
                Assert.Equal(UpdateSearchResult.Yes, Search(server.Url & name, "1.9.9"))
                Assert.Equal(UpdateSearchResult.No, Search(server.Url & name, "2.0"))
                Assert.Equal(UpdateSearchResult.No, Search(server.Url & name, "10.0"))
            Next
            Assert.Equal(UpdateSearchResult.No, Search(server.Url & "suspended.xml", "1.0"))
            Assert.Equal(UpdateSearchResult.Yes, Search(server.Url & "new.txt", "System"))
            Assert.Equal(UpdateSearchResult.No, Search(server.Url & "old.txt", "System"))
            ' A missing file and a port that nothing listens on both end in Error rather than an
            ' exception.
            Assert.Equal(UpdateSearchResult.Error, Search(server.Url & "missing.xml", "1.0"))
            Assert.Equal(UpdateSearchResult.Error, Search("http://127.0.0.1:" & TestServer.FreePort() & "/list.txt", "1.0"))
        End Using
    End Sub

    <Fact>
    Sub IgnoredVersionIsKeptUntilReset()
        Using server As New TestServer
            server.Add("list.txt", "2.0;" & server.Url & "setup.exe")
            Dim updater As New AutoUpdate
            updater.ResetIgnoredVersion()
            Assert.Equal("None", updater.IgnoredVersion)
            updater.IgnoredVersion = "2.0"
            ' A fresh instance reads the value back, which shows it is stored in the shared file
            ' rather than in the object.
            Assert.Equal("2.0", New AutoUpdate().IgnoredVersion)
            Assert.Equal(UpdateSearchResult.No, Search(server.Url & "list.txt", "1.0"))
            Call New AutoUpdate().ResetIgnoredVersion()
            Assert.Equal("None", updater.IgnoredVersion)
            Assert.Equal(UpdateSearchResult.Yes, Search(server.Url & "list.txt", "1.0"))
        End Using
    End Sub

    ''' <summary>
    ''' Opens the update dialog for a release of setup.exe and readme.txt and clicks Start.
    ''' </summary>
    Private Shared Function StartDialog(ByVal server As TestServer, ByVal updater As AutoUpdate) As frmUpdateDialog
        server.Add("readme.txt", "read me")
        ' Two files make the dialog show both progress bars; Demo and Fixes become the name and
        ' comment checked below.
        server.Add("list.txt", "2.0;" & server.Url & "setup.exe|" & server.Url & "readme.txt;Demo;Fixes")
        updater.UpdateURL = server.Url & "list.txt"
        updater.CurrentVersion = "1.0"
        updater.ResetIgnoredVersion()
        Assert.Equal(UpdateSearchResult.Yes, updater.SearchForUpdate())
        Dim dlg As New frmUpdateDialog(updater)
        dlg.Show()
        Assert.Equal({"Update", "Demo", "Fixes", updater.Messages.NewVersionAvailable, "Start..."},
                     {dlg.Text, Find(dlg, "lblAppName").Text, Find(dlg, "txtComment").Text, Find(dlg, "MessageLabel").Text, Find(dlg, "btnStart").Text})
        Assert.False(Find(dlg, "btnInstall").Visible)
        CType(Find(dlg, "btnStart"), Button).PerformClick()
        Return dlg
    End Function

    <Fact>
    Sub DialogDownloadsTheReleaseAndOffersInstall()
        Using server As New TestServer
            ' setup.exe is 100000 bytes, and its exact length is checked after the download.
            server.Files("setup.exe") = New Byte(99999) {}
            Dim updater As New AutoUpdate
            Using dlg As frmUpdateDialog = StartDialog(server, updater)
                ' The download runs asynchronously, so WaitFor polls until the Install button
                ' appears.
                Assert.True(TestServer.WaitFor(Function() Find(dlg, "btnInstall").Visible))
                Assert.Equal({updater.Messages.ExitAndInstall, "Installieren"}, {Find(dlg, "MessageLabel").Text, Find(dlg, "btnInstall").Text})
                Assert.Equal(100000, New FileInfo(updater.Download.Files(updater.Release.ExecutableIndex).LocalPath).Length)
                Assert.Equal("read me", File.ReadAllText(updater.Download.Files(1).LocalPath))
                ' Checks the release's own file object, not the clone that DownloadUpdate loaded.
                Assert.Equal(-1, updater.Release.Files(0).FileSize(True))
                updater.Download.DeleteDownloadDirectory(True)
                ' The label is kept so it can be checked after Close. With the dialog's handlers
                ' detached, a second download cancelled on the same updater must leave the message
                ' unchanged.
                Dim label As Control = Find(dlg, "MessageLabel")
                dlg.Close()
                updater.DownloadUpdate()
                updater.CancelDownload()
                Assert.True(TestServer.WaitFor(Function() Not updater.IsBusy))
                Assert.Equal(updater.Messages.ExitAndInstall, label.Text)
                updater.Download.DeleteDownloadDirectory(True)
            End Using
        End Using
    End Sub

    <Fact>
    Sub CancelledDialogDeletesItsFolder()
        Using server As New TestServer
            ' About 50 MB, so the download is still running when it is cancelled.
            server.Files("setup.exe") = New Byte(50000000) {}
            Dim updater As New AutoUpdate
            Using dlg As frmUpdateDialog = StartDialog(server, updater)
                Assert.True(updater.IsBusy)
                updater.CancelDownload()
                Assert.True(TestServer.WaitFor(Function() Find(dlg, "btnInstall").Visible))
                Assert.Equal({updater.Messages.DownloadCanceledByUser, "OK"}, {Find(dlg, "MessageLabel").Text, Find(dlg, "btnInstall").Text})
                ' With SaveAsDialog off, the download went into a temporary folder, which the
                ' dialog deletes on a user cancel.
                Assert.False(Directory.Exists(updater.Download.DownloadDirectory))
                CType(Find(dlg, "btnInstall"), Button).PerformClick()
                ' After a cancelled download, the Install button closes the dialog with Abort.
                Assert.Equal(DialogResult.Abort, dlg.DialogResult)
            End Using
        End Using
    End Sub
End Class
