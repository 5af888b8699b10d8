Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso Not (components Is Nothing) Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    ' Components
    Friend WithEvents treeServers As System.Windows.Forms.TreeView
    Friend WithEvents dataImages As System.Windows.Forms.ImageList
    Friend WithEvents StatusBar As System.Windows.Forms.StatusBar
    Friend WithEvents BarPanel1 As System.Windows.Forms.StatusBarPanel
    Friend WithEvents BarPanel2 As System.Windows.Forms.StatusBarPanel
    Friend WithEvents BarPanel3 As System.Windows.Forms.StatusBarPanel
    Friend WithEvents DataPanel As System.Windows.Forms.Panel
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem3 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem4 As System.Windows.Forms.MenuItem
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents CommandPanel As System.Windows.Forms.Panel
    Friend WithEvents Splitter2 As System.Windows.Forms.Splitter
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents richCommand As System.Windows.Forms.RichTextBox
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents sqlImages As System.Windows.Forms.ImageList
    Friend WithEvents btnNew As System.Windows.Forms.Button
    Friend WithEvents btnOpen As System.Windows.Forms.Button
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents btnExecute As System.Windows.Forms.Button
    Friend WithEvents btnDataProperties As System.Windows.Forms.Button
    Friend WithEvents btnDataEdit As System.Windows.Forms.Button
    Friend WithEvents btnDataNew As System.Windows.Forms.Button
    Friend WithEvents btnDataBrowse As System.Windows.Forms.Button
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents ToolTips As System.Windows.Forms.ToolTip

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim serversNode As New System.Windows.Forms.TreeNode("SQL Servers", ICON_Server, ICON_Server)
        Me.treeServers = New System.Windows.Forms.TreeView
        Me.dataImages = New System.Windows.Forms.ImageList(Me.components)
        Me.StatusBar = New System.Windows.Forms.StatusBar
        Me.BarPanel1 = New System.Windows.Forms.StatusBarPanel
        Me.BarPanel2 = New System.Windows.Forms.StatusBarPanel
        Me.BarPanel3 = New System.Windows.Forms.StatusBarPanel
        Me.DataPanel = New System.Windows.Forms.Panel
        Me.btnDataNew = New System.Windows.Forms.Button
        Me.btnDataEdit = New System.Windows.Forms.Button
        Me.btnDataProperties = New System.Windows.Forms.Button
        Me.btnDataBrowse = New System.Windows.Forms.Button
        Me.Splitter1 = New System.Windows.Forms.Splitter
        Me.CommandPanel = New System.Windows.Forms.Panel
        Me.richCommand = New System.Windows.Forms.RichTextBox
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.btnNew = New System.Windows.Forms.Button
        Me.btnOpen = New System.Windows.Forms.Button
        Me.btnSave = New System.Windows.Forms.Button
        Me.btnExecute = New System.Windows.Forms.Button
        Me.Splitter2 = New System.Windows.Forms.Splitter
        Me.ToolTips = New System.Windows.Forms.ToolTip(Me.components)
        CType(Me.BarPanel1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BarPanel2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BarPanel3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.DataPanel.SuspendLayout()
        Me.CommandPanel.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'dataImages: one blank placeholder for each ICON_ constant (the art is missing)
        '
        Me.dataImages.ImageSize = New System.Drawing.Size(16, 16)
        For index As Integer = 0 To 12
            Me.dataImages.Images.Add(New System.Drawing.Bitmap(16, 16))
        Next
        '
        'treeServers
        '
        serversNode.Tag = "Servers"
        Me.treeServers.Dock = System.Windows.Forms.DockStyle.Left
        Me.treeServers.HideSelection = False
        Me.treeServers.ImageList = Me.dataImages
        Me.treeServers.Name = "treeServers"
        Me.treeServers.Nodes.AddRange(New System.Windows.Forms.TreeNode() {serversNode})
        Me.treeServers.Size = New System.Drawing.Size(232, 371)
        Me.treeServers.TabIndex = 0
        '
        'Splitter1
        '
        Me.Splitter1.Location = New System.Drawing.Point(232, 160)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(3, 371)
        Me.Splitter1.TabIndex = 1
        Me.Splitter1.TabStop = False
        '
        'StatusBar
        '
        Me.StatusBar.Name = "StatusBar"
        Me.StatusBar.Panels.AddRange(New System.Windows.Forms.StatusBarPanel() {Me.BarPanel1, Me.BarPanel2, Me.BarPanel3})
        Me.StatusBar.ShowPanels = True
        Me.StatusBar.Size = New System.Drawing.Size(792, 22)
        Me.StatusBar.TabIndex = 2
        '
        'BarPanel1
        '
        Me.BarPanel1.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Spring
        Me.BarPanel1.Width = 576
        '
        'DataPanel
        '
        Me.DataPanel.Controls.AddRange(New System.Windows.Forms.Control() {Me.btnDataBrowse, Me.btnDataProperties, Me.btnDataEdit, Me.btnDataNew})
        Me.DataPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.DataPanel.Location = New System.Drawing.Point(0, 131)
        Me.DataPanel.Name = "DataPanel"
        Me.DataPanel.Size = New System.Drawing.Size(792, 29)
        Me.DataPanel.TabIndex = 3
        '
        'btnDataNew
        '
        Me.btnDataNew.Enabled = False
        Me.btnDataNew.Location = New System.Drawing.Point(3, 3)
        Me.btnDataNew.Name = "btnDataNew"
        Me.btnDataNew.TabIndex = 0
        Me.btnDataNew.Text = "New"
        Me.ToolTips.SetToolTip(Me.btnDataNew, "New")
        '
        'btnDataEdit
        '
        Me.btnDataEdit.Enabled = False
        Me.btnDataEdit.Location = New System.Drawing.Point(81, 3)
        Me.btnDataEdit.Name = "btnDataEdit"
        Me.btnDataEdit.TabIndex = 1
        Me.btnDataEdit.Text = "Edit"
        Me.ToolTips.SetToolTip(Me.btnDataEdit, "Show text")
        '
        'btnDataProperties
        '
        Me.btnDataProperties.Enabled = False
        Me.btnDataProperties.Location = New System.Drawing.Point(159, 3)
        Me.btnDataProperties.Name = "btnDataProperties"
        Me.btnDataProperties.TabIndex = 2
        Me.btnDataProperties.Text = "Properties"
        Me.ToolTips.SetToolTip(Me.btnDataProperties, "Properties")
        '
        'btnDataBrowse
        '
        Me.btnDataBrowse.Enabled = False
        Me.btnDataBrowse.Location = New System.Drawing.Point(237, 3)
        Me.btnDataBrowse.Name = "btnDataBrowse"
        Me.btnDataBrowse.TabIndex = 3
        Me.btnDataBrowse.Text = "Browse"
        Me.ToolTips.SetToolTip(Me.btnDataBrowse, "Browse data")
        '
        'CommandPanel
        '
        Me.CommandPanel.Controls.AddRange(New System.Windows.Forms.Control() {Me.richCommand, Me.Panel1})
        Me.CommandPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.CommandPanel.Name = "CommandPanel"
        Me.CommandPanel.Size = New System.Drawing.Size(792, 128)
        Me.CommandPanel.TabIndex = 4
        '
        'richCommand
        '
        Me.richCommand.Dock = System.Windows.Forms.DockStyle.Fill
        Me.richCommand.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.richCommand.Location = New System.Drawing.Point(80, 0)
        Me.richCommand.Name = "richCommand"
        Me.richCommand.Size = New System.Drawing.Size(712, 128)
        Me.richCommand.TabIndex = 1
        Me.richCommand.Text = ""
        '
        'Panel1
        '
        Me.Panel1.Controls.AddRange(New System.Windows.Forms.Control() {Me.btnExecute, Me.btnSave, Me.btnOpen, Me.btnNew})
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(80, 128)
        Me.Panel1.TabIndex = 0
        '
        'btnNew
        '
        Me.btnNew.Location = New System.Drawing.Point(3, 3)
        Me.btnNew.Name = "btnNew"
        Me.btnNew.TabIndex = 0
        Me.btnNew.Text = "New"
        Me.ToolTips.SetToolTip(Me.btnNew, "New command")
        '
        'btnOpen
        '
        Me.btnOpen.Location = New System.Drawing.Point(3, 34)
        Me.btnOpen.Name = "btnOpen"
        Me.btnOpen.TabIndex = 1
        Me.btnOpen.Text = "Open"
        Me.ToolTips.SetToolTip(Me.btnOpen, "Open command file")
        '
        'btnSave
        '
        Me.btnSave.Location = New System.Drawing.Point(3, 65)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.TabIndex = 2
        Me.btnSave.Text = "Save"
        Me.ToolTips.SetToolTip(Me.btnSave, "Save command file")
        '
        'btnExecute
        '
        Me.btnExecute.Location = New System.Drawing.Point(3, 96)
        Me.btnExecute.Name = "btnExecute"
        Me.btnExecute.TabIndex = 3
        Me.btnExecute.Text = "Execute"
        Me.ToolTips.SetToolTip(Me.btnExecute, "Execute SQL command")
        '
        'Splitter2
        '
        Me.Splitter2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Splitter2.Location = New System.Drawing.Point(0, 128)
        Me.Splitter2.Name = "Splitter2"
        Me.Splitter2.Size = New System.Drawing.Size(792, 3)
        Me.Splitter2.TabIndex = 5
        Me.Splitter2.TabStop = False
        '
        'MainForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(792, 553)
        Me.IsMdiContainer = True
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.Splitter1, Me.treeServers, Me.DataPanel, Me.Splitter2, Me.CommandPanel, Me.StatusBar})
        Me.Name = "MainForm"
        Me.Text = "MSDE Manager"
        CType(Me.BarPanel1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BarPanel2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BarPanel3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.DataPanel.ResumeLayout(False)
        Me.CommandPanel.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
