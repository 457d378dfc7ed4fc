' Supplies the design-time and runtime helpers an update feature relies on. Two string converters
' give suggestion lists for properties edited in a property grid. UpdateMessages holds every
' user-facing update text and copies it to and from XML by reflecting over its own public
' properties, so the element names must equal the property names. WebAid bundles URL splitting,
' reachability checks, HTTP downloads and byte-count formatting; most of its methods turn errors
' into a return value. UpdateEventArgs carries a search result and a release to event handlers.
Imports System
Imports DalreDex.VALLAREX_Serializer
Imports System.xml
Imports System.xml.linq
Imports System.Windows.Forms
Imports System.Reflection
Imports System.ComponentModel
Imports System.Net

''' <summary>
''' Converter für einfache Stringlisten um Auswahlboxen in Objektinspektor zu erzeugen
''' </summary>
Public Class VersionConverter
    Inherits StringConverter

    ''' <summary>
    ''' Returning True makes the property grid show a drop-down with the values from
    ''' GetStandardValues.
    ''' </summary>
    Public Overrides Function GetStandardValuesSupported(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean
        Return True
    End Function

    Public Overrides Function GetStandardValues(ByVal context As System.ComponentModel.ITypeDescriptorContext) As System.ComponentModel.TypeConverter.StandardValuesCollection
        ' Each call builds a new collection of the same three fixed suggestions, in this order.
        Return New StandardValuesCollection(New String() {"System", "File", "1.0.0.0"})
    End Function

    ''' <summary>
    ''' False keeps the list non-exclusive, so the grid also accepts typed text that is not among
    ''' the suggestions.
    ''' </summary>
    Public Overrides Function GetStandardValuesExclusive(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean
        Return False
    End Function
End Class


''' <summary>
''' Converter für einfache Stringlisten um Auswahlboxen in Objektinspektor zu erzeugen
''' </summary>
Public Class IgnoredVersionConverter
    Inherits StringConverter

    ''' <summary>
    ''' Same pattern as VersionConverter, but with a shorter suggestion list.
    ''' </summary>
    Public Overrides Function GetStandardValuesSupported(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean
        Return True
    End Function

    Public Overrides Function GetStandardValues(ByVal context As System.ComponentModel.ITypeDescriptorContext) As System.ComponentModel.TypeConverter.StandardValuesCollection
        Return New StandardValuesCollection(New String() {"None", "1.0.0.0"})
    End Function

    ''' <summary>
    ''' Free text stays allowed here as well.
    ''' </summary>
    Public Overrides Function GetStandardValuesExclusive(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean
        Return False
    End Function
End Class

''' <summary>
''' ExpandableObjectConverter lets the property grid unfold an UpdateMessages value into its
''' individual text properties instead of showing one opaque entry.
''' </summary>
<Serializable()> _
<TypeConverter(GetType(ExpandableObjectConverter))> _
<DescriptionAttribute("Erweitern, um die verwendeten Texte beim Update zu bearbeiten.")> _
Public Class UpdateMessages

    ''' <summary>
    ''' Each initializer must stay identical to the DefaultValue attribute of its property. The
    ''' property grid and designer compare against that attribute to decide whether a value counts
    ''' as changed, and so whether it appears bold and whether it is persisted.
    ''' </summary>
    Dim _FileMenuItemText As String = "Datei"
    Dim _ToolsMenuItemText As String = "Extras"
    Dim _InstallButtonText As String = "Installieren"
    Dim _InstallButtonTextAfterCancelation As String = "OK"
    Dim _CancelButtonText As String = "Abbrechen"
    Dim _OptionButtonText As String = "Optionen..."
    Dim _StartButtonText As String = "Start..."
    Dim _HomepageLinkText As String = "Mehr Informationen..."
    Dim _UpdateDialogCaption As String = "Update"
    Dim _NewVersionAvailable As String = "Eine neuere Version der Anwendung steht zur Verfügung. Klicken Sie auf die Schaltfläche 'Start' um das Update herunterzuladen und zu installieren."
    Dim _UpdateIsLoading As String = "Das Update wird heruntergeladen. Bitte haben Sie ein wenig Geduld..."
    Dim _ExitAndInstall As String = "Um das Update zu installieren muss die Anwendung beendet werden. Klicken Sie auf 'Installieren' um die Anwendung zu beenden und die Installation zu beginnen."
    Dim _DownloadCanceled As String = "Der Download wurde unerwartet abgebrochen, bitte versuchen Sie es später erneut."
    Dim _LikeToCancel As String = "Wollen Sie den Updatevorgang wirklich abbrechen?"
    Dim _DownloadCanceledByUser As String = "Der Download des Updates wurde beendet."
    Dim _NoNewVersionAvailable As String = "Es ist keine neue Version verfügbar."
    Dim _UpdateServerNotAvailable As String = "Der Update-Server konnte nicht erreicht werden. Bitte versuchen Sie es zu einem späteren Zeitpunkt noch einmal."
    Dim _IgnoreThisVersion As String = "Wollen Sie diese Version wirklich ignorieren?"
    Dim _IgnoreButtonText As String = "Dieses Update ignorieren"
    Dim _ResetIgnoredButtonText As String = "Ignoriertes Update zurücksetzen"
    Dim _OpenFolderButtonText As String = "Ordner für geladene Updates öffnen..."
    Dim _LicenseDialogCaption As String = "Lizenzvereinbarung"
    Dim _AcceptButtonText As String = "Akzeptieren"
    Dim _DeclineButtonText As String = "Ablehnen"
    Dim _SelectTargetDir As String = "Wählen sie ein Verzeichnis um das Update zu speichern."
    Dim _FilesExist As String = "Das gewählte Verzeichnis enthält Dateien die während des Downloads überschrieben werden. Wollen Sie ein anderes Verzeichnis auswählen?"


    ''' <summary>
    ''' All properties below follow one pattern: a plain get/set over the matching field, with no
    ''' validation. Nothing therefore stops a property from being set to Nothing or to an empty
    ''' string.
    ''' </summary>
    <DefaultValue("Datei")> _
    <DescriptionAttribute("Beschriftung des Menüelements 'Datei'.")> _
    Public Property FileMenuItemText() As String
        Get
            Return _FileMenuItemText
        End Get
        Set(ByVal value As String)
            _FileMenuItemText = value
        End Set
    End Property

    <DefaultValue("Extras")> _
    <DescriptionAttribute("Beschriftung des Menüelements 'Extras'.")> _
    Public Property ToolsMenuItemText() As String
        Get
            Return _ToolsMenuItemText
        End Get
        Set(ByVal value As String)
            _ToolsMenuItemText = value
        End Set
    End Property

    <DefaultValue("Installieren")> _
    <DescriptionAttribute("Beschriftung der Schaltfläche zum Starten des Installationsvorgangs.")> _
    Public Property InstallButtonText() As String
        Get
            Return _InstallButtonText
        End Get
        Set(ByVal value As String)
            _InstallButtonText = value
        End Set
    End Property

    <DefaultValue("OK")> _
    <DescriptionAttribute("Beschriftung der Schaltfläche zum Beenden des Updates nach einem Abbruch.")> _
    Public Property InstallButtonTextAfterCancelation() As String
        Get
            Return _InstallButtonTextAfterCancelation
        End Get
        Set(ByVal value As String)
            _InstallButtonTextAfterCancelation = value
        End Set
    End Property

    <DefaultValue("Abbrechen")> _
    <DescriptionAttribute("Beschriftung der Schaltfläche zum Abbrechen des Updatevorgangs.")> _
    Public Property CancelButtonText() As String
        Get
            Return _CancelButtonText
        End Get
        Set(ByVal value As String)
            _CancelButtonText = value
        End Set
    End Property

    <DefaultValue("Optionen...")> _
    <DescriptionAttribute("Beschriftung der Schaltfläche zum Öffnen des Dialogs mit den Updateoptionen.")> _
    Public Property OptionButtonText() As String
        Get
            Return _OptionButtonText
        End Get
        Set(ByVal value As String)
            _OptionButtonText = value
        End Set
    End Property

    <DefaultValue("Start...")> _
    <DescriptionAttribute("Beschriftung der Schaltfläche zum Starten des Updates.")> _
    Public Property StartButtonText() As String
        Get
            Return _StartButtonText
        End Get
        Set(ByVal value As String)
            _StartButtonText = value
        End Set
    End Property

    <DefaultValue("Mehr Informationen...")> _
    <DescriptionAttribute("Beschriftung des Links zur Homepage.")> _
    Public Property HomepageLinkText() As String
        Get
            Return _HomepageLinkText
        End Get
        Set(ByVal value As String)
            _HomepageLinkText = value
        End Set
    End Property

    <DefaultValue("Update")> _
    <DescriptionAttribute("Der Titel des Updatedialogs.")> _
    Public Property UpdateDialogCaption() As String
        Get
            Return _UpdateDialogCaption
        End Get
        Set(ByVal value As String)
            _UpdateDialogCaption = value
        End Set
    End Property

    <DefaultValue("Eine neuere Version der Anwendung steht zur Verfügung. Klicken Sie auf die Schaltfläche 'Start' um das Update herunterzuladen und zu installieren.")> _
    <DescriptionAttribute("Die Nachricht, die angezeigt wird wenn eine neuere Version der Anwendung verfügbar ist.")> _
    Public Property NewVersionAvailable() As String
        Get
            Return _NewVersionAvailable
        End Get
        Set(ByVal value As String)
            _NewVersionAvailable = value
        End Set
    End Property

    <DefaultValue("Das Update wird heruntergeladen. Bitte haben Sie ein wenig Geduld...")> _
    <DescriptionAttribute("Die Nachricht, die angezeigt wird wenn das Update heruntergeladen wird.")> _
    Public Property UpdateIsLoading() As String
        Get
            Return _UpdateIsLoading
        End Get
        Set(ByVal value As String)
            _UpdateIsLoading = value
        End Set
    End Property

    <DefaultValue("Um das Update zu installieren muss die Anwendung beendet werden. Klicken Sie auf 'Installieren' um die Anwendung zu beenden und die Installation zu beginnen.")> _
    <DescriptionAttribute("Die Nachricht, die angezeigt wird wenn das Update heruntergeladen ist und die Installation gestartet werden soll.")> _
    Public Property ExitAndInstall() As String
        Get
            Return _ExitAndInstall
        End Get
        Set(ByVal value As String)
            _ExitAndInstall = value
        End Set
    End Property

    <DefaultValue("Der Download wurde unerwartet abgebrochen, bitte versuchen Sie es später erneut.")> _
    <DescriptionAttribute("Die Nachricht, die angezeigt wird wenn der Download abgebrochen wurde.")> _
    Public Property DownloadCanceled() As String
        Get
            Return _DownloadCanceled
        End Get
        Set(ByVal value As String)
            _DownloadCanceled = value
        End Set
    End Property

    <DefaultValue("Wollen Sie den Updatevorgang wirklich abbrechen?")> _
    <DescriptionAttribute("Die Frage, die angezeigt wird wenn der Benutzer versucht den Updatevorgang abzubrechen.")> _
    Public Property LikeToCancel() As String
        Get
            Return _LikeToCancel
        End Get
        Set(ByVal value As String)
            _LikeToCancel = value
        End Set
    End Property

    <DefaultValue("Der Download des Updates wurde beendet.")> _
    <DescriptionAttribute("Die Nachricht, die angezeigt wird wenn der Download vom Benutzer abgebrochen wurde.")> _
    Public Property DownloadCanceledByUser() As String
        Get
            Return _DownloadCanceledByUser
        End Get
        Set(ByVal value As String)
            _DownloadCanceledByUser = value
        End Set
    End Property

    <DefaultValue("Es ist keine neue Version verfügbar.")> _
    <DescriptionAttribute("Die Nachricht, die angezeigt wird wenn keine neuere Version verfügbar ist.")> _
    Public Property NoNewVersionAvailable() As String
        Get
            Return _NoNewVersionAvailable
        End Get
        Set(ByVal value As String)
            _NoNewVersionAvailable = value
        End Set
    End Property

    <DefaultValue("Der Update-Server konnte nicht erreicht werden. Bitte versuchen Sie es zu einem späteren Zeitpunkt noch einmal.")> _
    <DescriptionAttribute("Die Nachricht, die angezeigt wird wenn der Update-Server nicht erreichbar ist.")> _
    Public Property UpdateServerNotAvailable() As String
        Get
            Return _UpdateServerNotAvailable
        End Get
        Set(ByVal value As String)
            _UpdateServerNotAvailable = value
        End Set
    End Property

    <DefaultValue("Wollen Sie diese Version wirklich ignorieren?")> _
    <DescriptionAttribute("Die Nachricht, die angezeigt wird wenn der Benutzer versucht eine Version zu ignorieren.")> _
    Public Property IgnoreThisVersion() As String
        Get
            Return _IgnoreThisVersion
        End Get
        Set(ByVal value As String)
            _IgnoreThisVersion = value
        End Set
    End Property

    <DefaultValue("Dieses Update ignorieren")> _
    <DescriptionAttribute("Beschriftung der Schaltfläche zum Ignorieren eines Updates.")> _
    Public Property IgnoreButtonText() As String
        Get
            Return _IgnoreButtonText
        End Get
        Set(ByVal value As String)
            _IgnoreButtonText = value
        End Set
    End Property

    <DefaultValue("Ignoriertes Update zurücksetzen")> _
    <DescriptionAttribute("Beschriftung der Schaltfläche zum Zurücksetzen eines ignorierten Updates.")> _
    Public Property ResetIgnoredButtonText() As String
        Get
            Return _ResetIgnoredButtonText
        End Get
        Set(ByVal value As String)
            _ResetIgnoredButtonText = value
        End Set
    End Property

    <DefaultValue("Ordner für geladene Updates öffnen...")> _
    <DescriptionAttribute("Beschriftung der Schaltfläche zum öffnen des Downloadverzeichnisses.")> _
    Public Property OpenFolderButtonText() As String
        Get
            Return _OpenFolderButtonText
        End Get
        Set(ByVal value As String)
            _OpenFolderButtonText = value
        End Set
    End Property

    <DefaultValue("Lizenzvereinbarung")> _
    <DescriptionAttribute("Beschriftung des Lizenzdialogs.")> _
    Public Property LicenseDialogCaption() As String
        Get
            Return _LicenseDialogCaption
        End Get
        Set(ByVal value As String)
            _LicenseDialogCaption = value
        End Set
    End Property

    <DefaultValue("Akzeptieren")> _
    <DescriptionAttribute("Beschriftung des 'Akzeptieren'-Buttons im Lizenzdialog.")> _
    Public Property AcceptButtonText() As String
        Get
            Return _AcceptButtonText
        End Get
        Set(ByVal value As String)
            _AcceptButtonText = value
        End Set
    End Property

    <DefaultValue("Ablehnen")> _
    <DescriptionAttribute("Beschriftung des 'Ablehnen'-Buttons im Lizenzdialog.")> _
    Public Property DeclineButtonText() As String
        Get
            Return _DeclineButtonText
        End Get
        Set(ByVal value As String)
            _DeclineButtonText = value
        End Set
    End Property

    <DefaultValue("Wählen sie ein Verzeichnis um das Update zu speichern.")> _
    <DescriptionAttribute("Hinweißtext um den Benutzer nach einem Speicherort zu fragen.")> _
    Public Property SelectTargetDir() As String
        Get
            Return _SelectTargetDir
        End Get
        Set(ByVal value As String)
            _SelectTargetDir = value
        End Set
    End Property

    <DefaultValue("Das gewählte Verzeichnis enthält Dateien die während des Downloads überschrieben werden. Wollen Sie ein anderes Verzeichnis auswählen?")> _
    <DescriptionAttribute("Hinweißtext um den Benutzer nach einem neuen Speicherort zu fragen um das Überschreiben von Dateien zu verhindern.")> _
    Public Property FilesExist() As String
        Get
            Return _FilesExist
        End Get
        Set(ByVal value As String)
            _FilesExist = value
        End Set
    End Property

    ''' <summary>
    ''' Builds an "UpdateMessages" element in the given document but does not attach it. The caller
    ''' must append the returned node where it belongs.
    ''' </summary>
    Function ToXMLNode(ByVal doc As XmlDocument) As XmlNode
        Dim messagesNode As XmlNode = doc.CreateElement("UpdateMessages")

        Dim messagesType As Type = GetType(UpdateMessages)

        ' GetProperties returns every public instance property, so any property added to this
        ' class is written automatically. Its name becomes the element name that FromXMLNode and
        ' FromXElement later look up.
        For Each messageProperty As System.Reflection.PropertyInfo In messagesType.GetProperties
            ' ToString is called on each value, so every property must hold a non-Nothing string
            ' at this point; otherwise the export stops with an exception. The value, the property
            ' name and the owning document are passed on to XML.Aid.ToNode.
            messagesNode.AppendChild(XML.Aid.ToNode(messageProperty.GetValue(Me, Nothing).ToString, messageProperty.Name, doc))
        Next
        Return messagesNode
    End Function

    ''' <summary>
    ''' Starts from a fresh instance with all default texts. Only properties that have a matching
    ''' child element are overwritten, so a partial or empty node yields defaults for everything
    ''' missing.
    ''' </summary>
    Shared Function FromXMLNode(ByVal node As XmlNode) As UpdateMessages
        Dim rval As New UpdateMessages
        Dim messagesType As Type = GetType(UpdateMessages)

        ' Children are applied in document order. If the same name appears twice, the later
        ' element wins.
        For Each ChildNode As XmlNode In node.ChildNodes

            Try
                Dim Value As String = XML.Aid.NodeToString(ChildNode)
                ' An unknown element name makes GetProperty return Nothing, and the SetValue call
                ' then throws. The empty Catch below skips that child and keeps going, so stray or
                ' misspelled elements are ignored silently.
                messagesType.GetProperty(ChildNode.Name).SetValue(rval, Value, Nothing)
            Catch ex As Exception
            End Try

        Next
        Return rval
    End Function

    ''' <summary>
    ''' Takes a sequence rather than a single element. Elements() on the sequence gathers the child
    ''' elements of every element it contains, so passing, for example, all "UpdateMessages"
    ''' elements merges their children into one result.
    ''' </summary>
    Shared Function FromXElement(ByVal node As IEnumerable(Of XElement)) As UpdateMessages
        Dim rval As New UpdateMessages
        Dim messagesType As Type = GetType(UpdateMessages)

        ' Uses the LINQ-to-XML Elements extension on IEnumerable(Of XElement), which yields only
        ' direct children, not deeper descendants.
        For Each ChildNode As XElement In node.Elements

            Try
                ' XElement.Value joins all descendant text. Lookup uses LocalName, so a namespace
                ' on the element does not prevent the match. Unknown names are skipped as in
                ' FromXMLNode.
                Dim Value As String = ChildNode.Value
                messagesType.GetProperty(ChildNode.Name.LocalName).SetValue(rval, Value, Nothing)
            Catch ex As Exception
            End Try

        Next
        Return rval
    End Function

    ''' <summary>
    ''' Never throws to the caller. Any load or parse failure is shown in a message box, and the
    ''' default texts are returned instead.
    ''' </summary>
    Public Shared Function FromXmlFile(ByVal filename As String) As UpdateMessages
        Dim ReturnValue As New UpdateMessages

        Try
            Dim doc As New XmlDocument()
            ' With no resolver, external resources referenced by the file, such as DTDs or
            ' entities, are not fetched while loading.
            doc.XmlResolver = Nothing
            doc.Load(filename)
            Dim UpdateMessagesNodeList As XmlNodeList = doc.GetElementsByTagName("UpdateMessages")
            ' Only the first "UpdateMessages" element anywhere in the file is used. If none
            ' exists, the list indexer returns Nothing, FromXMLNode then throws on ChildNodes, and
            ' the Catch below reports it while the defaults are kept.
            ReturnValue = UpdateMessages.FromXMLNode(UpdateMessagesNodeList(0))
        Catch ex As Exception
            ' The message box makes this method UI-bound: a failure blocks until the user
            ' dismisses the box.
            MsgBox(ex.Message)
        End Try

        Return ReturnValue
    End Function

End Class

''' <summary>
''' Hilfsklasse für die Arbeit mit Web-Verbindungen und Serveraccounts
''' </summary>
Public Class WebAid

    ''' <summary>
    ''' Extrahiert den Dateinamen aus einer Download-URL
    ''' </summary>
    ''' <returns>Dateiname</returns>
    Public Shared Function FileNameFromURL(ByVal url As String) As String
        Dim splitted() As String = url.Split("/")
        ' Takes the last part, giving "setup.exe" in the example. A URL ending in "/" gives an
        ' empty string, and a query string stays attached, so ".../setup.exe?v=2" yields
        ' "setup.exe?v=2".
        Return splitted(splitted.GetUpperBound(0))
    End Function

    ''' <summary>
    ''' Extrahiert die Dateierweiterung aus einer Download-URL
    ''' </summary>
    ''' <returns>Dateierweiterung</returns>
    Public Shared Function FileExtFromURL(ByVal url As String) As String
        ' First isolates the last path segment exactly as FileNameFromURL does.
        Dim pre() As String = url.Split("/")
        Dim splitted() As String = pre(pre.GetUpperBound(0)).Split(".")
        ' Returns a dot plus the text after the last dot: "setup.exe" gives ".exe", and
        ' "pkg.tar.gz" gives only ".gz". A segment without any dot comes back whole with a dot in
        ' front, so "setup" gives ".setup".
        Return "." & splitted(splitted.GetUpperBound(0))
    End Function

    ''' <summary>
    ''' Returns True only if a complete HTTP request to the URL succeeds. It goes through the system
    ''' proxy using the current user's credentials, so proxy authentication works the same way it
    ''' does for the browser settings.
    ''' </summary>
    Public Shared Function IsWebAvailable(Optional ByVal sURL As String = "http://www.w3.org") As Boolean
        Try
            Dim HttpWebRq As System.Net.HttpWebRequest
            ' Create returns a WebRequest that is narrowed to HttpWebRequest here. A non-HTTP
            ' scheme fails that conversion, and the Catch then reports False.
            HttpWebRq = System.Net.HttpWebRequest.Create(sURL)
            HttpWebRq.Proxy = System.Net.WebRequest.GetSystemWebProxy()
            HttpWebRq.Proxy.Credentials = _
            System.Net.CredentialCache.DefaultCredentials
            ' GetResponse throws for error status codes such as 404 or 500, so those count as
            ' unreachable. Closing the response frees the connection without reading the body.
            ' With no timeout set, the request waits for the default timeout before giving up.
            HttpWebRq.GetResponse.Close()
            Return True
        Catch ex As Exception
            ' Any failure at all, whether DNS, proxy, timeout, HTTP status or a bad URL, collapses
            ' into False.
            Return False
        End Try
    End Function


    ''' <summary>
    ''' Testet des Vorhandensein einer Verbindung zum Internet
    ''' </summary>
    ''' <returns> TRUE wenn eine Verbindung besteht, sonst FALSE</returns>
    Public Shared Function InternetAvailable() As Boolean
        ' Checks the local network state first, so the ping is only attempted when some network
        ' connection is up.
        If My.Computer.Network.IsAvailable Then
            Try
                ' Sends a single ping with a 500 ms timeout. A slower reply or a host that does
                ' not answer pings gives False even if HTTP traffic would still work.
                Return My.Computer.Network.Ping("www.w3.org", 500)
            Catch ex As Exception
                Return False
            End Try
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Lädt eine über HTTP verfügbare Datei in einen String. Kann für XML verwendet werden
    ''' </summary>
    Public Shared Function ReadInternetFile(ByVal url As String) As String
        ' Unlike the other helpers here, this method catches nothing. Network errors, HTTP error
        ' statuses and invalid URLs all reach the caller as exceptions.
        Dim wrq As WebRequest = WebRequest.Create(url)
        wrq.Proxy = WebRequest.GetSystemWebProxy()
        wrq.Proxy.Credentials = _
        CredentialCache.DefaultCredentials
        wrq.Method = "GET"
        ' Both the response and the reader are disposed when the Using block ends, including when
        ' ReadToEnd throws. The reader decodes the stream as UTF-8 unless a byte-order mark
        ' indicates another encoding.
        Using wresp As WebResponse = wrq.GetResponse, strm As New IO.StreamReader(wresp.GetResponseStream)
            Return strm.ReadToEnd
        End Using
    End Function

    ''' <summary>
    ''' Größe einer über HTTP verfügbaren Datei in Byte
    ''' </summary>
    Public Shared Function WebFileSize(ByVal sURL As String) As Long
        ' Initialisieren der Variable mit ungültigem Wert,
        ' Rückgabewert bei einem Fehler in der Funktion
        Dim lReturn As Long = -1
        Try
            Dim oRequest As Net.WebRequest
            oRequest = System.Net.WebRequest.Create(sURL)
            oRequest.Proxy = System.Net.WebRequest.GetSystemWebProxy()
            oRequest.Proxy.Credentials = _
            System.Net.CredentialCache.DefaultCredentials
            ' Die Methode HEAD fordert nur die HTTP-Kopfdaten an,
            ' es wird nicht die gesamte Datei geladen
            oRequest.Method = "HEAD"
            Dim oResponse As Net.WebResponse
            ' A HEAD request returns only headers, so the file body is never transferred.
            oResponse = oRequest.GetResponse()
            ' ContentLength is -1 when the server sends no Content-Length header. Callers
            ' therefore cannot tell that case apart from an error, which also returns -1.
            lReturn = oResponse.ContentLength
            oResponse.Close()
        Catch ex As Exception
        End Try

        ' Yields the byte count, or the initial -1 if any step above threw.
        Return lReturn
    End Function


    ''' <summary>
    ''' Konvertierng von Bute zu Text
    ''' Byte-Weite der Zielfließkommazöhl und Genauigkeit wird übergeben
    ''' </summary>
    ''' <param name="FileSize">Dateigröße in Byte</param>
    ''' <param name="Digits">Genauigkeit</param>
    ''' <returns>Textrepräsentation der Dateigröße</returns>
    Public Shared Function FileSizeToString(ByVal FileSize As Long, ByVal Digits As Integer) As String


        ' Uses binary units of 1024. With Digits = 1, 1536 gives "1.5 kB" and 5767168 gives "5.5
        ' MB". The decimal separator follows the current culture, so a German culture prints "1,5
        ' kB".
        Dim fl As Double = FileSize
        Dim sizeText As String

        ' Everything below 1 MiB (1048576 bytes) is shown in kB, including 0 and negative inputs
        ' such as the -1 that WebFileSize returns on failure. Sizes of a gigabyte or more still
        ' use MB, for example "2048 MB".
        If fl < 1048576 Then
            ' Math.Round accepts Digits only from 0 to 15 and throws outside that range. Rounding
            ' to whole numbers drops trailing zeros, so Digits = 2 and 1024 bytes give "1 kB", not
            ' "1.00 kB".
            fl = Math.Round(fl / 1024, Digits)
            sizeText = fl.ToString & " kB"
        Else
            ' Divides twice by 1024 to get MiB. With Digits = 2, 1048576 gives "1 MB" and 1572864
            ' gives "1.5 MB".
            fl = Math.Round(fl / 1024 / 1024, Digits)
            sizeText = fl.ToString & " MB"
        End If

        Return sizeText

    End Function
End Class

''' <summary>
''' Event data that pairs an update search result with an optional release. Both are plain settable
''' references with no checks.
''' </summary>
Public Class UpdateEventArgs
    Inherits EventArgs


    Dim _Release As clsRelease

    Dim _SearchResult As UpdateSearchResult

    ''' <summary>
    ''' Leaves both the search result and the release as Nothing until a handler or raiser sets
    ''' them.
    ''' </summary>
    Public Sub New()

    End Sub
    ''' <summary>
    ''' Sets only the search result. The release stays Nothing unless it is assigned through the
    ''' Release property afterwards.
    ''' </summary>
    Public Sub New(ByVal result As UpdateSearchResult)
        _SearchResult = result
    End Sub


    Public Property Release() As clsRelease
        Get
            Return _Release
        End Get
        Set(ByVal value As clsRelease)
            _Release = Value
        End Set
    End Property


    Public Property SearchResult() As UpdateSearchResult
        Get
            Return _SearchResult
        End Get
        Set(ByVal value As UpdateSearchResult)
            _SearchResult = value
        End Set
    End Property

End Class
