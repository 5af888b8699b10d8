''' <summary>Start, the command editor (New, Open, Save) and the settings.</summary>
Public Class CommandTests

    <Fact>
    Public Sub StartRestoresSettingsAndListsServers()
        ' The stored Location gives top before left: 40,30,700,500 comes back below as a rectangle
        ' at X 30, Y 40, 700 wide and 500 high.
        File.WriteAllText(Ui.ConfigFile, "<?xml version=""1.0""?><Settings><WindowState>0</WindowState>" & _
            "<Location>40,30,700,500</Location><LastCommand>select 1</LastCommand></Settings>")
        ' keepConfig:=True is passed so that this start reads the settings file written just
        ' above.
        Ui.Run(Sub(ui)
                   Assert.Equal("select 1", ui.Command().Text)
                   Assert.Equal(New Drawing.Rectangle(30, 40, 700, 500), ui.Form.Bounds)
                   ' The tree's first root is the server group, and its first child is the server
                   ' that Ui.ServerName names.
                   Dim servers As TreeNode = ui.Tree().Nodes(0)
                   Assert.Equal("SQL Servers", servers.Text)
                   Assert.Equal(Ui.ServerName, servers.Nodes(0).Text)
               End Sub, keepConfig:=True)
    End Sub

    <Fact>
    Public Sub StartWithoutServersShowsPlaceholder()
        ' With an empty server list, the group gets a single placeholder child instead of server
        ' nodes.
        Ui.Run(Sub(ui) Assert.Equal("<No available SQL Servers>", ui.Tree().Nodes(0).Nodes(0).Text), servers:="")
    End Sub

    <Fact>
    Public Sub CloseWritesSettingsThatTheNextStartRestores()
        Ui.Run(Sub(ui)
                   ui.Command().Text = "select 2"
                   ui.Form.Bounds = New Drawing.Rectangle(50, 60, 640, 480)
               End Sub)
        ' The settings are written when the first run closes, before the second run reads them
        ' back.
        Assert.Contains("<LastCommand>select 2</LastCommand>", File.ReadAllText(Ui.ConfigFile))
        ' keepConfig:=True lets this start read the file the first run left behind, so text and
        ' bounds must match what was set there.
        Ui.Run(Sub(ui)
                   Assert.Equal("select 2", ui.Command().Text)
                   Assert.Equal(New Drawing.Rectangle(50, 60, 640, 480), ui.Form.Bounds)
               End Sub, keepConfig:=True)
    End Sub

    <Fact>
    Public Sub NewAsksToSaveChangedTextAndEmptiesTheEditor()
        Ui.Run(Sub(ui)
                   ui.Command().Text = "select 3"
                   Dim question As String = Nothing
                   ' The handler is registered before the click because the question box appears
                   ' during it. Cancel must leave the text as it was.
                   ui.Answer(Sub(dialog)
                                 question = Ui.MessageText(dialog)
                                 Ui.ClickButton(dialog, "Cancel")
                             End Sub)
                   ui.Click("btnNew")
                   Assert.Equal("Do you want to save your command?", question)
                   Assert.Equal("select 3", ui.Command().Text)

                   ' No discards the changed text without saving it, so the editor empties.
                   ui.Answer(Sub(dialog) Ui.ClickButton(dialog, "No"))
                   ui.Click("btnNew")
                   Assert.Equal("", ui.Command().Text)
                   ' Nothing changed since: no question
                   ui.Click("btnNew")
               End Sub)
    End Sub

    <Fact>
    Public Sub SaveThenOpenACommandFile()
        ' A fresh temporary folder for each run keeps these files apart from those of other runs.
        Dim folder As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        Dim saved As String = Path.Combine(folder, "saved.sql")
        Dim other As String = Path.Combine(folder, "other.sql")
        File.WriteAllText(other, "select 'other'")
        Ui.Run(Sub(ui)
                   ui.Command().Text = "select 4"
                   ' The save dialog is answered with the path and its Save button, so the text
                   ' must end up in that file.
                   ui.Answer(Sub(dialog) Ui.ChooseFile(dialog, saved, "Save"))
                   ui.Click("btnSave")
                   Assert.Equal("select 4", File.ReadAllText(saved))

                   ' Saved text is not changed text: Open asks nothing first
                   ui.Answer(Sub(dialog) Ui.ChooseFile(dialog, other, "Open"))
                   ui.Click("btnOpen")
                   Assert.Equal("select 'other'", ui.Command().Text)
               End Sub)
    End Sub

End Class
