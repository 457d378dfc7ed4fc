''' <summary>
''' Tests the license dialog, UpdateMessages and WebAid, and the progress bar. The license dialog is
''' checked for its texts and for the result each button gives. UpdateMessages is checked on XML
''' round trips and on partial files. WebAid is checked on file names, extensions and size text
''' taken from URLs, and on HEAD, read and reachability checks against a TestServer. The progress
''' bar is checked on how it clamps values and builds its text. The tests share no state. Each web
''' check starts its own server, and each dialog is created, answered and disposed within one pass
''' of the loop.
''' </summary>
Public Class HelpersTests
    <Fact>
    Sub LicenseDialogShowsTextsAndAnswers()
        For Each answer As DialogResult In {DialogResult.OK, DialogResult.Cancel}
            Using dlg As New frmLicenseDialog("App", "Terms")
                ' SetLanguage sets the caption and button texts, while AppName and LicenseText
                ' come from the constructor.
                dlg.SetLanguage(New UpdateMessages With {.LicenseDialogCaption = "Licence", .AcceptButtonText = "Yes", .DeclineButtonText = "No"})
                Dim ok As Button = dlg.Controls.Find("btnOK", True)(0)
                Dim cancel As Button = dlg.Controls.Find("btnCancel", True)(0)
                Assert.Equal({"Licence", "Yes", "No", "App", "Terms"}, {dlg.Text, ok.Text, cancel.Text, dlg.AppName, dlg.LicenseText})
                Dim button As Button = If(answer = DialogResult.OK, ok, cancel)
                ' Clicking the chosen button once the dialog is shown makes ShowDialog return that
                ' button's result with no user input.
                AddHandler dlg.Shown, Sub(s, e) button.PerformClick()
                Assert.Equal(answer, dlg.ShowDialog())
            End Using
        Next
    End Sub

    <Fact>
    Sub UpdateMessagesRoundTripAndPartialFilesKeepDefaults()
        Dim texts As New UpdateMessages With {.StartButtonText = "Go", .FilesExist = "Exists"}
        Dim xml As String = texts.ToXMLNode(New XmlDocument).OuterXml
        Dim doc As New XmlDocument
        doc.LoadXml(xml)
        Dim back As UpdateMessages = UpdateMessages.FromXMLNode(doc.DocumentElement)
        Assert.Equal({"Go", "Exists"}, {back.StartButtonText, back.FilesExist})
        ' Writing the read-back texts again must give the same XML, whether they were read through
        ' XmlDocument or through XElement.
        Assert.Equal(xml, back.ToXMLNode(New XmlDocument).OuterXml)
        Assert.Equal(xml, UpdateMessages.FromXElement(XDocument.Parse(xml).Elements).ToXMLNode(New XmlDocument).OuterXml)
        Dim file As String = Path.GetTempFileName()
        ' The file sets only one known text and adds an unknown element. The unknown element is
        ' ignored, and every text not given keeps its default, as CancelButtonText shows.
        IO.File.WriteAllText(file, "<Texts><UpdateMessages><StartButtonText>Go</StartButtonText><Unknown>x</Unknown></UpdateMessages></Texts>")
        Dim partialTexts As UpdateMessages = UpdateMessages.FromXmlFile(file)
        Assert.Equal({"Go", New UpdateMessages().CancelButtonText}, {partialTexts.StartButtonText, partialTexts.CancelButtonText})
    End Sub

    <Fact>
    Sub WebAidNamesSizesAndReadsFiles()
        Assert.Equal("setup.tar.gz", WebAid.FileNameFromURL("http://127.0.0.1/dir/setup.tar.gz"))
        Assert.Equal(".gz", WebAid.FileExtFromURL("http://127.0.0.1/dir/setup.tar.gz"))
        Assert.Equal(".setup", WebAid.FileExtFromURL("http://127.0.0.1/setup"))
        ' Units step by 1024, and the decimal separator follows the current culture. 1536 is 1.5
        ' kB. 1000 is 0.98 kB and rounds to 1. 2560 is 2.5 kB and shows as 2 with no decimals. MB
        ' is the largest unit, so 3000000000 gives 2861 MB.
        Assert.Equal(1.5.ToString & " kB", WebAid.FileSizeToString(1536, 1))
        Assert.Equal("2 kB", WebAid.FileSizeToString(2560, 0))
        Assert.Equal("1 kB", WebAid.FileSizeToString(1000, 0))
        Assert.Equal("5 MB", WebAid.FileSizeToString(5 * 1048576, 1))
        Assert.Equal(1.3.ToString & " MB", WebAid.FileSizeToString(1363149, 1))
        Assert.Equal("2861 MB", WebAid.FileSizeToString(3000000000L, 1))
        Using server As New TestServer
            server.Add("a.txt", "hello")
            Assert.Equal(5, WebAid.WebFileSize(server.Url & "a.txt"))
            ' A 404 answer gives -1 as the size.
            Assert.Equal(-1, WebAid.WebFileSize(server.Url & "missing.txt"))
            Assert.Equal("hello", WebAid.ReadInternetFile(server.Url & "a.txt"))
            Assert.True(WebAid.IsWebAvailable(server.Url & "a.txt"))
            Assert.False(WebAid.IsWebAvailable(server.Url & "missing.txt"))
            ' FreePort gives a port where nothing listens, so a refused connection must give
            ' False.
            Assert.False(WebAid.IsWebAvailable("http://127.0.0.1:" & TestServer.FreePort() & "/"))
        End Using
    End Sub

    <Fact>
    Sub ProgressBarClampsAndWritesItsText()
        Dim bar As New ctlXProgressBar With {.Minimum = 10, .Maximum = 110, .Prefix = "P", .Suffix = "S"}
        ' Values outside Minimum to Maximum are clamped to the nearer end.
        bar.Value = 200
        Assert.Equal(110, bar.Value)
        bar.Value = 0
        Assert.Equal(10, bar.Value)
        bar.Value = 35
        ' The percentage is (35 - 10) / (110 - 10) * 100, which is 25.
        Assert.Equal(25.0F, bar.GetPercentage)
        Assert.Equal("P25%S", bar.GetText)
        bar.ShowValue = True
        ' ShowValue puts the raw value 35 between Prefix and Suffix instead of the percentage.
        Assert.Equal("P35S", bar.GetText)
        bar.ShowValue = False
        bar.Caption = "C"
        ' A Caption replaces the whole text, prefix and suffix included.
        Assert.Equal("C", bar.GetText)
        bar.Maximum = 5
        ' A Maximum below Minimum pulls Minimum and Value down with it, so all three become 5.
        Assert.Equal({5, 5, 5}, {bar.Minimum, bar.Maximum, bar.Value})
        bar.ShowPercentage = True
        bar.Value = 7
        ' With Minimum equal to Maximum, the percentage is 0, and the value 7 is clamped to 5.
        Assert.Equal("P0%S", bar.GetText)
    End Sub
End Class
