''' <summary>
''' A dialog gathers a new table's name and field rows. A caller may pass an IFormTable through the
''' second constructor, and Accept copies the typed name into response before the dialog closes with
''' OK.
''' </summary>
Public Class NewDataTable

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Public Sub New(ByVal request As IFormTable)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Overwrites the default IFormTable that the field initializer assigned just after
        ' MyBase.New ran.
        Me.request = request
    End Sub

    Public request As IFormTable = New IFormTable
    Public response As IFormTable = New IFormTable

    Private Sub txtTableName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtTableName.TextChanged
        ' Runs on each text change, so Accept is enabled only while the name holds at least one
        ' character.
        If txtTableName.Text.Length < 1 Then
            btnAccept.Enabled = False
        Else
            btnAccept.Enabled = True
        End If
    End Sub

    Private Sub btnAddField_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddField.Click
        ' One row under the five columns: name, type, length, precision, nulls
        listFields.Items.Add(New ListViewItem(New String() {txtFieldName.Text, cboFieldType.Text, _
            txtFieldLength.Text, txtPrecision.Text, cboAllowNulls.Text}))
    End Sub

    Private Sub btnDelField_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelField.Click
        ' Each Remove shrinks SelectedItems, so index 0 is taken again until none remain; three
        ' selected rows take three passes.
        While listFields.SelectedItems.Count > 0
            listFields.SelectedItems(0).Remove()
        End While
    End Sub

    Private Sub btnAccept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAccept.Click
        response.tableName = txtTableName.Text
        ' Setting DialogResult closes a modal form and returns OK to ShowDialog.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub
End Class
Public Class IFormTable
    Private _databaseName As String
    ''' <summary>
    ''' The property has no As clause, so it is typed Object while its backing field is String.
    ''' </summary>
    Public Property databaseName()
        Get
            Return _databaseName
        End Get
        Set(ByVal Value)
            _databaseName = Value
        End Set
    End Property
    Private _tableName As String
    Public Property tableName()
        Get
            Return _tableName
        End Get
        Set(ByVal Value)
            _tableName = Value
        End Set
    End Property

End Class
