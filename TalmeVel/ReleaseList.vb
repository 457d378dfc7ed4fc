Imports System.Xml
Imports System.Xml.Serialization
Imports System.IO

''' <summary>
''' Holds a list of clsRelease entries. The list is read from XML or from a one-line text record,
''' and it is written back as XML. The XML root is a ReleaseList element, and each child of that
''' element becomes one release through clsRelease.FromXMLNode. FromURL and ReadInternetTextFile
''' fetch text with a GET request through the system proxy. FromURL parses that text as XML, while
''' FromTextFile parses it as the text record. Release picks the first entry in list order whose
''' state is Released, and the default indexer finds an entry by Tag. List fills a ListView with one
''' row per entry and stores the entry's index in each row's Tag.
''' </summary>
<Global.System.Serializable()> _
<Global.System.ComponentModel.TypeConverterAttribute(GetType(Global.System.ComponentModel.CollectionConverter))> _
Public Class ReleaseList
    Inherits List(Of clsRelease)
#Region "New"
    Public Sub New()
        'Default-Setup
    End Sub


#End Region

#Region "Properties"
    ''' <summary>
    ''' Scans the list in order and returns the first entry whose Tag matches, so with duplicate
    ''' tags the earliest one wins. Returns Nothing when no entry matches.
    ''' </summary>
    Default Public ReadOnly Property ItemByTag(ByVal key As String) As clsRelease
        Get
            For Each entry As clsRelease In Me
                If entry.Tag = key Then
                    Return entry
                End If
            Next
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Takes the first Released entry in list order, not the highest version, so a list with two
    ''' Released entries yields the earlier one. Nothing when no entry is Released, which
    ''' SearchForUpdate counts as no update.
    ''' </summary>
    Public ReadOnly Property Release() As clsRelease
        Get
            For Each entry As clsRelease In Me
                If entry.State = ReleaseState.Released Then
                    Return entry
                End If
            Next
            Return Nothing
        End Get
    End Property
#End Region

