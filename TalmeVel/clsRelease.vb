Imports System.Xml
Imports System.Globalization
Imports DalreDex.VALLAREX_Serializer

''' <summary>
''' One entry of a release list: its texts, version, state, date and the files to download.
''' </summary>
<Serializable()> _
Public Class clsRelease
    ''' <summary>
    ''' ReleaseDate is written in this one form, so that a list written on one system reads on
    ''' another.
    ''' </summary>
    Private Const DateFormat As String = "yyyy-MM-dd"
    Private _Name As String
    Private _Comment As String
    Private _License As String
    Private _Tag As String
    Private _State As ReleaseState
    Private _ReleaseDate As Date
    ''' <summary>
    ''' Starts as a new instance rather than Nothing, so ToXMLNode can call ToString on it even when
    ''' no version was ever set.
    ''' </summary>
    Private _Version As New ReleaseVersion
    ''' <summary>
    ''' ReadOnly keeps this one list for the object's lifetime; callers change its contents through
    ''' Files but cannot swap the list.
    ''' </summary>
    Private ReadOnly _Files As New clsDownloadFileList
    Public Property Name As String
        Get
            Return _Name
        End Get
        Set(ByVal value As String)
            _Name = value
        End Set
    End Property
    Public Property Comment As String
        Get
            Return _Comment
        End Get
        Set(ByVal value As String)
            _Comment = value
        End Set
    End Property
    Public Property License As String
        Get
            Return _License
        End Get
        Set(ByVal value As String)
            _License = value
        End Set
    End Property
    Public Property Tag As String
        Get
            Return _Tag
        End Get
        Set(ByVal value As String)
            _Tag = value
        End Set
    End Property
    Public Property State As ReleaseState
        Get
            Return _State
        End Get
        Set(ByVal value As ReleaseState)
            _State = value
        End Set
    End Property
    Public Property ReleaseDate As Date
        Get
            Return _ReleaseDate
        End Get
        Set(ByVal value As Date)
            _ReleaseDate = value
        End Set
    End Property
    Public Property Version As ReleaseVersion
        Get
            Return _Version
        End Get
        Set(ByVal value As ReleaseVersion)
            _Version = value
        End Set
    End Property
    Public ReadOnly Property Files As clsDownloadFileList
        Get
            Return _Files
        End Get
    End Property
    ''' <summary>
    ''' Index in Files of the first executable file; -1 where no file is one.
    ''' </summary>
    Public ReadOnly Property ExecutableIndex As Integer
        Get
            ' Recomputed on every read, so it follows any later changes to Files.
            Return _Files.FindIndex(Function(f) f.IsExecutable)
        End Get
    End Property
    Public Sub New()

    End Sub
    ''' <summary>
    ''' Writes the elements in a fixed order. FromXMLNode matches children by name, so the order
    ''' does not matter when reading.
    ''' </summary>
    Public Function ToXMLNode(ByVal doc As XmlDocument) As XmlNode
        Dim mynode As XmlNode = doc.CreateElement("Release")
        mynode.AppendChild(XML.Aid.ToNode(_Name, "Name", doc))
        ' Stored as its string form; FromXMLNode rebuilds it with the ReleaseVersion constructor
        ' that takes a string.
        mynode.AppendChild(XML.Aid.ToNode(_Version.ToString, "Version", doc))
        mynode.AppendChild(XML.Aid.ToNode(GetType(ReleaseState), _State, "State", doc))
        ' Gives a four-digit year, two-digit month and two-digit day in the invariant culture; any
        ' time part is dropped and reads back as midnight.
        mynode.AppendChild(XML.Aid.ToNode(_ReleaseDate.ToString(DateFormat, CultureInfo.InvariantCulture), "ReleaseDate", doc))
        mynode.AppendChild(XML.Aid.ToNode(_Tag, "Tag", doc))
        mynode.AppendChild(XML.Aid.ToNode(_Comment, "Comment", doc))
        mynode.AppendChild(XML.Aid.ToNode(_License, "License", doc))
        ' File nodes go directly under Release with no wrapper element, so FromXMLNode finds them
        ' in the same child list as the scalar fields.
        For Each f As clsDownloadFile In _Files
            mynode.AppendChild(f.ToXMLNode(doc))
        Next
        Return mynode
    End Function
    ''' <summary>
    ''' A missing element leaves its default, and an unknown one is skipped.
    ''' </summary>
    Public Shared Function FromXMLNode(ByVal node As XmlNode) As clsRelease
        ' Starts from the defaults: Nothing texts, state Released (value 0), Date.MinValue and an
        ' empty file list.
        Dim myrelease As New clsRelease
        For Each child As XmlNode In node.ChildNodes
            Select Case child.Name
                Case "Name"
                    myrelease.Name = XML.Aid.NodeToString(child)
                Case "Version"
                    ' Replaces the default version object instead of changing it.
                    myrelease.Version = New ReleaseVersion(XML.Aid.NodeToString(child))
                Case "State"
                    myrelease.State = XML.Aid.NodeToEnum(child, GetType(ReleaseState))
                Case "ReleaseDate"
                    ' ParseExact throws if the text does not match the date format, so one
                    ' malformed date makes the whole release fail to load.
                    myrelease.ReleaseDate = Date.ParseExact(XML.Aid.NodeToString(child), DateFormat, CultureInfo.InvariantCulture)
                Case "Tag"
                    myrelease.Tag = XML.Aid.NodeToString(child)
                Case "Comment"
                    myrelease.Comment = XML.Aid.NodeToString(child)
                Case "License"
                    myrelease.License = XML.Aid.NodeToString(child)
                Case "File"
                    ' Files keep their document order, so ExecutableIndex names the first
                    ' executable in that order.
                    myrelease.Files.Add(clsDownloadFile.FromXMLNode(child))
            End Select
        Next
        Return myrelease
    End Function
End Class
