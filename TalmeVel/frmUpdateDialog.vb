Imports System.ComponentModel
Imports DalreDex
Imports System.IO

Public Class frmUpdateDialog

    ''' <summary>
    ''' Result of the last download, set by xDownloadComplete; btnInstall_Click reads it to choose
    ''' between starting the installer and Abort.
    ''' </summary>
    Private _DownloadResult As New clsDownloadEventArgs
    Private _downloadcanceled As Boolean
    ''' <summary>
    ''' Every handler reads Release through this updater, so SearchForUpdate must have found a
    ''' release before the dialog is shown.
    ''' </summary>
    Private _AutUpd As AutoUpdate


    Public Sub New(ByVal updater As AutoUpdate)
        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()
        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        _AutUpd = updater
    End Sub

    ''' <summary>
    ''' Invoke on the form's own thread runs Initialise synchronously during Load.
    ''' </summary>
    Private Sub UpdateDialog_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Invoke(New MethodInvoker(AddressOf Initialise))
    End Sub

    Private Sub Initialise()

        ' And evaluates both sides, so Comment is read even when ShowReleaseComment is False; the
        ' comment box shows only when both conditions hold.
        If _AutUpd.UpdateList.Release.Comment <> "" And _AutUpd.ShowReleaseComment Then
            txtComment.Visible = True
            txtComment.Text = _AutUpd.UpdateList.Release.Comment
        Else
            txtComment.Visible = False
            txtComment.Text = ""
        End If


        Me.Text = _AutUpd.Messages.UpdateDialogCaption

        MessageLabel.Text = _AutUpd.Messages.NewVersionAvailable

        With _AutUpd.UpdateList.Release
            lblAppName.Text = .Name
        End With

        ' Start state: progress is hidden, Start and Cancel are visible, and Install stays hidden
        ' until a download finishes.
        HideProgress()

        btnStart.Visible = True
        btnStart.Text = _AutUpd.Messages.StartButtonText
        btnInstall.Visible = False
        btnInstall.Text = _AutUpd.Messages.InstallButtonText
        btnCancel.Visible = True
        btnCancel.Text = _AutUpd.Messages.CancelButtonText

        tsmiFile_Cancel.Text = _AutUpd.Messages.CancelButtonText

        If _AutUpd.OptionDialog IsNot Nothing Then
            tsmiTools_Options.Visible = True
        Else
            tsmiTools_Options.Visible = False
        End If
        tsmiFile.Text = _AutUpd.Messages.FileMenuItemText
        tsmiTools.Text = _AutUpd.Messages.ToolsMenuItemText
        tsmiTools_Options.Text = _AutUpd.Messages.OptionButtonText
        tsmiTools_Ignore.Text = _AutUpd.Messages.IgnoreButtonText
        tsmiTools_ResetIgnored.Text = _AutUpd.Messages.ResetIgnoredButtonText
        tsmiTools_OpenFolder.Text = _AutUpd.Messages.OpenFolderButtonText

        ' The link shows only when a Homepage is set; its tooltip carries the address, while its
        ' text comes from Messages.
        If _AutUpd.Homepage <> "" Then
            lblHomepage.Visible = True
            tt.SetToolTip(lblHomepage, _AutUpd.Homepage)
        Else
            lblHomepage.Visible = False
        End If
        lblHomepage.Text = _AutUpd.Messages.HomepageLinkText

    End Sub

    ''' <summary>
    ''' Any exception from the host's options dialog is caught here, so the update dialog stays
    ''' open.
    ''' </summary>
    Sub tsmiTools_Options_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsmiTools_Options.Click
        Try
            If _AutUpd.OptionDialog IsNot Nothing Then
                _AutUpd.OptionDialog.ShowDialog(Me)
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Recomputed each time the menu opens. Reset is enabled only while the ignore file exists.
    ''' Ignore is enabled unless the ignored version equals the offered one. Open folder is enabled
    ''' only after a download has set a folder.
    ''' </summary>
    Sub tsmiTools_DropDownOpening(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsmiTools.DropDownOpening
        If Not File.Exists(AutoUpdate.IgnoredVersionFile) Then
            tsmiTools_ResetIgnored.Enabled = False
        Else
            tsmiTools_ResetIgnored.Enabled = True
        End If


        If _AutUpd.IgnoredVersion <> "None" Then
            ' Compares as Version, so an ignored "2.0" is not equal to a release "2.0.0", because
            ' their Build parts are -1 and 0. Ignored text that is not a version throws here.
            Dim IgnoredVersion As New Version(_AutUpd.IgnoredVersion)
            If IgnoredVersion.Equals(_AutUpd.Release.Version.ToSystemVersion) Then
                tsmiTools_Ignore.Enabled = False
            Else
                tsmiTools_Ignore.Enabled = True
            End If
        Else
            tsmiTools_Ignore.Enabled = True
        End If

        If _AutUpd.Download Is Nothing Then
            tsmiTools_OpenFolder.Enabled = False
        Else
            If _AutUpd.Download.DownloadDirectory = "" Then
                tsmiTools_OpenFolder.Enabled = False
            Else
                tsmiTools_OpenFolder.Enabled = True
            End If
        End If

    End Sub

    ''' <summary>
    ''' Process.Start on a folder path opens it in the shell; failures are shown to the user.
    ''' </summary>
    Sub tsmiTools_OpenFolder_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsmiTools_OpenFolder.Click
        Try
            System.Diagnostics.Process.Start(_AutUpd.Download.DownloadDirectory)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub lblHomepage_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lblHomepage.LinkClicked
        Try
            If _AutUpd.Homepage <> "" Then
                System.Diagnostics.Process.Start(_AutUpd.Homepage)
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' If the license dialog is cancelled, the dialog stays in its start state. Otherwise the
    ''' progress handlers are attached before DownloadUpdate so no event is missed, and FormClosed
    ''' detaches them.
    ''' </summary>
    Private Sub btnStart_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnStart.Click

        If _AutUpd.ShowLicenseDialog Then
            Dim frmLic As New frmLicenseDialog With {.AppName = _AutUpd.UpdateList.Release.Name, .LicenseText = _AutUpd.UpdateList.Release.License}
            frmLic.SetLanguage(_AutUpd.Messages)
            If frmLic.ShowDialog(Me) = DialogResult.Cancel Then Exit Sub
        End If

        AddHandler _AutUpd.ProgressChanged, AddressOf xDownloadProgressChanged
        AddHandler _AutUpd.DownloadFinished, AddressOf xDownloadComplete

        ShowProgress()
        MessageLabel.Text = _AutUpd.Messages.UpdateIsLoading
        ' Repaints the progress layout before DownloadUpdate, which may block on the folder
        ' dialog.
        Me.Refresh()
        _AutUpd.DownloadUpdate()
    End Sub

    ''' <summary>
    ''' The updater can outlive the dialog. Without detaching, a later download on the same updater
    ''' would still write into this closed form's controls.
    ''' </summary>
    Private Sub frmUpdateDialog_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        RemoveHandler _AutUpd.ProgressChanged, AddressOf xDownloadProgressChanged
        RemoveHandler _AutUpd.DownloadFinished, AddressOf xDownloadComplete
    End Sub

    ''' <summary>
    ''' While a file loads, Cancel asks the user and cancels the download, leaving the dialog open
    ''' for xDownloadComplete to report the result. Otherwise it closes the dialog with DialogResult
    ''' Cancel.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click, tsmiFile_Cancel.Click
        If _AutUpd.IsBusy Then
            If MsgBox(_AutUpd.Messages.LikeToCancel, MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                _AutUpd.CancelDownload()
            End If
        Else
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Any answer other than No stores the offered version, and SearchForUpdate then returns No for
    ''' that version until the ignore is reset.
    ''' </summary>
    Sub tsmiTools_Ignore_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsmiTools_Ignore.Click
        If MsgBox(_AutUpd.Messages.IgnoreThisVersion, MsgBoxStyle.YesNo) <> MsgBoxResult.No Then
            _AutUpd.IgnoreVersion(_AutUpd.Release.Version.ToString)
        End If
    End Sub

    Sub tsmiTools_ResetIgnored_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsmiTools_ResetIgnored.Click
        _AutUpd.ResetIgnoredVersion()
    End Sub

    ''' <summary>
    ''' Yes is set before the installer starts, so CheckForUpdate ends the application even when
    ''' starting it fails. After a failed or cancelled download, the same button closes the dialog
    ''' with Abort.
    ''' </summary>
    Private Sub btnInstall_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnInstall.Click
        If _DownloadResult.Success And Not _DownloadResult.Canceled Then
            Me.DialogResult = Windows.Forms.DialogResult.Yes
            Try
                ' Starts the downloaded copy of the file at the release's ExecutableIndex.
                System.Diagnostics.Process.Start(_AutUpd.Download.Files(_AutUpd.UpdateList.Release.ExecutableIndex).LocalPath)
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Exclamation)
            End Try

            Me.Close()
        Else
            Me.DialogResult = Windows.Forms.DialogResult.Abort
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' With several files, two bars show overall and per-file progress; with one file, only the
    ''' overall bar shows. Speed is bytes per second divided by 1024, so 30000 B/s shows as 29 kB/s.
    ''' </summary>
    Private Sub xDownloadProgressChanged(ByVal sender As Object, ByVal e As DownloadProgressEventArgs)
        If _AutUpd.UpdateList.Release.Files.Count > 1 Then
            lblSpeed.Text = CInt(e.Speed / 1024).ToString & " kB/s"
            lblDownloadSize.Text = WebAid.FileSizeToString(e.BytesReceived, 1) & " / " & WebAid.FileSizeToString(_AutUpd.Download.Size, 1)
            pgbDownload.Value = e.Progress
            pgbFile.Value = e.FileProgress

            pgbDownload.Prefix = ""
            ' Names over 40 characters keep their first 37 characters plus "...", so the name part
            ' is at most 40 characters.
            pgbFile.Prefix = If(e.FileName.Length > 40, e.FileName.Substring(0, 37) & "...", e.FileName) & " - "
        Else
            lblSpeed.Text = CInt(e.Speed / 1024).ToString & " kB/s"
            lblDownloadSize.Text = WebAid.FileSizeToString(e.BytesReceived, 1) & " / " & WebAid.FileSizeToString(_AutUpd.Download.Size, 1)
            pgbDownload.Value = e.Progress

            pgbDownload.Prefix = If(e.FileName.Length > 40, e.FileName.Substring(0, 37) & "...", e.FileName) & " - "
        End If
    End Sub

    ''' <summary>
    ''' Both outcomes swap Cancel for Install as the default button; only the message and the button
    ''' text differ.
    ''' </summary>
    Private Sub xDownloadComplete(ByVal sender As Object, ByVal e As clsDownloadEventArgs)
        _DownloadResult = e

        If e.Success And Not e.Canceled Then
            MessageLabel.Text = _AutUpd.Messages.ExitAndInstall
            HideProgress()
            btnCancel.Visible = False
            btnInstall.Visible = True
            btnInstall.Text = _AutUpd.Messages.InstallButtonText
            Me.AcceptButton = btnInstall
        Else
            If e.Canceled Then
                MessageLabel.Text = _AutUpd.Messages.DownloadCanceledByUser
                ' On a user cancel, only a temporary folder is removed; a folder the user picked
                ' is left in place.
                If Not _AutUpd.SaveAsDialog Then
                    _AutUpd.Download.DeleteDownloadDirectory(False)
                End If
            Else
                MessageLabel.Text = _AutUpd.Messages.DownloadCanceled
            End If
            HideProgress()
            btnCancel.Visible = False
            btnInstall.Visible = True
            btnInstall.Text = _AutUpd.Messages.InstallButtonTextAfterCancelation
            Me.AcceptButton = btnInstall
        End If

        ' Shrinks the form back from the 300-pixel progress layout.
        Me.Height = 195

    End Sub

    ''' <summary>
    ''' Grows the form to 300 pixels and hides the release details. The per-file bar is shown only
    ''' for more than one file, matching xDownloadProgressChanged.
    ''' </summary>
    Private Sub ShowProgress()
        Me.Height = 300
        btnStart.Visible = False
        lblAppName.Visible = False
        lblHomepage.Visible = False
        txtComment.Visible = False
        If _AutUpd.UpdateList.Release.Files.Count > 1 Then
            pgbDownload.Visible = True
            pgbFile.Visible = True
            lblSpeed.Visible = True
            lblDownloadSize.Visible = True
            pgbDownload.Prefix = " "
            pgbFile.Prefix = " "
        Else
            pgbDownload.Visible = True
            lblSpeed.Visible = True
            lblDownloadSize.Visible = True
            pgbDownload.Prefix = " "
        End If

    End Sub

    ''' <summary>
    ''' Clearing the size text stops a stale value from showing at the next ShowProgress.
    ''' </summary>
    Private Sub HideProgress()
        pgbDownload.Visible = False
        pgbFile.Visible = False
        lblSpeed.Visible = False
        lblDownloadSize.Visible = False
        lblDownloadSize.Text = ""
    End Sub

End Class
