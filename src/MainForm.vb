' Runs a SQL Server browser and query window. At load it restores the saved settings from
' application.config in the startup folder and lists the SQL Servers found on the network under
' the tree's first root node. Server and Database nodes are filled with children the first time
' they are selected. Each node's Tag string ("Server", "Database", "Tables", "Table", "View",
' "StoredProcedure", "Function" and so on) is what the selection handler, the toolbar refresh and
' the data button handlers branch on. Selecting nodes sets activeServerName, activeDatabaseName
' and activeConnection, and ExecuteSql requires these before CreateTable, Browse or the Execute
' button can run SQL. The editor text is compared with newSettings.LastCommand to detect unsaved
' changes, and settings are written on closing only when they differ from those loaded.
Imports System.Data
Imports System.Data.SqlClient
Imports System.IO
Imports System.Xml
Imports System.Xml.Serialization

Partial Public Class MainForm

    ' These variables contain the state of the Settings
    ' (window position/size, last command, etc) 
    Public oldSettings As New Settings()
    ''' <summary>
    ''' oldSettings holds what DeserializeObject read and is set to Nothing when no config file
    ''' exists. newSettings collects the current state, and its LastCommand is also the unmodified
    ''' baseline of richCommand that NewFile, OpenFile and SaveFile compare against.
    ''' </summary>
    Public newSettings As New Settings()

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub

#End Region


    ''' <summary>
    ''' STAThread puts the UI thread in a single-threaded apartment, which Windows Forms dialogs and
    ''' the COM-based SQLDMO objects rely on. Application.Run keeps the message loop going until the
    ''' form closes.
    ''' </summary>
    <STAThread()> _
    Public Shared Sub Main()
        Application.Run(New MainForm())
    End Sub

#Region " On loading this form, load the settings and fill the treeView with SqlServers "

    ''' <summary>
    ''' LoadSettings runs first so the restored command and window geometry are in place before the
    ''' server search, which can take time on the network. Select(0, 0) puts the caret at the start
    ''' of the restored text.
    ''' </summary>
    Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        LoadSettings()
        Me.richCommand.Select(0, 0)
        GetSqlServers()
    End Sub

    ''' <summary>
    ''' Called whenever the form is about to close, so the settings are written before the window
    ''' goes away.
    ''' </summary>
    Protected Overrides Sub OnClosing(ByVal e As System.ComponentModel.CancelEventArgs)
        SaveSettings() ' Save the settings to file
    End Sub

#End Region

#Region " Fill treeView with SqlServers and retrieve all the databases of the active Server "

    ''' <summary>
    ''' Lists the servers reported by SQLDMO under the root node, each tagged "Server" with the
    ''' disconnected icon. Their databases are added later by GetDatabases.
    ''' </summary>
    Private Sub GetSqlServers()
        ' Retrieve the installed and accessible Sql Servers on the network
        Dim objSqlApplication As New SQLDMO.Application
        Dim deliveredSqlServer As SQLDMO.NameList = objSqlApplication.ListAvailableSQLServers()
        Dim objTreeNode As TreeNode
        ' Requires treeServers to already hold a root node at index 0. CreateDatabase later
        ' searches the children of this same root.
        Dim objParentTreeNode As TreeNode = treeServers.Nodes(0)
        Dim objSqlServer As Object

        ' Fill the ServerNames into the treeView
        For Each objSqlServer In deliveredSqlServer
            objTreeNode = New TreeNode(objSqlServer.ToString(), Me.ICON_ServerDisconnected, Me.ICON_ServerDisconnected)
            objTreeNode.Tag = "Server"

            ' Add the Sql Server to the treeView
            objParentTreeNode.Nodes.Add(objTreeNode)
        Next

        ' GetNodeCount(False) counts direct children only. With no servers found, a placeholder
        ' tagged "Nothing" is added, and RefreshDataToolbar's Case Else disables every data button
        ' for it.
        If objParentTreeNode.GetNodeCount(False) = 0 Then
            ' There are no SqlServers found
            objTreeNode = New TreeNode("<No available SQL Servers>", Me.ICON_ServerDisconnected, Me.ICON_ServerDisconnected)
            objTreeNode.Tag = "Nothing"
            objParentTreeNode.Nodes.Add(objTreeNode)
        End If

        ' Opening the main Servers node
        objParentTreeNode.Expand()

        SetStatus("Connected", "Ok", "Ready")
    End Sub

    ''' <summary>
    ''' Connects to the server named by the node's text with Windows authentication (LoginSecure)
    ''' and a 10 second login timeout, and adds one child tagged "Database" per named database. On a
    ''' failed connect it reports the error and returns without touching the node. Because
    ''' AfterSelect only loads childless nodes, the next selection of that server tries again. The
    ''' DMO connection is closed at the end, and the tree keeps only the names.
    ''' </summary>
    Private Sub GetDatabases(ByVal node As TreeNode)
        Me.Cursor = Cursors.WaitCursor
        SetStatus("Connecting to server...", "Wait", "Not Ready")

        ' Connect to the choosen server 
        Dim objSqlServer As New SQLDMO.SQLServer2
        Dim connected As Boolean
        Dim serverName As String = node.Text
        objSqlServer.LoginSecure = True
        objSqlServer.LoginTimeout = 10

        Try
            objSqlServer.Connect(serverName)
            connected = True
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Sql Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            objSqlServer.DisConnect()
            connected = False
        End Try

        ' The early return must restore the cursor itself, because the cursor reset at the end of
        ' the method is skipped.
        If Not connected Then
            SetStatus("Could not connect to server", "Error", "Ready")
            Me.Cursor = Cursors.Default
            Return
        End If

        ' Set the new active SqlServer
        Me.SetActiveServer(serverName)

        ' Retrieve a list of Databases of the choosen server
        Dim objDatabase As SQLDMO.Database
        Dim databaseNode As TreeNode
        For Each objDatabase In objSqlServer.Databases
            ' Databases whose Name is Nothing are skipped.
            If Not objDatabase.Name Is Nothing Then
                databaseNode = New TreeNode(objDatabase.Name, Me.ICON_ServerDisconnected, Me.ICON_ServerDisconnected)
                databaseNode.Tag = "Database"
                node.Nodes.Add(databaseNode)
            End If
        Next


        ' A check to see whether some children nodes exist
        If node.GetNodeCount(False) > 0 Then
            ' A server that yields no databases keeps the disconnected icon and stays childless,
            ' so selecting it again repeats the query.
            node.ImageIndex = Me.ICON_ServerConnected
            node.SelectedImageIndex = Me.ICON_ServerConnected
            node.Expand()
        End If


        ' Disconnecting from the current SqlServer
        objSqlServer.DisConnect()

        SetStatus("Connected", "Ok", "Ready")
        Me.Cursor = Cursors.Default
    End Sub

#End Region

#Region " Retrieve all database objects like Tables, Views, StoredProcedures, etc from the SqlServer "

    ''' <summary>
    ''' Rebuilds a Database node, whose parent is its Server node, into five categories: Database
    ''' Diagrams (always left empty here), Tables and Views with one child per column, Stored
    ''' Procedures, and Functions. Tables, views and procedures marked SystemObject are left out,
    ''' while every user-defined function is listed. AfterSelect calls this for a childless Database
    ''' node, and CreateTable calls it again to show a newly created table.
    ''' </summary>
    Private Sub GetDatabaseComponents(ByVal node As TreeNode)
        Me.Cursor = Cursors.WaitCursor
        SetStatus("Loading database objects...", "Wait", "Not Ready")

        ' Connect to the choosen database
        Dim objSqlServer As New SQLDMO.SQLServer
        Dim connected As Boolean
        Dim serverName As String = node.Parent.Text
        Dim databaseName As String = node.Text
        objSqlServer.LoginSecure = True
        objSqlServer.LoginTimeout = 10

        Try
            objSqlServer.Connect(serverName)
            connected = True
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Sql Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            objSqlServer.DisConnect()
            connected = False
        End Try

        If Not connected Then
            SetStatus("Could not connect to server", "Error", "Ready")
            Me.Cursor = Cursors.Default
            Return
        End If

        ' Set the new active SqlServer
        Me.SetActiveServer(serverName)

        ' Retrieve all database objects and place them into the treeView
        Dim activeDatabase As SQLDMO.Database2 = objSqlServer.Databases.Item(databaseName)
        Console.WriteLine(activeDatabase.Name)

        ' Clearing first lets CreateTable rebuild an already filled node without duplicating the
        ' categories.
        node.Nodes.Clear()

        ' Create Database Diagrams Node
        Dim tempNode, categoryNode, fieldNode As TreeNode
        categoryNode = New TreeNode("Database Diagrams", Me.ICON_DatabaseDiagrams, Me.ICON_DatabaseDiagrams)
        categoryNode.Tag = "Database Diagrams"
        node.Nodes.Add(categoryNode)

        categoryNode = New TreeNode("Tables", Me.ICON_DataTables, Me.ICON_DataTables)
        categoryNode.Tag = "Tables"
        ' Adding the tables
        Dim objObject As SQLDMO.Table
        Dim objField As SQLDMO.Column
        ' Each category node is attached to the database node only after its loop, so an empty
        ' category still appears.
        For Each objObject In activeDatabase.Tables
            If Not objObject.SystemObject Then
                tempNode = New TreeNode(objObject.Name, Me.ICON_TableObject, Me.ICON_TableObject)
                tempNode.Tag = "Table"
                ' Adding the Fields to the objects
                For Each objField In objObject.Columns
                    fieldNode = New TreeNode(objField.Name, Me.ICON_FieldObject, Me.ICON_FieldObject)
                    fieldNode.Tag = "Field"
                    tempNode.Nodes.Add(fieldNode)
                Next
                categoryNode.Nodes.Add(tempNode)
            End If
        Next
        node.Nodes.Add(categoryNode)

        categoryNode = New TreeNode("Views", Me.ICON_DataViews, Me.ICON_DataViews)
        categoryNode.Tag = "Views"
        Dim objView As SQLDMO.View
        ' Adding the Views
        For Each objView In activeDatabase.Views
            If Not objView.SystemObject Then
                tempNode = New TreeNode(objView.Name, Me.ICON_ViewObject, Me.ICON_ViewObject)
                tempNode.Tag = "View"
                ' View columns come from ListColumns(), and each returned item is used as a Column
                ' for its Name.
                For Each objField In objView.ListColumns()
                    fieldNode = New TreeNode(objField.Name, Me.ICON_FieldObject, Me.ICON_FieldObject)
                    fieldNode.Tag = "Field"
                    tempNode.Nodes.Add(fieldNode)
                Next
                categoryNode.Nodes.Add(tempNode)
            End If
        Next
        node.Nodes.Add(categoryNode)

        categoryNode = New TreeNode("Stored Procedures", Me.ICON_StoredProcedures, Me.ICON_StoredProcedures)
        categoryNode.Tag = "Stored Procedures" ' Tag is for internal use
        Dim objStoredProcedure As SQLDMO.StoredProcedure
        ' Adding the stored procedures
        For Each objStoredProcedure In activeDatabase.StoredProcedures
            If Not objStoredProcedure.SystemObject Then
                tempNode = New TreeNode(objStoredProcedure.Name, Me.ICON_ProcedureObject, Me.ICON_ProcedureObject)
                tempNode.Tag = "StoredProcedure"
                categoryNode.Nodes.Add(tempNode)
            End If
        Next
        node.Nodes.Add(categoryNode)

        categoryNode = New TreeNode("Functions", Me.ICON_DataFunctions, Me.ICON_DataFunctions)
        categoryNode.Tag = "Functions" ' Tag is for internal use
        Dim objUDF As SQLDMO.UserDefinedFunction
        ' Adding the UserDefinedFunctions
        For Each objUDF In activeDatabase.UserDefinedFunctions
            tempNode = New TreeNode(objUDF.Name, Me.ICON_DataFunctions, Me.ICON_DataFunctions)
            tempNode.Tag = "Function"
            categoryNode.Nodes.Add(tempNode)
        Next
        node.Nodes.Add(categoryNode)


        ' Unlike GetDatabases, the database node switches to the connected icon even when every
        ' category is empty.
        node.ImageIndex = Me.ICON_ServerConnected
        node.SelectedImageIndex = Me.ICON_ServerConnected
        node.Expand()

        ' Disconnecting from the current SqlServer
        objSqlServer.DisConnect()

        SetStatus("Database opened", "Ok", "Ready")
        Me.Cursor = Cursors.Default

    End Sub


#End Region

    ''' <summary>
    ''' Records only the server name. activeDatabaseName and activeConnection keep their previous
    ''' values until a Database node is selected.
    ''' </summary>
    Private Sub SetActiveServer(ByVal serverName As String)
        Me.activeServerName = serverName
    End Sub


    ''' <summary>
    ''' Without an active server, it clears the database and connection and shows "&lt;Not
    ''' Selected&gt;" in the title. Otherwise it records the database, puts it in the title and
    ''' builds a new connection for it.
    ''' </summary>
    Private Sub SetActiveDatabase(ByVal databaseName As String)
        If Me.activeServerName Is Nothing Then
            Me.activeDatabaseName = Nothing
            Me.activeConnection = Nothing
            Me.Text = "MSDE Manager  -  Database: <Not Selected>"
            Return
        End If

        Me.activeDatabaseName = databaseName
        Me.Text = "MSDE Manager  -  Database: " & Me.activeDatabaseName

        ' The active connection must be set
        Me.SetActiveConnection()
    End Sub

    ''' <summary>
    ''' Uses integrated Windows security. For example, server SRV1 and database Sales give "Data
    ''' Source=SRV1;Initial Catalog=Sales;Integrated Security=SSPI". The connection is only created
    ''' here; ExecuteSql opens and closes it for each command.
    ''' </summary>
    Private Sub SetActiveConnection()
        If Me.activeServerName Is Nothing Or Me.activeDatabaseName Is Nothing Then Return

        Me.connectionString = String.Format("Data Source={0};Initial Catalog={1};Integrated Security=SSPI", _
        Me.activeServerName, Me.activeDatabaseName)
        Me.activeConnection = New SqlConnection(Me.connectionString)
    End Sub


#Region " Refresh DataToolbar "

    ''' <summary>
    ''' Works in two passes over the same tag. The first sets the New button's tooltip and leaves it
    ''' unchanged for tags it does not list, such as "Field" or "Nothing". The second sets the four
    ''' buttons' enabled state, and Case Else disables all of them. For example, a "Table" node gets
    ''' the tooltip "New Table", enables New, Properties and Browse, and disables Edit.
    ''' </summary>
    Private Sub RefreshDataToolbar(ByVal nodeType As String)
        ' Set ToolTips for New Button
        Select Case nodeType
            Case "Servers", "Server"
                ToolTips.SetToolTip(Me.btnDataNew, "New Database")
            Case "Database" : ToolTips.SetToolTip(Me.btnDataNew, "New Database")
            Case "Database Diagrams", "Diagram"
                ToolTips.SetToolTip(Me.btnDataNew, "New Diagram")
            Case "Tables", "Table" : ToolTips.SetToolTip(Me.btnDataNew, "New Table")
            Case "Views", "View" : ToolTips.SetToolTip(Me.btnDataNew, "New View")
            Case "Stored Procedures", "StoredProcedure" : ToolTips.SetToolTip(Me.btnDataNew, "New Procedure")
            Case "Functions", "Function" : ToolTips.SetToolTip(Me.btnDataNew, "New Function")
        End Select

        ' Enable or disable the special data toolbar buttons
        Select Case nodeType
            Case "Servers", "Server"
                Me.btnDataNew.Enabled = True
                Me.btnDataEdit.Enabled = False
                Me.btnDataProperties.Enabled = True
                Me.btnDataBrowse.Enabled = False
            Case "Database"
                Me.btnDataNew.Enabled = True
                Me.btnDataEdit.Enabled = False
                Me.btnDataProperties.Enabled = True
                Me.btnDataBrowse.Enabled = False
            Case "Database Diagrams", "Diagram"
                Me.btnDataNew.Enabled = False
                Me.btnDataEdit.Enabled = False
                Me.btnDataProperties.Enabled = False
                Me.btnDataBrowse.Enabled = False
            Case "Tables"
                Me.btnDataNew.Enabled = True
                Me.btnDataEdit.Enabled = False
                Me.btnDataProperties.Enabled = False
                Me.btnDataBrowse.Enabled = False
            Case "Table"
                Me.btnDataNew.Enabled = True
                Me.btnDataEdit.Enabled = False
                Me.btnDataProperties.Enabled = True
                Me.btnDataBrowse.Enabled = True
            Case "Views"
                Me.btnDataNew.Enabled = True
                Me.btnDataEdit.Enabled = False
                Me.btnDataProperties.Enabled = False
                Me.btnDataBrowse.Enabled = False
            Case "View"
                Me.btnDataNew.Enabled = True
                Me.btnDataEdit.Enabled = False
                Me.btnDataProperties.Enabled = True
                Me.btnDataBrowse.Enabled = True
            Case "Stored Procedures"
                Me.btnDataNew.Enabled = True
                Me.btnDataEdit.Enabled = False
                Me.btnDataProperties.Enabled = False
                Me.btnDataBrowse.Enabled = False
            Case "StoredProcedure"
                Me.btnDataNew.Enabled = False
                Me.btnDataEdit.Enabled = True
                Me.btnDataProperties.Enabled = False
                Me.btnDataBrowse.Enabled = False
            Case "Functions"
                Me.btnDataNew.Enabled = False
                Me.btnDataEdit.Enabled = False
                Me.btnDataProperties.Enabled = False
                Me.btnDataBrowse.Enabled = False
            Case "Function"
                Me.btnDataNew.Enabled = False
                Me.btnDataEdit.Enabled = True
                Me.btnDataProperties.Enabled = False
                Me.btnDataBrowse.Enabled = False

            Case Else
                Me.btnDataNew.Enabled = False
                Me.btnDataEdit.Enabled = False
                Me.btnDataProperties.Enabled = False
                Me.btnDataBrowse.Enabled = False
        End Select

    End Sub

#End Region


#Region " TreeView click events to function "

    ''' <summary>
    ''' Refreshes the toolbar, records the active server or database, and then loads children only
    ''' for a childless Server or Database node. Other tags change only the toolbar.
    ''' </summary>
    Private Sub treeServers_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles treeServers.AfterSelect

        ' Enable or disable the data toolbar items and set some tooltips
        Me.RefreshDataToolbar(e.Node.Tag)

        ' Needed variables to pass on the load methods
        Dim selectedNode As TreeNode = e.Node
        Dim selectedNodeText As String = e.Node.Text
        Dim selectedNodeTag As String = e.Node.Tag

        ' Stores the active Server or Database to operate on
        Select Case selectedNodeTag
            Case "Server" : Me.SetActiveServer(selectedNodeText)
            ' The server is set from the parent before the database, because SetActiveDatabase
            ' builds the connection only when a server name is already recorded.
            Case "Database" : Me.SetActiveServer(selectedNode.Parent.Text) : Me.SetActiveDatabase(selectedNodeText)
            Case "Diagram"
            Case "Table"
            Case "View"
            Case "StoredProcedure"
            Case "Function"
        End Select


        ' When no children exists, dig in to the database structure for more
        If e.Node.GetNodeCount(False) > 0 Then Return

        ' This is reached only for nodes without children, so each Server or Database node queries
        ' SQL Server once. After that, selecting it again just updates the active names.
        Select Case selectedNodeTag
            Case "Server" : Me.GetDatabases(selectedNode)
            Case "Database" : Me.GetDatabaseComponents(selectedNode)
            Case "Diagram"
            Case "Table"
            Case "View"
            Case "StoredProcedure"
            Case "Function"
        End Select

    End Sub


#End Region

#Region " Set status messages on the statusbar "

    ''' <summary>
    ''' Needs the status bar to have at least three panels. Callers pass a message, a state word and
    ''' a readiness word, in that order.
    ''' </summary>
    Private Sub SetStatus(ByVal message1 As String, ByVal message2 As String, ByVal message3 As String)
        StatusBar.Panels(0).Text = message1
        StatusBar.Panels(1).Text = message2
        StatusBar.Panels(2).Text = message3
    End Sub

#End Region

#Region " View Properties "

    ''' <summary>
    ''' Opens a non-modal child window whose property grid is bound to the given object. Assigning
    ''' MdiParent requires this form to be an MDI container.
    ''' </summary>
    Private Sub ShowProperties(ByVal anyObject As Object, ByVal caption As String)
        Dim propForm As New ShowProperties
        propForm.Text = caption
        propForm.MdiParent = Me
        propForm.PropertyGrid1.SelectedObject = anyObject
        propForm.Show()
    End Sub

#End Region

#Region " Browse a StoredProcedure object "

    ''' <summary>
    ''' A Nothing script from GetProcedureText means no window is opened. ShowFunction uses the same
    ''' ViewProcedure form for function scripts.
    ''' </summary>
    Private Sub ShowProcedure(ByVal procedureName As String, ByVal caption As String)
        Dim procedureText As String = GetProcedureText(procedureName)
        If procedureText Is Nothing Then Return

        Dim storedProcedure As New ViewProcedure
        storedProcedure.Text = caption
        storedProcedure.MdiParent = Me
        storedProcedure.richProcedure.Text = procedureText

        storedProcedure.Show()
    End Sub

    Private Sub ShowFunction(ByVal functionName As String, ByVal caption As String)
        Dim functionText As String = GetFunctionText(functionName)
        If functionText Is Nothing Then Return

        Dim storedFunction As New ViewProcedure
        storedFunction.Text = caption
        storedFunction.MdiParent = Me
        storedFunction.richProcedure.Text = functionText

        storedFunction.Show()
    End Sub

#End Region

#Region " Execute and show Sql "

    ''' <summary>
    ''' Returns the filled DataSet as an Object, or Nothing when there is no command, no active
    ''' connection, or the SQL fails. Callers such as CreateTable use Nothing to detect failure. A
    ''' statement that returns no rows, such as CREATE TABLE, still yields a non-Nothing DataSet
    ''' with no tables.
    ''' </summary>
    Private Function ExecuteSql(ByVal command As String) As Object
        ' Test if something filled, otherwise, do nothing
        If command Is Nothing Then Return Nothing

        If Me.activeConnection Is Nothing Or Me.connectionString Is Nothing Then
            MessageBox.Show("Please select Server and Database before executing SQL command", "SQL Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return Nothing
        End If


        Me.Cursor = Cursors.WaitCursor
        SetStatus("Executing SQL command...", "Wait", "Not Ready")

        Dim objSqlCommand As SqlCommand
        Dim objSqlDataAdapter As SqlDataAdapter
        Dim objSqlDataSet As DataSet

        Try
            objSqlCommand = New SqlCommand(command, Me.activeConnection)
            ' The connection is opened before Fill, so the adapter leaves it open, and the
            ' explicit Close afterwards ends it. The SqlCommand is used only to reach and open the
            ' shared connection.
            objSqlCommand.Connection.Open()
            objSqlDataAdapter = New SqlDataAdapter(command, Me.activeConnection)
            objSqlDataSet = New DataSet
            ' The first result set becomes table "Query"; further result sets get numbered names
            ' such as "Query1".
            objSqlDataAdapter.Fill(objSqlDataSet, "Query")
            objSqlCommand.Connection.Close()

        Catch ex As Exception
            ' On failure, the cursor and status are restored before the message, and Nothing makes
            ' every caller stop.
            Me.Cursor = Cursors.Default
            SetStatus("SQL command not successful...", "Ok", "Ready")
            objSqlCommand.Connection.Close()
            Me.ShowException(ex)
            Return Nothing
        End Try

        Me.Cursor = Cursors.Default
        SetStatus("SQL command executed...", "Ok", "Ready")
        Return objSqlDataSet
    End Function

#End Region

#Region " Show data returned from an ExecuteSql function "

    ''' <summary>
    ''' Opens a BrowseData window as a child of this form for the given DataSet and name.
    ''' </summary>
    Private Sub ShowData(ByVal dataSet As DataSet, ByVal tableName As String)
        Dim browseDataForm As Form = New BrowseData(dataSet, tableName)
        browseDataForm.MdiParent = Me
        browseDataForm.Show()
    End Sub

#End Region

#Region " Exception Handling "

    Private Sub ShowException(ByVal e As Exception)
        MessageBox.Show(e.Message, "Exception", MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Sub

#End Region

#Region " Create database "

    ''' <summary>
    ''' Asks the NewDatabase dialog for a name on the active server, creates the database through
    ''' SQLDMO with only its Name set, and then inserts a node for it under the matching server node
    ''' instead of reloading the server.
    ''' </summary>
    Private Sub CreateDatabase()
        Dim request As New IFormData
        Dim response As IFormData
        request.serverName = activeServerName


        Dim dialog As New NewDatabase(request)
        Dim result As System.Windows.Forms.DialogResult = dialog.ShowDialog(Me)
        response = dialog.response

        ' The response is taken from the dialog before this check. Cancel or an empty name ends
        ' the method before any connection is made.
        If result = Windows.Forms.DialogResult.Cancel Then Return
        If response.databaseName = Nothing Then Return
        Me.Cursor = Cursors.WaitCursor


        Dim objSqlServer As New SQLDMO.SQLServer2
        Dim connected As Boolean
        Dim serverName As String = activeServerName
        objSqlServer.LoginSecure = True
        objSqlServer.LoginTimeout = 10

        Try
            objSqlServer.Connect(serverName)
            connected = True
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Sql Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            objSqlServer.DisConnect()
            connected = False
        End Try

        If Not connected Then
            SetStatus("Could not connect to server", "Error", "Ready")
            Me.Cursor = Cursors.Default
            Return
        End If


        Dim objDatabase As New SQLDMO.Database
        objDatabase.Name = response.databaseName

        Try
            objSqlServer.Databases.Add(objDatabase)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Sql Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            objSqlServer.DisConnect()
            Me.Cursor = Cursors.Default
            Return
        End Try
        objSqlServer.DisConnect()


        Dim databaseNode As New TreeNode
        With databaseNode
            .Text = response.databaseName
            .ImageIndex = Me.ICON_ServerDisconnected
            .SelectedImageIndex = Me.ICON_ServerDisconnected
            .Tag = "Database"
        End With

        ' Select Server Node on the TreeView
        Dim serverNode, childNode As TreeNode
        Dim index As Integer
        ' Only the servers under the root node are searched, and the names are matched
        ' case-insensitively.
        For Each serverNode In treeServers.Nodes(0).Nodes ' This way we bypass the Sql Servers node
            If serverNode.Text.ToUpper = Me.activeServerName.ToUpper Then ' Server found
                If serverNode.GetNodeCount(False) < 1 Then
                    serverNode.Nodes.Add(databaseNode)
                Else
                    index = 0
                    For Each childNode In serverNode.Nodes
                        ' Finds the sorted insert position by counting children whose upper-cased
                        ' name does not sort after the new name. For example, with ALPHA and GAMMA
                        ' and a new database "Beta", ALPHA does not sort after BETA, so index
                        ' becomes 1. GAMMA does sort after it, so the loop exits and Beta is
                        ' inserted at 1.
                        If childNode.Text.ToUpper > CStr(response.databaseName).ToUpper Then Exit For
                        index = index + 1
                    Next
                    serverNode.Nodes.Insert(index, databaseNode)
                End If
                Exit For
            End If
        Next

        Me.Cursor = Cursors.Default
    End Sub

#End Region

#Region " Create Table "

    ''' <summary>
    ''' Takes a table name and field rows from the NewDataTable dialog, builds a CREATE TABLE
    ''' statement and runs it through ExecuteSql on activeConnection. On success it rebuilds the
    ''' enclosing Database node so the new table and its columns show up.
    ''' </summary>
    Private Sub CreateTable()
        Dim request As New IFormTable
        Dim response As IFormTable
        request.databaseName = Me.activeDatabaseName

        Dim dialog As New NewDataTable(request)
        Dim result As System.Windows.Forms.DialogResult = dialog.ShowDialog(Me)
        response = dialog.response

        If result = Windows.Forms.DialogResult.Cancel Then Return
        If response.tableName = Nothing Then Return

        ' Each row of listFields becomes a column definition
        Dim columns As String = ""
        Dim field As ListViewItem
        For Each field In dialog.listFields.Items
            If columns <> "" Then columns &= ", "
            columns &= ColumnDefinition(field)
        Next

        ' Each "]" in the table name is doubled so the name stays inside its brackets. For
        ' example, table Customers with two rows gives "CREATE TABLE [Customers] ([Id] int NOT
        ' NULL, [Name] nvarchar(50) NULL)".
        Dim sqlCommand As String = String.Format("CREATE TABLE [{0}] ({1})", CStr(response.tableName).Replace("]", "]]"), columns)
        If ExecuteSql(sqlCommand) Is Nothing Then Return

        ' Load the database node again, so it shows the new table with its fields
        Dim databaseNode As TreeNode = treeServers.SelectedNode
        ' Climbs from the selected node to its Database ancestor. btnDataNew calls CreateTable
        ' only for "Table" and "Tables" nodes, which always sit below a Database node, so the loop
        ' ends there.
        While CStr(databaseNode.Tag) <> "Database"
            databaseNode = databaseNode.Parent
        End While
        Me.GetDatabaseComponents(databaseNode)
    End Sub

    ''' <summary>
    ''' A row of NewDataTable's listFields (name, type, length, precision, nulls) as a column
    ''' definition: the length follows the character and binary types, length and precision follow
    ''' decimal and numeric, and only "False" under Nulls makes the column NOT NULL.
    ''' </summary>
    Shared Function ColumnDefinition(ByVal field As ListViewItem) As String
        ' The type matches case-insensitively but keeps the user's spelling. For example, the row
        ' Price, decimal, 10, 2, True gives "[Price] decimal(10, 2) NULL", and "NVARCHAR" with
        ' length 20 gives "NVARCHAR(20)". Types not listed, such as int, get no size.
        Dim fieldType As String = field.SubItems(1).Text
        Select Case fieldType.ToLower()
            Case "char", "varchar", "nchar", "nvarchar", "binary", "varbinary"
                fieldType &= "(" & field.SubItems(2).Text & ")"
            Case "decimal", "numeric"
                fieldType &= "(" & field.SubItems(2).Text & ", " & field.SubItems(3).Text & ")"
        End Select
        ' Field names get the same "]" doubling as the table name, so a]b is written as [a]]b].
        Return String.Format("[{0}] {1} {2}", field.Text.Replace("]", "]]"), fieldType, _
            IIf(field.SubItems(4).Text = "False", "NOT NULL", "NULL"))
    End Function

#End Region


#Region " Retrieve SQL Server Object Properties "

    ''' <summary>
    ''' Looks the server up by name in the SQLDMO Application's SQLServers collection and returns it
    ''' as an Object for the property grid. No Connect call is made here.
    ''' </summary>
    Private Function GetServerObject(ByVal serverName As String)
        ' Creating Sql Server application object
        Dim objSqlApplication As New SQLDMO.Application
        ' Fetching the Sql Server from the delivered server name
        Dim objSqlServer As SQLDMO.SQLServer = objSqlApplication.SQLServers.Item(serverName)

        ' The caller shows the properties of the sqlserver application object
        Return objSqlServer
    End Function
#End Region

#Region " Retrieve SQL Database Object Properties "

    ''' <summary>
    ''' Looks the database up by name on the server named by activeServerName and returns it as an
    ''' Object for the property grid.
    ''' </summary>
    Private Function GetDatabaseObject(ByVal databaseName As String)
        Dim objSqlApplication As New SQLDMO.Application
        ' Fetching the Sql Server from the delivered server name
        Dim objSqlServer As SQLDMO.SQLServer = objSqlApplication.SQLServers.Item(activeServerName)
        ' Fetching the database from SqlServer
        Dim objSqlDatabase As SQLDMO.Database2 = objSqlServer.Databases.Item(databaseName)

        ' The caller shows the properties of the database object
        Return objSqlDatabase
    End Function
#End Region

#Region " Read StoredProcedure script "

    ''' <summary>
    ''' Connects the server found under activeServerName, reads the script Text of the named
    ''' procedure in activeDatabaseName, then disconnects and returns the script as an Object.
    ''' </summary>
    Private Function GetProcedureText(ByVal procedureName As String)
        Dim objSqlApplication As New SQLDMO.Application
        Dim objSqlServer As SQLDMO.SQLServer = objSqlApplication.SQLServers.Item(activeServerName)
        objSqlServer.Connect()
        Dim objSqlDatabase As SQLDMO.Database2 = objSqlServer.Databases.Item(activeDatabaseName)
        Dim procedureText As String
        Dim objStoredProcedure As SQLDMO.StoredProcedure2 = objSqlDatabase.StoredProcedures.Item(procedureName)
        procedureText = objStoredProcedure.Text

        objSqlServer.DisConnect()
        Return procedureText

    End Function
#End Region

#Region " Read Function script "

    ''' <summary>
    ''' Works the same way for a user-defined function: connect, read the function's Text from the
    ''' active database, then disconnect.
    ''' </summary>
    Private Function GetFunctionText(ByVal functionName As String)
        Dim objSqlApplication As New SQLDMO.Application
        Dim objSqlServer As SQLDMO.SQLServer = objSqlApplication.SQLServers.Item(activeServerName)
        objSqlServer.Connect()
        Dim objSqlDatabase As SQLDMO.Database2 = objSqlServer.Databases.Item(activeDatabaseName)
        Dim functionText As String

        Dim objUDF As SQLDMO.UserDefinedFunction = objSqlDatabase.UserDefinedFunctions.Item(functionName)
        functionText = objUDF.Text

        objSqlServer.DisConnect()
        Return functionText

    End Function
#End Region


#Region " Open, Save and Execute "

    Private Sub btnNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNew.Click
        NewFile()
    End Sub

    Private Sub btnOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOpen.Click
        OpenFile()
    End Sub

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        SaveFile()
    End Sub

    Private Sub btnExecute_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExecute.Click
        ' Execute the SQL Command
        activeDataset = CType(ExecuteSql(richCommand.Text), DataSet)

        ' Show the data returned from the SQL command; a statement that returns no result set shows none
        If Not activeDataset Is Nothing AndAlso activeDataset.Tables.Count > 0 Then
            ShowData(activeDataset, "Query results")
        End If
    End Sub

    ''' <summary>
    ''' When the editor differs from the last loaded or saved text, the user is asked whether to
    ''' save. Cancel, or a Yes whose save fails or is cancelled, keeps the current text. Otherwise
    ''' both the editor and the baseline are emptied, so the empty editor counts as unmodified.
    ''' </summary>
    Private Sub NewFile()
        ' Check whether a previous open file is modified
        If newSettings.LastCommand <> richCommand.Text Then
            ' Open file is modified, so ask for saving
            Select Case AskForSaving()
                Case DialogResult.Cancel : richCommand.Focus() : Return
                Case DialogResult.No ' Do nothing
                Case DialogResult.Yes
                    If Not SaveFile() Then
                        ' Saving failed or didn't happen, so stop
                        richCommand.Focus()
                        Return
                    End If
            End Select
        End If

        ' Reset the LastCommand states and text
        newSettings.LastCommand = ""
        richCommand.Text = ""
        richCommand.Focus()
    End Sub

    ''' <summary>
    ''' Uses the same unsaved-changes check as NewFile. The loaded file text becomes both the editor
    ''' content and the new baseline.
    ''' </summary>
    Private Sub OpenFile()
        ' Check whether a previous open file is modified
        If newSettings.LastCommand <> richCommand.Text Then
            ' Open file is modified, so ask for saving
            Select Case AskForSaving()
                Case DialogResult.Cancel : richCommand.Focus() : Return
                Case DialogResult.No ' Do nothing
                Case DialogResult.Yes
                    If Not SaveFile() Then
                        ' Saving failed or didn't happen, so stop
                        richCommand.Focus()
                        Return
                    End If
            End Select
        End If

        Dim contentFile As String

        Dim dlgOpenFile As New OpenFileDialog
        dlgOpenFile.DefaultExt = "sql"
        dlgOpenFile.Filter = "SQL Commands (*.sql)|*.sql|All files (*.*)|*.*"
        dlgOpenFile.ShowDialog()
        ' The dialog's result is not read; because FileName starts empty, an empty name here means
        ' no file was chosen.
        If dlgOpenFile.FileName = "" Then Return

        contentFile = FileToString(dlgOpenFile.FileName)
        newSettings.LastCommand = contentFile
        richCommand.Text = contentFile
        richCommand.Focus()
    End Sub

    ''' <summary>
    ''' Returns True with nothing written when the editor matches the baseline, and False when the
    ''' dialog is cancelled, so NewFile and OpenFile go on only after a True. A successful save
    ''' makes the written text the new baseline.
    ''' </summary>
    Private Function SaveFile() As Boolean
        ' Only save if fileString <> lastCommand
        If newSettings.LastCommand = richCommand.Text Then Return True

        Dim contentString As String
        Dim dlgResult As DialogResult

        Dim dlgSaveFile As New SaveFileDialog
        dlgSaveFile.DefaultExt = "sql"
        dlgSaveFile.FileName = "myCommand1.sql"
        dlgSaveFile.Filter = "SQL Commands (*.sql)|*.sql|All files (*.*)|*.*"
        dlgResult = dlgSaveFile.ShowDialog()
        If dlgResult = DialogResult.Cancel Then Return False
        If dlgSaveFile.FileName Is Nothing Then Return False

        contentString = richCommand.Text
        StringToFile(contentString, dlgSaveFile.FileName)
        newSettings.LastCommand = contentString
        richCommand.Focus()

        Return True
    End Function

    Private Function AskForSaving() As DialogResult
        Dim dlgResult As DialogResult = MessageBox.Show("Do you want to save your command?", _
            "Save", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
        Return dlgResult
    End Function

#End Region


#Region " Execute Button clicks "

    ''' <summary>
    ''' Both Server and Database nodes create a database on activeServerName, Table and Tables nodes
    ''' create a table, and View nodes do nothing. The button's enabled state comes from
    ''' RefreshDataToolbar.
    ''' </summary>
    Private Sub btnDataNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDataNew.Click
        Dim nodeTag As String = CStr(treeServers.SelectedNode.Tag)

        Select Case nodeTag
            Case "Server" : Me.CreateDatabase()
            Case "Database" : Me.CreateDatabase()
            Case "Table", "Tables" : Me.CreateTable()
            Case "View", "Views"
        End Select

    End Sub

    ''' <summary>
    ''' Only StoredProcedure and Function nodes open a script window. The name is the node's text
    ''' and the caption gets a matching prefix.
    ''' </summary>
    Private Sub btnDataEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDataEdit.Click
        Dim nodeTag As String = CStr(treeServers.SelectedNode.Tag)
        Dim nodeText As String = treeServers.SelectedNode.Text

        Select Case nodeTag
            Case "Server"
            Case "Database"
            Case "Table"
            Case "View"
            Case "StoredProcedure" : Me.ShowProcedure(nodeText, "Stored Procedure: " & nodeText)
            Case "Function" : Me.ShowFunction(nodeText, "Function: " & nodeText)

        End Select
    End Sub

    ''' <summary>
    ''' Server and Database nodes show their SQLDMO object looked up through the active names. For
    ''' any other tag the placeholder New Object is passed to ShowProperties, and the caption is the
    ''' node's text.
    ''' </summary>
    Private Sub btnDataProperties_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDataProperties.Click
        Dim nodeTag As String = CStr(treeServers.SelectedNode.Tag)
        Dim nodeText As String = treeServers.SelectedNode.Text
        Dim objectProperties As Object = New Object

        Select Case nodeTag
            Case "Server" : objectProperties = Me.GetServerObject(Me.activeServerName)
            Case "Database" : objectProperties = Me.GetDatabaseObject(Me.activeDatabaseName)
            Case "Table"
            Case "View"
        End Select

        ' Show the returned object properties
        Me.ShowProperties(objectProperties, nodeText)
    End Sub

    Private Sub btnDataBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDataBrowse.Click
        Dim nodeText As String = Me.treeServers.SelectedNode.Text
        ' Fetches at most 100 rows of the table or view named by the node's text, with "]"
        ' doubled. For example, Order Details gives "Select TOP 100 * From [Order Details] ". The
        ' name is resolved in the database of activeConnection.
        Dim sqlCommand As String = String.Format("Select TOP 100 * From [{0}] ", nodeText.Replace("]", "]]"))

        ' Execute the SQL Command
        activeDataset = CType(ExecuteSql(sqlCommand), DataSet)

        ' Show the data returned from the SQL command
        If Not activeDataset Is Nothing Then
            ShowData(activeDataset, nodeText)
        End If
    End Sub

#End Region

#Region " Load and save settings "

    Private Sub LoadSettings()
        ' Read the application.config file
        ' The file is in XML format
        DeserializeObject()
        ' With no config file, oldSettings is Nothing and the editor and window geometry keep
        ' their designer values.
        If oldSettings Is Nothing Then Return

        ' Restore the last command into the richTextBox
        richCommand.Text = oldSettings.LastCommand
        ' The restored text is the baseline, so an unedited command counts as unmodified.
        newSettings.LastCommand = richCommand.Text

        ' Location holds "Top,Left,Width,Height" as written by
        ' SaveSettings, so "100,200,800,600" gives Top 100, Left 200, Width 800, Height 600. Fewer
        ' than four parts, or a value outside the Short range, raises an exception here.
        If oldSettings.WindowState = FormWindowState.Normal Then
            ' Restore the previous location of the window
            Dim locationArray() As String = oldSettings.Location.Split(New Char() {","c})
            Me.Top = CShort(locationArray(0))
            Me.Left = CShort(locationArray(1))
            Me.Width = CShort(locationArray(2))
            Me.Height = CShort(locationArray(3))
        Else
            ' Any saved state other than Normal, including Minimized, is restored as Maximized.
            Me.WindowState = FormWindowState.Maximized
        End If

    End Sub

    ''' <summary>
    ''' Location is recorded only in the Normal state. When the form closes maximized, the saved
    ''' WindowState sends LoadSettings to its Maximized branch, which never reads Location.
    ''' </summary>
    Private Sub SaveSettings()
        If Me.WindowState = FormWindowState.Normal Then
            newSettings.Location = String.Format("{0},{1},{2},{3}", Me.Top, Me.Left, Me.Width, Me.Height)
        End If

        newSettings.LastCommand = richCommand.Text
        newSettings.WindowState = Me.WindowState

        ' Is old and new same, then do nothing
        ' If not, serialize the new settings
        If Not newSettings.Equals(oldSettings) Then
            SerializeObject()
        End If
    End Sub

#End Region

#Region " Saving and Loading Settings "

    ''' <summary>
    ''' Writes newSettings as XML to application.config in the startup folder, replacing any earlier
    ''' file through FileMode.Create. Closing the XmlTextWriter also closes the underlying
    ''' FileStream.
    ''' </summary>
    Private Sub SerializeObject()
        Dim ConfigFile As String = Application.StartupPath & "\application.config"

        Dim xmlSerializer As New XmlSerializer(GetType(Settings))
        Dim fileStream As System.IO.FileStream
        fileStream = New System.IO.FileStream(ConfigFile, IO.FileMode.Create)

        Dim xmlTextWriter As New XmlTextWriter(fileStream, New System.Text.UTF8Encoding)
        xmlSerializer.Serialize(xmlTextWriter, Me.newSettings)

        xmlTextWriter.Flush()
        xmlTextWriter.Close()
    End Sub

    ''' <summary>
    ''' Reads application.config back into oldSettings, or sets oldSettings to Nothing when the file
    ''' does not exist, which LoadSettings checks for.
    ''' </summary>
    Private Sub DeserializeObject()
        Dim ConfigFile As String = Application.StartupPath & "\application.config"

        ' Check whether previous settings exists
        If Not File.Exists(ConfigFile) Then
            Me.oldSettings = Nothing
            Return
        End If

        ' Read settings from file
        Dim xmlSerializer As New XmlSerializer(GetType(Settings))
        Dim fileStream As Stream
        fileStream = New FileStream(ConfigFile, FileMode.Open)

        Dim xmlTextReader As New XmlTextReader(fileStream)
        ' With no XmlResolver, the reader does not fetch any external DTD or entity that the file
        ' refers to.
        xmlTextReader.XmlResolver = Nothing
        Me.oldSettings = CType(xmlSerializer.Deserialize(xmlTextReader), Settings)

        fileStream.Flush()
        fileStream.Close()
        xmlTextReader.Close()
    End Sub

#End Region

#Region " File to String | String to File functions "

    ''' <summary>
    ''' Any existing file is deleted first because FileMode.CreateNew throws when the file already
    ''' exists. The StreamWriter writes UTF-8, and the content replaces the whole file.
    ''' </summary>
    Shared Sub StringToFile(ByVal content As String, ByVal fileName As String)
        ' if file allready exists
        If File.Exists(fileName) Then File.Delete(fileName)

        ' Open a file for writing
        Dim fileStream As FileStream = New FileStream(fileName, FileMode.CreateNew, FileAccess.ReadWrite)
        Dim streamWriter As New StreamWriter(fileStream)

        streamWriter.Write(content)
        streamWriter.Flush()
        streamWriter.Close()
        fileStream.Close()
    End Sub

    Shared Function FileToString(ByVal fileName As String) As String
        ' Open a file for reading the content
        Dim textReader As StreamReader = File.OpenText(fileName)
        ' The result is assigned to the function's own name, which acts as its local variable.
        ' File.OpenText reads the file as UTF-8.
        FileToString = textReader.ReadToEnd

        textReader.Close()
        Return FileToString
    End Function

#End Region

#Region " MainForm related "
    ' MainForm variables
    Private activeServerName As String
    ''' <summary>
    ''' activeServerName is set by SetActiveServer, activeDatabaseName by SetActiveDatabase, and
    ''' activeConnection and connectionString by SetActiveConnection. ExecuteSql refuses to run
    ''' while activeConnection or connectionString is Nothing.
    ''' </summary>
    Private activeDatabaseName As String
    ''' <summary>
    ''' Holds the last DataSet returned to the Execute or Browse button.
    ''' </summary>
    Private activeDataset As DataSet
    Private activeObject As TreeNode
    Private activeConnection As SqlClient.SqlConnection
    Private connectionString As String
#End Region

#Region " Images related Constants "

    ''' <summary>
    ''' These are image indexes passed to the TreeNode constructors, so they must match the order of
    ''' images in the tree's image list. The ServerConnected and ServerDisconnected images are used
    ''' for both server and database nodes.
    ''' </summary>
    Private Const ICON_DatabaseDiagrams As Integer = 0
    Private Const ICON_DataFunctions As Integer = 1
    Private Const ICON_DataViews As Integer = 2
    Private Const ICON_DataTables As Integer = 3
    Private Const ICON_DiagramObject As Integer = 4
    Private Const ICON_FieldObject As Integer = 5
    Private Const ICON_ProcedureObject As Integer = 6
    Private Const ICON_Server As Integer = 7
    Private Const ICON_ServerConnected As Integer = 8
    Private Const ICON_ServerDisconnected As Integer = 9
    Private Const ICON_StoredProcedures As Integer = 10
    Private Const ICON_TableObject As Integer = 11
    Private Const ICON_ViewObject As Integer = 12

#End Region

End Class
