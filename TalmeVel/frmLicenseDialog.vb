Public Class frmLicenseDialog
    ''' <summary>
    ''' Reads and writes the label itself, with no separate field, so the value is whatever the
    ''' label shows.
    ''' </summary>
    Public Property AppName As String
        Get
            Return AppName_Label.Text
        End Get
        Set(ByVal value As String)
            AppName_Label.Text = value
        End Set
    End Property
    Public Property LicenseText As String
        Get
            Return License_TextBox.Text
        End Get
        Set(ByVal value As String)
            License_TextBox.Text = value
        End Set
    End Property

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Calls the parameterless constructor first, so that InitializeComponent creates the label and
    ''' text box before they are assigned.
    ''' </summary>
    Public Sub New(ByVal applicationName As String, ByVal license As String)
        Me.New()
        AppName_Label.Text = applicationName
        License_TextBox.Text = license
    End Sub

    ''' <summary>
    ''' Relabels only the caption and the two buttons; the application name and license text stay as
    ''' they are.
    ''' </summary>
    Public Sub SetLanguage(ByVal lang As UpdateMessages)
        Me.Text = lang.LicenseDialogCaption
        btnCancel.Text = lang.DeclineButtonText
        btnOK.Text = lang.AcceptButtonText
    End Sub

    ''' <summary>
    ''' A ShowDialog caller gets OK here, meaning accepted, and Cancel from the decline button.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        DialogResult = System.Windows.Forms.DialogResult.OK
        Close()
    End Sub
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        DialogResult = System.Windows.Forms.DialogResult.Cancel
        Close()
    End Sub
End Class
