Public Class ReleaseListTests
    <Fact>
    Sub FromStringReadsTheOneLineFormat()
        Dim list As ReleaseList = ReleaseList.FromString("2.0.0.0;http://127.0.0.1:8000/setup.exe|http://127.0.0.1:8000/readme.txt;Demo;Fixes")
        Dim r As clsRelease = list.Item(0)
        Assert.Single(list)
        Assert.Equal(ReleaseState.Released, r.State)
        Assert.Equal("Demo", r.Name)
        Assert.Equal("2.0.0.0", r.Version.ToString)
        Assert.Equal(2, r.Files.Count)
        Assert.Equal(0, r.ExecutableIndex)
        Assert.Equal("Fixes", r.Comment)
    End Sub
End Class
