''' <summary>
''' Dialog that asks for the name of a new database on a server the caller already chose. The caller
''' passes an IFormData request holding the server name, shows the form, and after OK reads
''' response, which then holds that server name and the typed database name. OK is disabled whenever
''' the name box is emptied. Cancel sets only the dialog result, so response keeps whatever it held
''' before.
''' </summary>
Public Class NewDatabase

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Public Sub New(ByVal request As IFormData)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        Me.request = request
    End Sub

    ''' <summary>
    ''' If the parameterless constructor is used, request stays this fresh object with a serverName
    ''' of Nothing, so OK copies Nothing into response.
    ''' </summary>
    Public request As IFormData = New IFormData
    Public response As IFormData = New IFormData

    Private Sub txtDatabaseName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtDatabaseName.TextChanged
        ' Only an empty name disables OK.
        btnAccept.Enabled = txtDatabaseName.Text.Length > 0
    End Sub

    Private Sub btnAccept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAccept.Click
        response.serverName = request.serverName
        response.databaseName = txtDatabaseName.Text
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub
End Class
Public Class IFormData
    Private _serverName As String
    Public Property serverName()
        Get
            Return _serverName
        End Get
        Set(ByVal Value)
            _serverName = Value
        End Set
    End Property
    Private _databaseName As String
    Public Property databaseName()
        Get
            Return _databaseName
        End Get
        Set(ByVal Value)
            _databaseName = Value
        End Set
    End Property

End Class
