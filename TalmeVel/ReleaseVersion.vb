''' <summary>
''' Version number of a release, written as dotted text such as "2.1" or "2.0.0.7".
''' </summary>
<Serializable()> _
Public Class ReleaseVersion
    Private _Version As System.Version = New System.Version()
    Public Sub New()

    End Sub
    ''' <summary>
    ''' Text that is no version throws, as System.Version does.
    ''' </summary>
    Public Sub New(ByVal version As String)
        _Version = New System.Version(version)
    End Sub
    Public Function ToSystemVersion() As System.Version
        Return _Version
    End Function
    Public Overrides Function ToString() As String
        Return _Version.ToString
    End Function
End Class