#Region "XML"

    ''' <summary>
    ''' Writes an XML 1.0 declaration with no encoding or standalone attribute, then the ReleaseList
    ''' element, replacing any file already at filename.
    ''' </summary>
    Public Sub WriteXML(ByVal filename As String)
        Dim doc As New XmlDocument
        Dim decl As XmlDeclaration = doc.CreateXmlDeclaration("1.0", Nothing, Nothing)
        Dim root As XmlNode = Me.ToXMLNode(doc)

        doc.AppendChild(decl)
        doc.AppendChild(root)
        doc.Save(filename)
    End Sub

    ''' <summary>
    ''' Adds one child element per entry in list order; the From* readers turn these children back
    ''' into releases one by one.
    ''' </summary>
    Public Function ToXMLNode(ByVal doc As XmlDocument) As XmlNode
        Dim listNode As XmlNode = doc.CreateElement("ReleaseList")

        For Each entry As clsRelease In Me
            listNode.AppendChild(entry.ToXMLNode(doc))
        Next
        Return listNode
    End Function

    ''' <summary>
    ''' Sends the current user's default credentials to the system proxy and parses the whole
    ''' response as XML. Network and parse failures propagate as exceptions, which SearchForUpdate
    ''' turns into Error.
    ''' </summary>
    Public Shared Function FromURL(ByVal url As String) As ReleaseList
        Dim request As Net.WebRequest = Net.WebRequest.Create(url)
        request.Proxy = Net.WebRequest.GetSystemWebProxy()
        request.Proxy.Credentials = Net.CredentialCache.DefaultCredentials
        request.Method = "GET"
        Using response As Net.WebResponse = request.GetResponse(), reader As New IO.StreamReader(response.GetResponseStream)
            Return FromStream(reader)
        End Using
    End Function
    Public Shared Function FromFile(ByVal filename As String) As ReleaseList
        Dim resultList As New ReleaseList

        Dim doc As New XmlDocument
        ' With no resolver, the document does not fetch external DTDs or entities while it loads.
        doc.XmlResolver = Nothing
        doc.Load(filename)
        ' Only the first ReleaseList element is read. XmlNodeList gives Nothing for a missing
        ' index, so a document without that element fails in the loop below.
        Dim root As XmlNode = doc.GetElementsByTagName("ReleaseList")(0)

        For Each childnode As XmlNode In root.ChildNodes
            resultList.Add(clsRelease.FromXMLNode(childnode))
        Next

        Return resultList
    End Function

    Public Shared Function FromStream(ByVal instream As System.IO.TextReader) As ReleaseList
        Dim resultList As New ReleaseList

        Dim doc As New XmlDocument
        doc.XmlResolver = Nothing
        doc.Load(instream)
        Dim root As XmlNode = doc.GetElementsByTagName("ReleaseList")(0)

        For Each childnode As XmlNode In root.ChildNodes
            resultList.Add(clsRelease.FromXMLNode(childnode))
        Next

        Return resultList
    End Function

    ''' <summary>
    ''' AutoUpdate takes this path when UpdateURL ends in ".txt".
    ''' </summary>
    Public Shared Function FromTextFile(ByVal url As String) As ReleaseList
        Return FromString(ReadInternetTextFile(url))
    End Function

    ''' <summary>
    ''' Parses "version;file|file...;name;comment" into a one-entry list whose release is Released,
    ''' with the first file marked executable. Example: "2.0;setup-url|readme-url;Demo;Fixes" gives
    ''' version 2.0, two files with setup as the executable, name Demo and comment Fixes.
    ''' </summary>
    Public Shared Function FromString(ByVal content As String) As ReleaseList
        Dim resultList As New ReleaseList
        Dim newRelease As New clsRelease
        ' Splits on every ';', so a comment containing ';' is cut at its first one, and fields
        ' after the fourth are dropped.
        Dim inputSplit() As String = content.Split(";"c)
        newRelease.Version = New ReleaseVersion(inputSplit(0))
        newRelease.State = ReleaseState.Released
        ' A record without a second field throws here; version text that System.Version cannot
        ' parse has already thrown on the line above.
        Dim inputSplit2() As String = inputSplit(1).Split("|"c)
        For i As Integer = 0 To inputSplit2.GetUpperBound(0)
            Dim downloadFile As New clsDownloadFile(inputSplit2(i))
            If i = 0 Then
                downloadFile.IsExecutable = True
            End If
            newRelease.Files.Add(downloadFile)
        Next
        ' When the third field is missing or empty, the release is named after the application's
        ' title.
        If inputSplit.Count > 2 Then
            Dim ipTitle As String = inputSplit(2)
            If ipTitle.Length > 0 Then
                newRelease.Name = ipTitle
            Else
                newRelease.Name = My.Application.Info.Title
            End If
        Else
            newRelease.Name = My.Application.Info.Title
        End If
        ' Comment is set only when a fourth field exists; otherwise it keeps its default value.
        If inputSplit.Count > 3 Then
            newRelease.Comment = inputSplit(3)
        End If
        resultList.Add(newRelease)
        Return resultList
    End Function

    ''' <summary>
    ''' Does the same parse as FromFile and FromStream, but from an XML string held in memory.
    ''' </summary>
    Public Shared Function FromXML(ByVal content As String) As ReleaseList
        Dim resultList As New ReleaseList

        Dim doc As New XmlDocument
        doc.XmlResolver = Nothing
        doc.LoadXml(content)
        Dim root As XmlNode = doc.GetElementsByTagName("ReleaseList")(0)

        For Each childnode As XmlNode In root.ChildNodes
            resultList.Add(clsRelease.FromXMLNode(childnode))
        Next

        Return resultList
    End Function

    ''' <summary>
    ''' Each row shows the name, version, state name, release date as day.month.year, and comment.
    ''' Tag holds the list index, so a selected row maps back to its entry.
    ''' </summary>
    Public Sub List(ByVal lv As ListView)
        lv.Items.Clear()
        For i As Integer = 0 To Me.Count - 1
            Dim lvi As New ListViewItem
            lvi.Text = Me.Item(i).Name
            lvi.SubItems.Add(Me.Item(i).Version.ToString)
            lvi.SubItems.Add(System.Enum.GetName(GetType(ReleaseState), Me.Item(i).State))
            lvi.SubItems.Add(Me.Item(i).ReleaseDate.ToString("dd.MM.yyyy"))
            lvi.SubItems.Add(Me.Item(i).Comment)
            lvi.Tag = i
            lv.Items.Add(lvi)
        Next
    End Sub

    ''' <summary>
    ''' Compares by Name, the key that CreateLVGroup sets, so the pair can add a group only when it
    ''' is absent.
    ''' </summary>
    Public Function LVGroupExits(ByVal name As String, ByVal lv As ListView) As Boolean
        Dim retVal As Boolean = False
        For Each lvg As ListViewGroup In lv.Groups
            If lvg.Name = name Then retVal = True
        Next
        Return retVal
    End Function

    ''' <summary>
    ''' The name serves as both the group's key and its header text.
    ''' </summary>
    Public Sub CreateLVGroup(ByVal name As String, ByVal lv As ListView)
        lv.Groups.Add(name, name)
    End Sub

    ''' <summary>
    ''' Returns the whole response body as one string, decoded by StreamReader's default UTF-8
    ''' unless a byte order mark says otherwise.
    ''' </summary>
    Public Shared Function ReadInternetTextFile(ByVal url As String) As String
        Dim request As Net.WebRequest = Net.WebRequest.Create(url)
        request.Proxy = Net.WebRequest.GetSystemWebProxy()
        request.Proxy.Credentials = Net.CredentialCache.DefaultCredentials
        request.Method = "GET"
        Using response As Net.WebResponse = request.GetResponse(), reader As New IO.StreamReader(response.GetResponseStream)
            Return reader.ReadToEnd()
        End Using
    End Function

#End Region

End Class
