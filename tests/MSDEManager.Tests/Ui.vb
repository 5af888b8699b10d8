<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs MainForm as the program shows it, on a thread of its own, and answers its dialogs: each
''' queued answer is given to the next modal window that opens; one that opens unasked is cancelled
''' and fails the test.
''' </summary>
Public Class Ui
    Private ReadOnly answers As New Queue(Of Action(Of Form))
    Private unexpected As String
    Public Form As MSDEManager.MainForm

    Public Shared ReadOnly ConfigFile As String = Application.StartupPath & "\application.config"

    ''' <summary>servers, when given, stands for SQLDMO_SERVERS during this run only.</summary>
    Public Shared Sub Run(ByVal test As Action(Of Ui), Optional ByVal keepConfig As Boolean = False, Optional ByVal servers As String = Nothing)
        If Not keepConfig Then File.Delete(ConfigFile)
        Dim listed As String = Environment.GetEnvironmentVariable("SQLDMO_SERVERS")
        If servers IsNot Nothing Then Environment.SetEnvironmentVariable("SQLDMO_SERVERS", servers)
        Dim failure As Exception = Nothing
        Dim thread As New Threading.Thread( _
            Sub()
                Try
                    Dim ui As New Ui
                    Using timer As New Timer With {.Interval = 50}
                        AddHandler timer.Tick, AddressOf ui.AnswerDialog
                        timer.Start()
                        ui.Form = New MSDEManager.MainForm
                        ui.Form.Show()
                        Application.DoEvents()
                        test(ui)
                        ui.Form.Close()
                    End Using
                Catch ex As Exception
                    failure = ex
                End Try
            End Sub)
        thread.SetApartmentState(Threading.ApartmentState.STA)
        thread.Start()
        thread.Join()
        Environment.SetEnvironmentVariable("SQLDMO_SERVERS", listed)
        If failure IsNot Nothing Then Throw New Exception(failure.ToString(), failure)
    End Sub

    Private Sub AnswerDialog(ByVal sender As Object, ByVal e As EventArgs)
        Dim dialog As Form = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(f) f.Modal AndAlso f.Visible)
        If dialog Is Nothing Then Return
        If answers.Count = 0 Then
            unexpected = dialog.Text & ": " & MessageText(dialog)
            dialog.DialogResult = DialogResult.Cancel
        Else
            answers.Dequeue()(dialog)
        End If
    End Sub

    Public Sub Answer(ByVal handler As Action(Of Form))
        answers.Enqueue(handler)
    End Sub

    ''' <summary>Clicks a button of the main window; every queued answer must have been used.</summary>
    Public Sub Click(ByVal name As String)
        Dim button As Button = Find(Of Button)(Form, name)
        Assert.True(button.Enabled, name & " is disabled")
        button.PerformClick()
        Application.DoEvents()
        Assert.Null(unexpected)
        Assert.Empty(answers)
    End Sub

    Public Function Tree() As TreeView
        Return Find(Of TreeView)(Form, "treeServers")
    End Function

    Public Function Command() As RichTextBox
        Return Find(Of RichTextBox)(Form, "richCommand")
    End Function

    ''' <summary>Selects the node at the path of texts under "SQL Servers".</summary>
    Public Function SelectNode(ParamArray ByVal texts As String()) As TreeNode
        Dim node As TreeNode = Tree().Nodes(0)
        For Each text As String In texts
            node = node.Nodes.Cast(Of TreeNode)().Single(Function(n) n.Text = text)
            Tree().SelectedNode = node
        Next
        Assert.Null(unexpected)
        Return node
    End Function

    Public Shared Function Find(Of T As Control)(ByVal parent As Control, ByVal name As String) As T
        Return CType(parent.Controls.Find(name, True)(0), T)
    End Function

    Public Shared Function MessageText(ByVal dialog As Form) As String
        Dim field = dialog.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        Return If(field Is Nothing, "", CStr(field.GetValue(dialog)))
    End Function

    Public Shared Sub ClickButton(ByVal dialog As Form, ByVal text As String)
        AllControls(dialog).OfType(Of Button)().First(Function(b) b.Text = text).PerformClick()
    End Sub

    ''' <summary>Types a path into a file dialog and clicks its Open or Save button.</summary>
    Public Shared Sub ChooseFile(ByVal dialog As Form, ByVal path As String, ByVal button As String)
        Dim label As Label = AllControls(dialog).OfType(Of Label)().First(Function(l) l.Text = "File name:")
        AllControls(dialog).OfType(Of ComboBox)().OrderBy(Function(c) Math.Abs(c.Top - label.Top)).First().Text = path
        ClickButton(dialog, button)
    End Sub

    Private Shared Function AllControls(ByVal parent As Control) As IEnumerable(Of Control)
        Return parent.Controls.Cast(Of Control)().SelectMany(Function(c) {c}.Concat(AllControls(c)))
    End Function

    ''' <summary>The stand-in server that the README's test command starts.</summary>
    Public Shared ReadOnly Property ServerName As String
        Get
            Return Environment.GetEnvironmentVariable("SQLDMO_SERVERS").Split(";"c)(0)
        End Get
    End Property

    Public Shared Function ConnectionString(ByVal database As String) As String
        Return "Data Source=" & ServerName & ";Initial Catalog=" & database & ";Integrated Security=SSPI"
    End Function

    Public Shared Function Sql(ByVal database As String, ByVal statement As String) As DataTable
        Dim result As New DataTable
        Using adapter As New SqlDataAdapter(statement, ConnectionString(database))
            adapter.Fill(result)
        End Using
        Return result
    End Function

    ''' <summary>A database of its own for a test, made on the stand-in server.</summary>
    Public Shared Function NewDatabaseName() As String
        Dim name As String = "test" & Guid.NewGuid().ToString("N").Substring(0, 8)
        Sql("master", "CREATE DATABASE [" & name & "]")
        Return name
    End Function
End Class
