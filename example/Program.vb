''' <summary>
''' Example: Example.exe RELEASE-LIST-URL CURRENT-VERSION opens the update dialog when the list
''' holds a newer release.
''' </summary>
Module Program
    <STAThread()> _
    Sub Main(ByVal args() As String)
        Application.EnableVisualStyles()
        Dim updater As New TalmeVel.AutoUpdate
        updater.UpdateURL = args(0)
        updater.CurrentVersion = args(1)
        updater.CheckForUpdate()
    End Sub
End Module
