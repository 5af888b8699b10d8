''' <summary>Servers, databases, procedures, functions and properties, through the stand-ins.</summary>
Public Class ServerTests

    <Fact>
    Public Sub ServerNodeListsItsDatabases()
        ' Made before Run starts the form, so the database already exists when the tree first asks
        ' the server for its list.
        Dim database As String = Ui.NewDatabaseName()
        Ui.Run(Sub(ui)
                   ' Selecting the server node is what fills its children, so the names are read
                   ' only after SelectNode returns.
                   Dim server As TreeNode = ui.SelectNode(Ui.ServerName)
                   Dim names As List(Of String) = server.Nodes.Cast(Of TreeNode)().Select(Function(n) n.Text).ToList()
                   Assert.Contains("master", names)
                   Assert.Contains(database, names)
               End Sub)
    End Sub

    <Fact>
    Public Sub UnreachableServerShowsSqlError()
        ' The servers argument makes "localhost,1" the only listed server for this run, and Run
        ' restores the previous SQLDMO_SERVERS value afterwards.
        Ui.Run(Sub(ui)
                   Dim caption As String = Nothing
                   ' Queued before SelectNode because the error box is modal and opens during the
                   ' selection; the handler records its caption and dismisses it so the selection
                   ' can return.
                   ui.Answer(Sub(dialog)
                                 caption = dialog.Text
                                 Ui.ClickButton(dialog, "OK")
                             End Sub)
                   Dim server As TreeNode = ui.SelectNode("localhost,1")
                   Assert.Equal("Sql Error", caption)
                   Assert.Equal("Could not connect to server", Ui.Find(Of StatusBar)(ui.Form, "StatusBar").Panels(0).Text)
                   ' A failed connection leaves the server node with no children at all.
                   Assert.Equal(0, server.Nodes.Count)
               End Sub, servers:="localhost,1")
    End Sub

    <Fact>
    Public Sub DatabaseNodeListsItsObjectsWithoutSystemObjects()
        Dim database As String = Ui.NewDatabaseName()
        Ui.Sql(database, "CREATE TABLE t1 (a int, b varchar(10))")
        Ui.Sql(database, "CREATE VIEW v1 AS SELECT b FROM t1")
        Ui.Sql(database, "CREATE PROCEDURE p1 AS SELECT a FROM t1")
        Ui.Sql(database, "CREATE FUNCTION f1() RETURNS int AS BEGIN RETURN 1 END")
        Ui.Run(Sub(ui)
                   Dim node As TreeNode = ui.SelectNode(Ui.ServerName, database)
                   ' The caption has two spaces on each side of the dash.
                   Assert.Equal("MSDE Manager  -  Database: " & database, ui.Form.Text)
                   ' Recursive lambda: a node renders as its Text, then its children in
                   ' parentheses and comma separated, so table t1 with columns a and b gives
                   ' t1(a,b). It works because text is assigned before it is ever called, so
                   ' Select(text) sees the lambda itself.
                   Dim text As Func(Of TreeNode, String) = _
                       Function(n) n.Text & If(n.Nodes.Count = 0, "", "(" & String.Join(",", n.Nodes.Cast(Of TreeNode)().Select(text)) & ")")
                   ' Five group nodes in fixed order, with Database Diagrams empty, views listing
                   ' their columns and only the four objects made above, so no system objects may
                   ' appear.
                   Assert.Equal(database & "(Database Diagrams,Tables(t1(a,b)),Views(v1(b)),Stored Procedures(p1),Functions(f1))", text(node))
               End Sub)
    End Sub

    <Fact>
    Public Sub NewDatabaseIsMadeAndListedInOrder()
        Ui.Run(Sub(ui)
                   Dim server As TreeNode = ui.SelectNode(Ui.ServerName)
                   Dim name As String = "db" & Guid.NewGuid().ToString("N").Substring(0, 8)
                   ' First round: Cancel must create nothing, and Click checks that the answer was
                   ' used and that no other dialog opened.
                   ui.Answer(Sub(dialog) Ui.ClickButton(dialog, "Cancel"))
                   ui.Click("btnDataNew")
                   ui.Answer(Sub(dialog)
                                 Dim ok As Button = Ui.Find(Of Button)(dialog, "btnAccept")
                                 ' Accept starts disabled while the name box is empty; typing the
                                 ' name must enable it, or PerformClick would do nothing.
                                 Assert.False(ok.Enabled)
                                 Ui.Find(Of TextBox)(dialog, "txtDatabaseName").Text = name
                                 ok.PerformClick()
                             End Sub)
                   ui.Click("btnDataNew")
                   Dim names As List(Of String) = server.Nodes.Cast(Of TreeNode)().Select(Function(n) n.Text).ToList()
                   Assert.Contains(name, names)
                   ' Server children must stay sorted by an ordinal comparison of upper-cased
                   ' names, so the new database lands in its place rather than at the end.
                   Assert.Equal(names.OrderBy(Function(n) n.ToUpper(), StringComparer.Ordinal), names)
                   ' Confirms on the server itself, apart from the tree, that exactly one
                   ' sysdatabases row has the name.
                   Assert.Equal(1, Ui.Sql("master", "SELECT name FROM sysdatabases").Select("name = '" & name & "'").Length)

                   Dim message As String = Nothing
                   ' Second round with the same name queues two answers, first for the name dialog
                   ' and then for the error box, because each modal window takes the next answer
                   ' in order.
                   ui.Answer(Sub(dialog)
                                 Ui.Find(Of TextBox)(dialog, "txtDatabaseName").Text = name
                                 Ui.ClickButton(dialog, "Ok")
                             End Sub)
                   ui.Answer(Sub(dialog)
                                 message = dialog.Text & ": " & Ui.MessageText(dialog)
                                 Ui.ClickButton(dialog, "OK")
                             End Sub)
                   ui.Click("btnDataNew")
                   Assert.Contains("Sql Error: Database '" & name & "' already exists", message)
                   ' A failed create leaves the count unchanged, so no duplicate node is added.
                   Assert.Equal(names.Count, server.Nodes.Count)
               End Sub)
    End Sub

    <Fact>
    Public Sub EditOnProcedureShowsItsText()
        Dim database As String = Ui.NewDatabaseName()
        Ui.Sql(database, "CREATE PROCEDURE p2 AS SELECT 2")
        Ui.Run(Sub(ui)
                   ui.SelectNode(Ui.ServerName, database, "Stored Procedures", "p2")
                   ui.Click("btnDataEdit")
                   ' Single fails unless Edit opened exactly one child window.
                   Dim window As Form = ui.Form.MdiChildren.Single()
                   Assert.Equal("Stored Procedure: p2", window.Text)
                   Assert.Equal("CREATE PROCEDURE p2 AS SELECT 2", Ui.Find(Of RichTextBox)(window, "richProcedure").Text)
               End Sub)
    End Sub

    <Fact>
    Public Sub EditOnFunctionShowsItsText()
        Dim database As String = Ui.NewDatabaseName()
        Ui.Run(Sub(ui)
                   ui.SelectNode(Ui.ServerName, database)
                   ' Here the function is made through the command box, and a second Run with a
                   ' new form must then find it in the tree.
                   ui.Command().Text = "CREATE FUNCTION f2() RETURNS int AS BEGIN RETURN 2 END"
                   ui.Click("btnExecute")
               End Sub)
        Ui.Run(Sub(ui)
                   ui.SelectNode(Ui.ServerName, database, "Functions", "f2")
                   ui.Click("btnDataEdit")
                   Dim window As Form = ui.Form.MdiChildren.Single()
                   Assert.Equal("Function: f2", window.Text)
                   Assert.Equal("CREATE FUNCTION f2() RETURNS int AS BEGIN RETURN 2 END", Ui.Find(Of RichTextBox)(window, "richProcedure").Text)
               End Sub)
    End Sub

    <Fact>
    Public Sub PropertiesOpenOneWindowShowingTheObject()
        Dim database As String = Ui.NewDatabaseName()
        Ui.Run(Sub(ui)
                   ' Covers a server node and a database node; each window is closed at the end of
                   ' its pass so Single sees only the next one.
                   For Each path As String() In {New String() {Ui.ServerName}, New String() {Ui.ServerName, database}}
                       ui.SelectNode(path)
                       ui.Click("btnDataProperties")
                       Dim window As Form = ui.Form.MdiChildren.Single()
                       Assert.Equal(path.Last(), window.Text)
                       Dim shown As Object = Ui.Find(Of PropertyGrid)(window, "PropertyGrid1").SelectedObject
                       ' Name is read late-bound, so the check does not depend on the type of the
                       ' shown object.
                       Assert.Equal(path.Last(), CallByName(shown, "Name", CallType.Get))
                       window.Close()
                   Next
               End Sub)
    End Sub

End Class
