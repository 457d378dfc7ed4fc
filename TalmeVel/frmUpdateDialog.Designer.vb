<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmUpdateDialog
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmUpdateDialog))
        Me.MessageLabel = New System.Windows.Forms.Label()
        Me.tt = New System.Windows.Forms.ToolTip(Me.components)
        Me.ms = New System.Windows.Forms.MenuStrip()
        Me.tsmiFile = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmiFile_Cancel = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmiTools = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmiTools_Options = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmiTools_OpenFolder = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmiTools_Ignore = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmiTools_ResetIgnored = New System.Windows.Forms.ToolStripMenuItem()
        Me.lblHomepage = New System.Windows.Forms.LinkLabel()
        Me.lblAppName = New System.Windows.Forms.Label()
        Me.txtComment = New System.Windows.Forms.TextBox()
        Me.picDownload = New System.Windows.Forms.PictureBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.btnStart = New System.Windows.Forms.Button()
        Me.lblDownloadSize = New System.Windows.Forms.Label()
        Me.lblSpeed = New System.Windows.Forms.Label()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.pgbDownload = New TalmeVel.ctlXProgressBar()
        Me.pgbFile = New TalmeVel.ctlXProgressBar()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnInstall = New System.Windows.Forms.Button()
        Me.ms.SuspendLayout()
        CType(Me.picDownload, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'MessageLabel
        '
        Me.MessageLabel.AutoEllipsis = True
        Me.MessageLabel.Location = New System.Drawing.Point(220, 39)
        Me.MessageLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.MessageLabel.Name = "MessageLabel"
        Me.MessageLabel.Size = New System.Drawing.Size(328, 79)
        Me.MessageLabel.TabIndex = 1
        Me.MessageLabel.Text = "..."
        '
        'ms
        '
        Me.ms.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmiFile, Me.tsmiTools})
        Me.ms.Location = New System.Drawing.Point(0, 0)
        Me.ms.Name = "ms"
        Me.ms.Padding = New System.Windows.Forms.Padding(8, 2, 0, 2)
        Me.ms.Size = New System.Drawing.Size(597, 25)
        Me.ms.TabIndex = 15
        Me.ms.Text = "MenuStrip1"
        '
        'tsmiFile
        '
        Me.tsmiFile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmiFile_Cancel})
        Me.tsmiFile.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tsmiFile.Name = "tsmiFile"
        Me.tsmiFile.Size = New System.Drawing.Size(50, 21)
        Me.tsmiFile.Text = "Datei"
        '
        'tsmiFile_Cancel
        '
        Me.tsmiFile_Cancel.Image = CType(resources.GetObject("tsmiFile_Cancel.Image"), System.Drawing.Image)
        Me.tsmiFile_Cancel.Name = "tsmiFile_Cancel"
        Me.tsmiFile_Cancel.Size = New System.Drawing.Size(152, 22)
        Me.tsmiFile_Cancel.Text = "Abbrechen"
        '
        'tsmiTools
        '
        Me.tsmiTools.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmiTools_Options, Me.tsmiTools_OpenFolder, Me.tsmiTools_Ignore, Me.tsmiTools_ResetIgnored})
        Me.tsmiTools.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tsmiTools.Name = "tsmiTools"
        Me.tsmiTools.Size = New System.Drawing.Size(55, 21)
        Me.tsmiTools.Text = "Extras"
        '
        'tsmiTools_Options
        '
        Me.tsmiTools_Options.Image = CType(resources.GetObject("tsmiTools_Options.Image"), System.Drawing.Image)
        Me.tsmiTools_Options.Name = "tsmiTools_Options"
        Me.tsmiTools_Options.Size = New System.Drawing.Size(299, 22)
        Me.tsmiTools_Options.Text = "Optionen..."
        '
        'tsmiTools_OpenFolder
        '
        Me.tsmiTools_OpenFolder.Image = CType(resources.GetObject("tsmiTools_OpenFolder.Image"), System.Drawing.Image)
        Me.tsmiTools_OpenFolder.Name = "tsmiTools_OpenFolder"
        Me.tsmiTools_OpenFolder.Size = New System.Drawing.Size(299, 22)
        Me.tsmiTools_OpenFolder.Text = "Ordner für geladene Updates öffnen..."
        '
        'tsmiTools_Ignore
        '
        Me.tsmiTools_Ignore.Image = CType(resources.GetObject("tsmiTools_Ignore.Image"), System.Drawing.Image)
        Me.tsmiTools_Ignore.Name = "tsmiTools_Ignore"
        Me.tsmiTools_Ignore.Size = New System.Drawing.Size(299, 22)
        Me.tsmiTools_Ignore.Text = "Dieses Update ignorieren"
        '
        'tsmiTools_ResetIgnored
        '
        Me.tsmiTools_ResetIgnored.Image = CType(resources.GetObject("tsmiTools_ResetIgnored.Image"), System.Drawing.Image)
        Me.tsmiTools_ResetIgnored.Name = "tsmiTools_ResetIgnored"
        Me.tsmiTools_ResetIgnored.Size = New System.Drawing.Size(299, 22)
        Me.tsmiTools_ResetIgnored.Text = "Ignoriertes Update zurücksetzen"
        '
        'lblHomepage
        '
        Me.lblHomepage.AutoSize = True
        Me.lblHomepage.Location = New System.Drawing.Point(16, 241)
        Me.lblHomepage.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblHomepage.Name = "lblHomepage"
        Me.lblHomepage.Size = New System.Drawing.Size(130, 16)
        Me.lblHomepage.TabIndex = 2
        Me.lblHomepage.TabStop = True
        Me.lblHomepage.Text = "Mehr Informationen..."
        '
        'lblAppName
        '
        Me.lblAppName.AutoSize = True
        Me.lblAppName.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAppName.Location = New System.Drawing.Point(16, 202)
        Me.lblAppName.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblAppName.Name = "lblAppName"
        Me.lblAppName.Size = New System.Drawing.Size(97, 16)
        Me.lblAppName.TabIndex = 4
        Me.lblAppName.Text = "<APPNAME>"
        '
        'txtComment
        '
        Me.txtComment.BackColor = System.Drawing.SystemColors.Window
        Me.txtComment.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtComment.Location = New System.Drawing.Point(13, 278)
        Me.txtComment.Margin = New System.Windows.Forms.Padding(4)
        Me.txtComment.Multiline = True
        Me.txtComment.Name = "txtComment"
        Me.txtComment.ReadOnly = True
        Me.txtComment.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtComment.Size = New System.Drawing.Size(571, 172)
        Me.txtComment.TabIndex = 13
        '
        'picDownload
        '
        Me.picDownload.Image = CType(resources.GetObject("picDownload.Image"), System.Drawing.Image)
        Me.picDownload.Location = New System.Drawing.Point(16, 39)
        Me.picDownload.Margin = New System.Windows.Forms.Padding(4)
        Me.picDownload.Name = "picDownload"
        Me.picDownload.Size = New System.Drawing.Size(133, 133)
        Me.picDownload.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.picDownload.TabIndex = 14
        Me.picDownload.TabStop = False
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.pgbFile)
        Me.Panel1.Controls.Add(Me.pgbDownload)
        Me.Panel1.Controls.Add(Me.btnStart)
        Me.Panel1.Controls.Add(Me.lblDownloadSize)
        Me.Panel1.Controls.Add(Me.lblSpeed)
        Me.Panel1.Location = New System.Drawing.Point(12, 457)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(573, 179)
        Me.Panel1.TabIndex = 16
        '
        'btnStart
        '
        Me.btnStart.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnStart.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.btnStart.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnStart.Image = CType(resources.GetObject("btnStart.Image"), System.Drawing.Image)
        Me.btnStart.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnStart.Location = New System.Drawing.Point(23, 54)
        Me.btnStart.Margin = New System.Windows.Forms.Padding(4)
        Me.btnStart.Name = "btnStart"
        Me.btnStart.Size = New System.Drawing.Size(160, 37)
        Me.btnStart.TabIndex = 13
        Me.btnStart.Text = "Start..."
        Me.btnStart.UseVisualStyleBackColor = True
        '
        'lblDownloadSize
        '
        Me.lblDownloadSize.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblDownloadSize.AutoSize = True
        Me.lblDownloadSize.Location = New System.Drawing.Point(23, 21)
        Me.lblDownloadSize.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblDownloadSize.Name = "lblDownloadSize"
        Me.lblDownloadSize.Size = New System.Drawing.Size(104, 16)
        Me.lblDownloadSize.TabIndex = 15
        Me.lblDownloadSize.Text = "512 von 1024 kB"
        '
        'lblSpeed
        '
        Me.lblSpeed.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblSpeed.Location = New System.Drawing.Point(313, 21)
        Me.lblSpeed.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblSpeed.Name = "lblSpeed"
        Me.lblSpeed.Size = New System.Drawing.Size(133, 16)
        Me.lblSpeed.TabIndex = 14
        Me.lblSpeed.Text = "-- kB/s"
        Me.lblSpeed.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.Color.Transparent
        Me.Panel2.Controls.Add(Me.btnCancel)
        Me.Panel2.Controls.Add(Me.btnInstall)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel2.Location = New System.Drawing.Point(0, 665)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(597, 51)
        Me.Panel2.TabIndex = 15
        '
        'pgbDownload
        '
        Me.pgbDownload.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.pgbDownload.Location = New System.Drawing.Point(128, 97)
        Me.pgbDownload.Margin = New System.Windows.Forms.Padding(4, 2, 4, 2)
        Me.pgbDownload.Name = "pgbDownload"
        Me.pgbDownload.ProgressBarColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.pgbDownload.Size = New System.Drawing.Size(421, 28)
        Me.pgbDownload.TabIndex = 16
        '
        'pgbFile
        '
        Me.pgbFile.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.pgbFile.Location = New System.Drawing.Point(128, 129)
        Me.pgbFile.Margin = New System.Windows.Forms.Padding(4, 2, 4, 2)
        Me.pgbFile.Name = "pgbFile"
        Me.pgbFile.ProgressBarColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.pgbFile.Size = New System.Drawing.Size(421, 28)
        Me.pgbFile.TabIndex = 17
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.btnCancel.Image = CType(resources.GetObject("btnCancel.Image"), System.Drawing.Image)
        Me.btnCancel.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnCancel.Location = New System.Drawing.Point(409, 7)
        Me.btnCancel.Margin = New System.Windows.Forms.Padding(4)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(175, 37)
        Me.btnCancel.TabIndex = 12
        Me.btnCancel.Text = "Abbrechen"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnInstall
        '
        Me.btnInstall.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnInstall.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.btnInstall.Image = CType(resources.GetObject("btnInstall.Image"), System.Drawing.Image)
        Me.btnInstall.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnInstall.Location = New System.Drawing.Point(223, 7)
        Me.btnInstall.Margin = New System.Windows.Forms.Padding(4)
        Me.btnInstall.Name = "btnInstall"
        Me.btnInstall.Size = New System.Drawing.Size(175, 37)
        Me.btnInstall.TabIndex = 13
        Me.btnInstall.Text = "OK"
        Me.btnInstall.UseVisualStyleBackColor = True
        Me.btnInstall.Visible = False
        '
        'frmUpdateDialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.ClientSize = New System.Drawing.Size(597, 716)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.picDownload)
        Me.Controls.Add(Me.txtComment)
        Me.Controls.Add(Me.lblAppName)
        Me.Controls.Add(Me.lblHomepage)
        Me.Controls.Add(Me.MessageLabel)
        Me.Controls.Add(Me.ms)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.ms
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmUpdateDialog"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Update"
        Me.ms.ResumeLayout(False)
        Me.ms.PerformLayout()
        CType(Me.picDownload, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents MessageLabel As System.Windows.Forms.Label
    Friend WithEvents tt As System.Windows.Forms.ToolTip
    Friend WithEvents lblHomepage As System.Windows.Forms.LinkLabel
    Friend WithEvents lblAppName As System.Windows.Forms.Label
    Friend WithEvents txtComment As System.Windows.Forms.TextBox
    Friend WithEvents picDownload As System.Windows.Forms.PictureBox
    Friend WithEvents ms As System.Windows.Forms.MenuStrip
    Friend WithEvents tsmiFile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmiFile_Cancel As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmiTools As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmiTools_Options As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmiTools_Ignore As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmiTools_ResetIgnored As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmiTools_OpenFolder As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents pgbFile As TalmeVel.ctlXProgressBar
    Friend WithEvents pgbDownload As TalmeVel.ctlXProgressBar
    Friend WithEvents btnStart As System.Windows.Forms.Button
    Friend WithEvents lblDownloadSize As System.Windows.Forms.Label
    Friend WithEvents lblSpeed As System.Windows.Forms.Label
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnInstall As System.Windows.Forms.Button

End Class
