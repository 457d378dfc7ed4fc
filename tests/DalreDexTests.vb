Imports DalreDex.VALLAREX_Serializer

Public Class DalreDexTests
    ''' <summary>
    ''' Every test gets its own new folder under the temp path, because xUnit builds a fresh class
    ''' instance for each test, so files from different tests never meet.
    ''' </summary>
    Private ReadOnly _Dir As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName

    <Fact>
    Sub BinaryFilesRoundTripWithAndWithoutCompression()
        Dim items As New List(Of String) From {"a", "b"}
        For Each compression As Boolean In {False, True}
            Dim file As String = Path.Combine(_Dir, compression.ToString)
            ' The longer list is written first and the two-item list over it. Reading back and
            ' comparing bytes with a file written only once shows that a rewrite leaves nothing of
            ' the longer content behind.
            Serialize(compression, file, New List(Of String)(Enumerable.Repeat("longer", 100)))
            Serialize(compression, file, items)
            Assert.Equal(items, DeSerialize(Of List(Of String))(compression, file))
            Serialize(compression, file & "new", items)
            Assert.Equal(IO.File.ReadAllBytes(file & "new"), IO.File.ReadAllBytes(file))
        Next
        ' A file that does not exist is expected to read as an empty list rather than throw.
        Assert.Empty(DeSerialize(Of List(Of String))(Path.Combine(_Dir, "missing")))
        Dim other As String = Path.Combine(_Dir, "other")
        ' The Version is written with the overload that takes no compression flag.
        Serialize(other, New Version(1, 2))
        ' Reading it with a default value is expected to return that default, "none". CloseBoxes
        ' closes any modal box shown during the read so the test cannot block.
        TestServer.CloseBoxes(Sub() Assert.Equal("none", DeSerialize(Of Object)(other, "none")))
    End Sub

    <Fact>
    Sub XmlFilesRoundTrip()
        Dim file As String = Path.Combine(_Dir, "list.xml")
        XML.Serialize(file, New List(Of String) From {"a", "b"})
        Assert.Equal({"a", "b"}, XML.DeSerialize(Of List(Of String))(file))
        Assert.Empty(XML.DeSerialize(Of List(Of String))(Path.Combine(_Dir, "missing.xml")))
        ' The root element is left unclosed, so the XML is broken. Reading it must give an empty
        ' list, and CloseBoxes dismisses the box that comes with the failure.
        IO.File.WriteAllText(file, "<ArrayOfString><string>a</string>")
        TestServer.CloseBoxes(Sub() Assert.Empty(XML.DeSerialize(Of List(Of String))(file)))
    End Sub

    <Fact>
    Sub AidTurnsValuesIntoNodesAndBack()
        Dim doc As New XmlDocument
        ' Each value goes through ToNode and back through the matching NodeTo function, all on one
        ' shared XmlDocument.
        Assert.Equal(New Rectangle(1, 2, 3, 4), XML.Aid.NodeToRectangle(XML.Aid.ToNode(New Rectangle(1, 2, 3, 4), "R", doc)))
        Assert.Equal(New RectangleF(1.5, 2, 3, 4.25), XML.Aid.NodeToRectangleF(XML.Aid.ToNode(New RectangleF(1.5, 2, 3, 4.25), "R", doc)))
        Assert.Equal(New Point(5, -6), XML.Aid.NodeToPoint(XML.Aid.ToNode(New Point(5, -6), "P", doc)))
        Assert.Equal(New PointF(0.5, 7), XML.Aid.NodeToPointF(XML.Aid.ToNode(New PointF(0.5, 7), "P", doc)))
        Assert.Equal(New Size(8, 9), XML.Aid.NodeToSize(XML.Aid.ToNode(New Size(8, 9), "S", doc)))
        Assert.Equal(New SizeF(8.5, 9), XML.Aid.NodeToSizeF(XML.Aid.ToNode(New SizeF(8.5, 9), "S", doc)))
        ' Color equality also compares whether a colour is a known named one, so only the ARGB
        ' values are compared.
        Assert.Equal(Color.FromArgb(10, 20, 30, 40).ToArgb, XML.Aid.NodeToColor(XML.Aid.ToNode(Color.FromArgb(10, 20, 30, 40), "C", doc)).ToArgb)
        Dim f As New Font(FontFamily.GenericSansSerif, 11.5, FontStyle.Bold Or FontStyle.Italic)
        Dim f2 As Font = XML.Aid.NodeToFont(XML.Aid.ToNode(f, "F", doc))
        ' Fonts are compared by name, size and style text, not as objects.
        Assert.Equal({f.Name, f.Size.ToString, f.Style.ToString}, {f2.Name, f2.Size.ToString, f2.Style.ToString})
        ' An enum needs its type both when it is written and when it is read.
        Assert.Equal(ReleaseState.Suspended, XML.Aid.NodeToEnum(XML.Aid.ToNode(GetType(ReleaseState), ReleaseState.Suspended, "E", doc), GetType(ReleaseState)))
        Assert.Equal("text", XML.Aid.NodeToString(XML.Aid.ToNode("text", "T", doc)))
        Assert.Equal(42, XML.Aid.NodeToInteger(XML.Aid.ToNode(42, "I", doc)))
        Assert.Equal(2.5, XML.Aid.NodeToDouble(XML.Aid.ToNode(2.5, "D", doc)))
        Assert.True(XML.Aid.NodeToBoolean(XML.Aid.ToNode(True, "B", doc)))
        ' A Size node carries Width as an attribute, "3" here. GetAttribute gives Nothing for a
        ' name the node lacks.
        Assert.Equal("3", XML.Aid.GetAttribute(XML.Aid.ToNode(New Size(3, 4), "S", doc), "Width").Value)
        Assert.Null(XML.Aid.GetAttribute(XML.Aid.ToNode(New Size(3, 4), "S", doc), "X"))

        Dim bmp As New Bitmap(3, 2)
        bmp.SetPixel(1, 1, Color.Red)
        ' The node path and the Base64 path must both keep the 3 by 2 size and the red pixel at
        ' (1, 1).
        For Each img As Bitmap In {XML.Aid.NodeToImage(XML.Aid.ToNode(bmp, "I", doc)), XML.Aid.Base64ToImage(XML.Aid.ImageToBase64(bmp))}
            Assert.Equal(bmp.Size, img.Size)
            Assert.Equal(Color.Red.ToArgb, img.GetPixel(1, 1).ToArgb)
        Next
        ' A Nothing image written to a node reads back as Nothing.
        Assert.Null(XML.Aid.NodeToImage(XML.Aid.ToNode(CType(Nothing, Image), "I", doc)))
    End Sub
End Class
