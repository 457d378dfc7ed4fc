''' <summary>
''' Tests ReleaseList reading and writing. It reads the one-line text format and XML given as a
''' file, text, a stream or a TestServer URL, and it fills a ListView. TwoReleases builds a list
''' with a work-in-progress beta and a released stable version, and AsXml turns a list into XML
''' text. Each reader's result is compared through AsXml against the list that was written, so every
''' field must round-trip. Tests that read from a URL start their own server and dispose it at the
''' end.
''' </summary>
Public Class ReleaseListTests
    <Fact>
    Sub FromStringReadsTheOneLineFormat()
        ' The fields are version, file URLs joined by "|", name and comment. The release is
        ' Released, the first file is the executable, and the second is not.
        Dim list As ReleaseList = ReleaseList.FromString("2.0.0.0;http://127.0.0.1:8000/setup.exe|http://127.0.0.1:8000/readme.txt;Demo;Fixes")
        Dim r As clsRelease = list.Item(0)
        Assert.Single(list)
        Assert.Equal(ReleaseState.Released, r.State)
        Assert.Equal("Demo", r.Name)
        Assert.Equal("2.0.0.0", r.Version.ToString)
        Assert.Equal({"setup.exe", "readme.txt"}, r.Files.Select(Function(f) f.FileName))
        Assert.Equal(0, r.ExecutableIndex)
        Assert.False(r.Files(1).IsExecutable)
        Assert.Equal("Fixes", r.Comment)
    End Sub

    <Fact>
    Sub WithoutTitleTheApplicationTitleIsTakenAndTheTextFileIsRead()
        Using server As New TestServer
            server.Add("list.txt", "2.1;http://127.0.0.1/a.exe")
            ' The line has no name field, yet Name is filled and Comment stays Nothing. An empty
            ' name field followed by a comment gives the same name.
            Dim r As clsRelease = ReleaseList.FromTextFile(server.Url & "list.txt").Release
            Assert.Equal("2.1", r.Version.ToString)
            Assert.Null(r.Comment)
            Assert.False(String.IsNullOrEmpty(r.Name))
            Assert.Equal(r.Name, ReleaseList.FromString("2.1;http://127.0.0.1/a.exe;;Note").Release.Name)
        End Using
    End Sub

    Private Shared Function TwoReleases() As ReleaseList
        ' Beta is a work in progress, so Release is expected to pick Stable.
        Dim beta As New clsRelease With {.Name = "Beta", .Tag = "beta", .State = ReleaseState.WorkInProgress, .Version = New ReleaseVersion("3.0"), .ReleaseDate = New Date(2026, 3, 1)}
        Dim stable As New clsRelease With {.Name = "Stable", .Tag = "stable", .State = ReleaseState.Released, .Version = New ReleaseVersion("2.0.0.7"),
            .ReleaseDate = New Date(2026, 1, 31), .Comment = "Fixes", .License = "Licence text"}
        stable.Files.Add(New clsDownloadFile("http://127.0.0.1/readme.txt") With {.FileSize = 12})
        stable.Files.Add(New clsDownloadFile("http://127.0.0.1/setup.exe") With {.IsExecutable = True})
        Return New ReleaseList From {beta, stable}
    End Function

    Private Shared Function AsXml(ByVal list As ReleaseList) As String
        Return list.ToXMLNode(New XmlDocument).OuterXml
    End Function

    <Fact>
    Sub XmlListReadsBackFromFileTextStreamAndUrl()
        Dim list As ReleaseList = TwoReleases()
        Dim file As String = Path.GetTempFileName()
        list.WriteXML(file)
        Using server As New TestServer
            server.Files("list.xml") = IO.File.ReadAllBytes(file)
            ' File, text, stream and URL reading must each give exactly the XML of the list that
            ' was written.
            For Each read As ReleaseList In {ReleaseList.FromFile(file), ReleaseList.FromXML(IO.File.ReadAllText(file)),
                    ReleaseList.FromStream(New StreamReader(file)), ReleaseList.FromURL(server.Url & "list.xml")}
                Assert.Equal(AsXml(list), AsXml(read))
                Assert.Equal("Stable", read.Release.Name)
                Assert.Equal(New Date(2026, 1, 31), read.Release.ReleaseDate)
                Assert.Equal("Licence text", read.Release.License)
                ' The stored size 12 survives, and ExecutableIndex follows the file marked
                ' IsExecutable, the second one.
                Assert.Equal(12, read.Release.Files(0).FileSize(True))
                Assert.Equal(1, read.Release.ExecutableIndex)
                ' The indexer finds a release by its Tag and gives Nothing for an unknown one.
                Assert.Equal(ReleaseState.WorkInProgress, read("beta").State)
                Assert.Null(read("none"))
            Next
        End Using
    End Sub

    <Fact>
    Sub ReleaseFromXmlSkipsUnknownElementsAndKeepsDefaults()
        ' The unknown Extra element is skipped. State stays Released, Files stays empty and
        ' ExecutableIndex stays -1.
        Dim r As clsRelease = ReleaseList.FromXML("<ReleaseList><Release><Name>A</Name><Extra>x</Extra></Release></ReleaseList>").Item(0)
        Assert.Equal("A", r.Name)
        Assert.Equal(ReleaseState.Released, r.State)
        Assert.Empty(r.Files)
        Assert.Equal(-1, r.ExecutableIndex)
        ' A list whose only release is Suspended has no Release and gives Nothing.
        Assert.Null(ReleaseList.FromXML("<ReleaseList><Release><State>Suspended</State></Release></ReleaseList>").Release)
    End Sub

    <Fact>
    Sub ListFillsAListView()
        Dim lv As New ListView
        Dim list As ReleaseList = TwoReleases()
        list.List(lv)
        ' Calling List a second time still leaves two items, so earlier items are not kept twice.
        list.List(lv)
        Assert.Equal(2, lv.Items.Count)
        Assert.Equal({"Stable", "2.0.0.7", "Released", "31.01.2026", "Fixes"}, lv.Items(1).SubItems.Cast(Of ListViewItem.ListViewSubItem).Select(Function(s) s.Text))
        ' Each item's Tag holds its index in the list, 1 for Stable.
        Assert.Equal(1, lv.Items(1).Tag)
        ' The group is reported only after CreateLVGroup has added it.
        Assert.False(list.LVGroupExits("g", lv))
        list.CreateLVGroup("g", lv)
        Assert.True(list.LVGroupExits("g", lv))
    End Sub
End Class
