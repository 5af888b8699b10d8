''' <summary>A new table from NewDataTable, and the rule that makes its columns.</summary>
Public Class TableTests

    <Fact>
    Public Sub NewTableIsMadeAndListedWithItsFields()
        Dim database As String = Ui.NewDatabaseName()
        Ui.Run(Sub(ui)
                   ui.SelectNode(Ui.ServerName, database, "Tables")
                   Dim requested As Object = Nothing
                   ui.Answer(Sub(dialog)
                                 ' Records the database the dialog was opened for, compared below
                                 ' with the selected one.
                                 requested = CType(dialog, MSDEManager.NewDataTable).request.databaseName
                                 Ui.Find(Of TextBox)(dialog, "txtTableName").Text = "people"
                                 ' Each row gives name, type and allow-nulls text in the order the
                                 ' dialog's boxes take them.
                                 For Each field As String() In {New String() {"id", "int", "False"}, New String() {"name", "varchar", "True"}}
                                     Ui.Find(Of TextBox)(dialog, "txtFieldName").Text = field(0)
                                     Ui.Find(Of ComboBox)(dialog, "cboFieldType").Text = field(1)
                                     Ui.Find(Of ComboBox)(dialog, "cboAllowNulls").Text = field(2)
                                     Ui.ClickButton(dialog, "Add Field")
                                 Next
                                 Ui.Find(Of TextBox)(dialog, "txtFieldName").Text = "dropped"
                                 Ui.ClickButton(dialog, "Add Field")
                                 Dim fields As ListView = Ui.Find(Of ListView)(dialog, "listFields")
                                 ' Items(2) is the third row, "dropped", which Delete removes,
                                 ' leaving the two wanted fields.
                                 fields.Items(2).Selected = True
                                 Ui.ClickButton(dialog, "Delete")
                                 Assert.Equal(2, fields.Items.Count)
                                 Ui.ClickButton(dialog, "Ok")
                             End Sub)
                   ui.Click("btnDataNew")
                   Assert.Equal(database, requested)
                   Dim table As TreeNode = ui.SelectNode(Ui.ServerName, database, "Tables", "people")
                   ' Columns appear under the table node in the order they were added.
                   Assert.Equal({"id", "name"}, table.Nodes.Cast(Of TreeNode)().Select(Function(n) n.Text))

                   ui.Click("btnDataBrowse")
                   ' Browsing the new table gives an empty grid whose columns match the fields.
                   Dim rows As DataTable = CType(Ui.Find(Of DataGrid)(ui.Form.MdiChildren.Single(), "DataGrid1").DataSource, DataTable)
                   Assert.Equal(0, rows.Rows.Count)
                   Assert.Equal({"id", "name"}, rows.Columns.Cast(Of DataColumn)().Select(Function(c) c.ColumnName))
               End Sub)
        ' Read back from the server: names bracketed, "False" gives NOT NULL and "True" gives
        ' NULL, and varchar carries length 10 though no length was typed.
        Assert.Equal("CREATE TABLE [people] ([id] int NOT NULL, [name] varchar(10) NULL)", _
            Ui.Sql(database, "SELECT sql FROM sqlite_master WHERE name = 'people'").Rows(0)(0))
    End Sub

    <Fact>
    Public Sub FieldRowsBecomeColumnDefinitions()
        ' Each array stands for a ListView row of name, type, length, scale and allow-nulls texts.
        Dim definition As Func(Of String(), String) = _
            Function(row) MSDEManager.MainForm.ColumnDefinition(New ListViewItem(row))
        ' A ] in the name is doubled inside the brackets; nvarchar takes only the length, so scale
        ' 2 is dropped.
        Assert.Equal("[a]]b] nvarchar(20) NOT NULL", definition({"a]b", "nvarchar", "20", "2", "False"}))
        Assert.Equal("[p] decimal(10, 2) NULL", definition({"p", "decimal", "10", "2", "True"}))
        ' An empty allow-nulls text still yields NULL; decimal and numeric take both length and
        ' scale.
        Assert.Equal("[q] numeric(8, 3) NULL", definition({"q", "numeric", "8", "3", ""}))
        ' datetime takes no size, so 10 and 2 are ignored.
        Assert.Equal("[d] datetime NULL", definition({"d", "datetime", "10", "2", "True"}))
        Assert.Equal("[v] varbinary(16) NULL", definition({"v", "varbinary", "16", "2", "True"}))
    End Sub

End Class
