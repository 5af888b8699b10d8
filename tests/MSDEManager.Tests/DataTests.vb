''' <summary>Execute and Browse, and the stand-in server's rules they rest on.</summary>
Public Class DataTests

    ''' <summary>
    ''' The result window's grid is bound to a DataTable, so tests read rows from it directly.
    ''' </summary>
    Private Shared Function Grid(ByVal window As Form) As DataTable
        Return CType(Ui.Find(Of DataGrid)(window, "DataGrid1").DataSource, DataTable)
    End Function

    ''' <summary>
    ''' Registers a handler for the next message box that records its title and text as "title:
    ''' text" and then presses OK. The returned function is read after the click, since the message
    ''' exists only once the box has appeared.
    ''' </summary>
    Private Shared Function AnswerMessage(ByVal ui As Ui) As Func(Of String)
        Dim message As String = Nothing
        ui.Answer(Sub(dialog)
                      message = dialog.Text & ": " & Ui.MessageText(dialog)
                      Ui.ClickButton(dialog, "OK")
                  End Sub)
        Return Function() message
    End Function

    <Fact>
    Public Sub ExecuteShowsQueryResults()
        Dim database As String = Ui.NewDatabaseName()
        Ui.Run(Sub(ui)
                   Dim noDatabase As Func(Of String) = AnswerMessage(ui)
                   ' With no server and database selected, Execute shows a message box instead of
                   ' running anything.
                   ui.Click("btnExecute")
                   Assert.Equal("SQL Error: Please select Server and Database before executing SQL command", noDatabase())

                   ui.SelectNode(Ui.ServerName, database)
                   ' A batch that returns no result set must open no result window.
                   ui.Command().Text = "CREATE TABLE t (a int, b varchar(20)); INSERT INTO t VALUES (1, 'one'); INSERT INTO t VALUES (2, NULL)"
                   ui.Click("btnExecute")
                   Assert.Empty(ui.Form.MdiChildren)

                   ui.Command().Text = "SELECT a, b FROM t ORDER BY a"
                   ui.Click("btnExecute")
                   Dim window As Form = ui.Form.MdiChildren.Single()
                   Assert.Equal("Query results", window.Text)
                   Dim rows As DataTable = Grid(window)
                   ' The NULL in b reads back as an empty string, so the second row gives "2"
                   ' followed by a space.
                   Assert.Equal({"1 one", "2 "}, rows.Rows.Cast(Of DataRow)().Select(Function(r) r(0).ToString() & " " & r(1).ToString()))
                   Assert.True(Ui.Find(Of DataGrid)(window, "DataGrid1").TableStyles(0).GridColumnStyles(1).Width > 20)

                   Dim badStatement As Func(Of String) = AnswerMessage(ui)
                   ui.Command().Text = "SELECT x FROM nowhere"
                   ui.Click("btnExecute")
                   Assert.Contains("Exception: ", badStatement())
                   Assert.Contains("no such table: nowhere", badStatement())
               End Sub)

        ' Selected again after another server, a database runs commands on its own server.
        Ui.Run(Sub(ui)
                   Dim databaseNode As TreeNode = ui.SelectNode(Ui.ServerName, database)
                   Dim noServer As Func(Of String) = AnswerMessage(ui)
                   ' Nothing answers on this second server, so selecting it brings a message
                   ' titled with "Sql Error", in that casing.
                   ui.SelectNode("localhost,1")
                   Assert.StartsWith("Sql Error: ", noServer())
                   ui.Tree().SelectedNode = databaseNode
                   ui.Command().Text = "SELECT a FROM t"
                   ui.Click("btnExecute")
                   Assert.Equal("Query results", ui.Form.MdiChildren.Single().Text)
               End Sub, servers:=Ui.ServerName & ";localhost,1")
    End Sub

    <Fact>
    Public Sub BrowseShowsTheFirstHundredRows()
        Dim database As String = Ui.NewDatabaseName()
        Ui.Sql(database, "CREATE TABLE [big one] (n int)")
        ' The recursive query inserts the numbers 1 to 150, so 150 rows exist and Browse must stop
        ' at 100.
        Ui.Sql(database, "WITH RECURSIVE c(n) AS (SELECT 1 UNION ALL SELECT n + 1 FROM c WHERE n < 150) INSERT INTO [big one] SELECT n FROM c")
        Ui.Run(Sub(ui)
                   ui.SelectNode(Ui.ServerName, database, "Tables", "big one")
                   ui.Click("btnDataBrowse")
                   Dim window As Form = ui.Form.MdiChildren.Single()
                   Assert.Equal("big one", window.Text)
                   Assert.Equal(100, Grid(window).Rows.Count)
               End Sub)
    End Sub

    <Fact>
    Public Sub ServerRules()
        ' Each result set of a batch comes back as a table, numbers and NULL kept.
        Dim result As New DataSet
        ' Two statements in one batch give two result sets, which Fill turns into two tables.
        Using adapter As New SqlDataAdapter("SELECT 1 AS a, 2.5 AS b, NULL AS c; SELECT 'x' AS d", Ui.ConnectionString("master"))
            adapter.Fill(result)
        End Using
        Assert.Equal(2, result.Tables.Count)
        Assert.Equal(New Object() {1L, 2.5, DBNull.Value}, result.Tables(0).Rows(0).ItemArray)
        Assert.Equal("x", result.Tables(1).Rows(0)(0))

        ' TOP n keeps the rest of the statement.
        Assert.Equal(2, Ui.Sql("master", "select   top 2 name FROM sysdatabases UNION ALL SELECT 'x' UNION ALL SELECT 'y'").Rows.Count)

        ' A database that does not exist refuses the login; a procedure's name is taken once.
        Dim failure = Assert.Throws(Of SqlException)(Function() Ui.Sql("missing", "SELECT 1"))
        Assert.Contains("Cannot open database ""missing""", failure.Message)
        Dim database As String = Ui.NewDatabaseName()
        Ui.Sql(database, "CREATE PROC [dbo].[p] AS SELECT 1")
        ' syscomments keys texts by name regardless of case, so a second p fails. The first text,
        ' trimmed and with its dbo prefix, is the one kept.
        Assert.Throws(Of SqlException)(Function() Ui.Sql(database, "CREATE PROCEDURE p AS SELECT 2"))
        Assert.Equal("CREATE PROC [dbo].[p] AS SELECT 1", Ui.Sql(database, "SELECT text FROM syscomments WHERE id = 'p'").Rows(0)(0))
    End Sub

End Class
