Imports System.ComponentModel

<Global.System.Serializable(), _
    Description("Gibt den Status der Releaseversion an.")> _
Public Enum ReleaseState
    ''' <summary>
    ''' Each member's number is set explicitly, so it stays the same even if the members are
    ''' reordered.
    ''' </summary>
    Released = 0
    Suspended = 1
    WorkInProgress = 2
End Enum
