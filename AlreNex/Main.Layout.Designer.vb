<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Main
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Main))
        Me.MenuStrip = New System.Windows.Forms.MenuStrip()
        Me.FileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.NewToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFileNewGroup = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFileNewUser = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator10 = New System.Windows.Forms.ToolStripSeparator()
        Me.ExitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ViewToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolBarToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.StatusBarToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FoldersToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ServicesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LinkServerToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.GroupsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.UsersToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PluginsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CentralLogToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator8 = New System.Windows.Forms.ToolStripSeparator()
        Me.UserImportExportToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator11 = New System.Windows.Forms.ToolStripSeparator()
        Me.ClearPasswordToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HelpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContentsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AboutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.tStrip = New System.Windows.Forms.ToolStrip()
        Me.FoldersToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsbRefresh = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripLSProStatus = New System.Windows.Forms.ToolStripLabel()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsbRun = New System.Windows.Forms.ToolStripButton()
        Me.tsbStop = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripCSStatus = New System.Windows.Forms.ToolStripLabel()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripLSStatus = New System.Windows.Forms.ToolStripLabel()
        Me.StatusStrip = New System.Windows.Forms.StatusStrip()
        Me.ToolStripStatusLabel = New System.Windows.Forms.ToolStripStatusLabel()
        Me.SplitContainer = New System.Windows.Forms.SplitContainer()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.btnServices = New System.Windows.Forms.PictureBox()
        Me.lblBtnServices = New System.Windows.Forms.Label()
        Me.btnLinkServer = New System.Windows.Forms.PictureBox()
        Me.lblBtnLinkServer = New System.Windows.Forms.Label()
        Me.btnGroups = New System.Windows.Forms.PictureBox()
        Me.lblBtnGroups = New System.Windows.Forms.Label()
        Me.btnUsers = New System.Windows.Forms.PictureBox()
        Me.lblBtnUsers = New System.Windows.Forms.Label()
        Me.btnPlugin = New System.Windows.Forms.PictureBox()
        Me.lblBtnPlugin = New System.Windows.Forms.Label()
        Me.lblCLSNewUserCount = New System.Windows.Forms.Label()
        Me.btnClusterLinkServer = New System.Windows.Forms.PictureBox()
        Me.lblBtnClusterLinkServer = New System.Windows.Forms.Label()
        Me.lstView = New System.Windows.Forms.ListView()
        Me.ListViewSmallImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.pnlLS = New System.Windows.Forms.Panel()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtCompanyName = New System.Windows.Forms.TextBox()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.txtLSRegID = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtOMRegID = New System.Windows.Forms.TextBox()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.chkLog = New System.Windows.Forms.CheckBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.txtLogPath = New System.Windows.Forms.TextBox()
        Me.btnLogBrowse = New System.Windows.Forms.Button()
        Me.chkEncryption = New System.Windows.Forms.CheckBox()
        Me.gbEncrypt = New System.Windows.Forms.GroupBox()
        Me.optSystemKey = New System.Windows.Forms.RadioButton()
        Me.optCustomKey = New System.Windows.Forms.RadioButton()
        Me.txtCustomKey = New System.Windows.Forms.TextBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.chkCSConnect = New System.Windows.Forms.CheckBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.txtChatServer = New System.Windows.Forms.TextBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.txtAccessKey = New System.Windows.Forms.TextBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.LinkLabel1 = New System.Windows.Forms.LinkLabel()
        Me.chkProxy = New System.Windows.Forms.CheckBox()
        Me.gbProxy = New System.Windows.Forms.GroupBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.txtProxyServer = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtProxyPort = New System.Windows.Forms.TextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.txtProxyUser = New System.Windows.Forms.TextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.txtProxyPassword = New System.Windows.Forms.TextBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.chkADAuthentication = New System.Windows.Forms.CheckBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txtLDAPHostName = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.lblDatabase = New System.Windows.Forms.Label()
        Me.lnkSwitchDatabase = New System.Windows.Forms.LinkLabel()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.btnClientSettings = New System.Windows.Forms.Button()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.btnLSSave = New System.Windows.Forms.Button()
        Me.btnLSReset = New System.Windows.Forms.Button()
        Me.pnlPlugin = New System.Windows.Forms.Panel()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.lstvPlugin = New System.Windows.Forms.ListView()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.txtPluginPath = New System.Windows.Forms.TextBox()
        Me.btnPluginBrowse = New System.Windows.Forms.Button()
        Me.btnInstallPlugin = New System.Windows.Forms.Button()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txtPluginPortNo = New System.Windows.Forms.TextBox()
        Me.btnSavePluginSettings = New System.Windows.Forms.Button()
        Me.pnlCentralLog = New System.Windows.Forms.Panel()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.cboCLUser = New System.Windows.Forms.ComboBox()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.dtpCLFrom = New System.Windows.Forms.DateTimePicker()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.dtpCLTo = New System.Windows.Forms.DateTimePicker()
        Me.btnCLGo = New System.Windows.Forms.Button()
        Me.lblCLFailure = New System.Windows.Forms.Label()
        Me.lblCLLoading = New System.Windows.Forms.Label()
        Me.dgvCentralLog = New System.Windows.Forms.DataGridView()
        Me.colTime = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colFrom = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colTo = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colMessage = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.pnlClusterLinkserver = New System.Windows.Forms.Panel()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.txtIdentificationName = New System.Windows.Forms.TextBox()
        Me.btnSaveIdentification = New System.Windows.Forms.Button()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.picAddClusterLinkserver = New System.Windows.Forms.PictureBox()
        Me.lstvClusterLinkserver = New System.Windows.Forms.ListView()
        Me.cmsServices = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuServiceStart = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuServiceStop = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuServiceProperties = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmsLS = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuLSNew = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuLsEdit = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuLsDelete = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmsGroup = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuGroupNew = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuGroupEdit = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator9 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuGroupDelete = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmsUser = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuUserNew = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuUserEdit = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuUserDelete = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmsPlugin = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuPluginOpen = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPluginDelete = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmsClusterLinkserver = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuClusterLinkserverNew = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuClusterLinkserverEdit = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator12 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuClusterLinkserverDelete = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator13 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuClusterLinkserverRefresh = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.MenuStrip.SuspendLayout()
        Me.tStrip.SuspendLayout()
        Me.StatusStrip.SuspendLayout()
        CType(Me.SplitContainer, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer.Panel1.SuspendLayout()
        Me.SplitContainer.Panel2.SuspendLayout()
        Me.SplitContainer.SuspendLayout()
        Me.Panel1.SuspendLayout()
        CType(Me.btnServices, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnLinkServer, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnGroups, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnUsers, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnPlugin, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnClusterLinkServer, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlLS.SuspendLayout()
        Me.gbEncrypt.SuspendLayout()
        Me.gbProxy.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.pnlPlugin.SuspendLayout()
        Me.pnlCentralLog.SuspendLayout()
        CType(Me.dgvCentralLog, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlClusterLinkserver.SuspendLayout()
        CType(Me.picAddClusterLinkserver, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.cmsServices.SuspendLayout()
        Me.cmsLS.SuspendLayout()
        Me.cmsGroup.SuspendLayout()
        Me.cmsUser.SuspendLayout()
        Me.cmsPlugin.SuspendLayout()
        Me.cmsClusterLinkserver.SuspendLayout()
        Me.SuspendLayout()
        '
        'MenuStrip
        '
        Me.MenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem, Me.ViewToolStripMenuItem, Me.ToolsToolStripMenuItem, Me.HelpToolStripMenuItem})
        Me.MenuStrip.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip.Name = "MenuStrip"
        Me.MenuStrip.Size = New System.Drawing.Size(900, 24)
        '
        'FileToolStripMenuItem
        '
        Me.FileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NewToolStripMenuItem, Me.ToolStripSeparator10, Me.ExitToolStripMenuItem})
        Me.FileToolStripMenuItem.Name = "FileToolStripMenuItem"
        Me.FileToolStripMenuItem.Text = "&File"
        '
        'NewToolStripMenuItem
        '
        Me.NewToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFileNewGroup, Me.mnuFileNewUser})
        Me.NewToolStripMenuItem.Name = "NewToolStripMenuItem"
        Me.NewToolStripMenuItem.Text = "&New"
        '
        'mnuFileNewGroup
        '
        Me.mnuFileNewGroup.Name = "mnuFileNewGroup"
        Me.mnuFileNewGroup.Text = "&Group"
        '
        'mnuFileNewUser
        '
        Me.mnuFileNewUser.Name = "mnuFileNewUser"
        Me.mnuFileNewUser.Text = "&User"
        '
        'ToolStripSeparator10
        '
        Me.ToolStripSeparator10.Name = "ToolStripSeparator10"
        '
        'ExitToolStripMenuItem
        '
        Me.ExitToolStripMenuItem.Name = "ExitToolStripMenuItem"
        Me.ExitToolStripMenuItem.Text = "E&xit"
        AddHandler Me.ExitToolStripMenuItem.Click, AddressOf Me.ExitToolStripMenuItem_Click
        '
        'ViewToolStripMenuItem
        '
        Me.ViewToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolBarToolStripMenuItem, Me.StatusBarToolStripMenuItem, Me.FoldersToolStripMenuItem})
        Me.ViewToolStripMenuItem.Name = "ViewToolStripMenuItem"
        Me.ViewToolStripMenuItem.Text = "&View"
        '
        'ToolBarToolStripMenuItem
        '
        Me.ToolBarToolStripMenuItem.Checked = True
        Me.ToolBarToolStripMenuItem.Name = "ToolBarToolStripMenuItem"
        Me.ToolBarToolStripMenuItem.Text = "&Tool Bar"
        AddHandler Me.ToolBarToolStripMenuItem.Click, AddressOf Me.ToolBarToolStripMenuItem_Click
        '
        'StatusBarToolStripMenuItem
        '
        Me.StatusBarToolStripMenuItem.Checked = True
        Me.StatusBarToolStripMenuItem.Name = "StatusBarToolStripMenuItem"
        Me.StatusBarToolStripMenuItem.Text = "&Status Bar"
        AddHandler Me.StatusBarToolStripMenuItem.Click, AddressOf Me.StatusBarToolStripMenuItem_Click
        '
        'FoldersToolStripMenuItem
        '
        Me.FoldersToolStripMenuItem.Checked = True
        Me.FoldersToolStripMenuItem.Name = "FoldersToolStripMenuItem"
        Me.FoldersToolStripMenuItem.Text = "&Folders"
        AddHandler Me.FoldersToolStripMenuItem.Click, AddressOf Me.FoldersToolStripMenuItem_Click
        '
        'ToolsToolStripMenuItem
        '
        Me.ToolsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ServicesToolStripMenuItem, Me.LinkServerToolStripMenuItem, Me.GroupsToolStripMenuItem, Me.UsersToolStripMenuItem, Me.PluginsToolStripMenuItem, Me.CentralLogToolStripMenuItem, Me.ToolStripSeparator8, Me.UserImportExportToolStripMenuItem, Me.ToolStripSeparator11, Me.ClearPasswordToolStripMenuItem})
        Me.ToolsToolStripMenuItem.Name = "ToolsToolStripMenuItem"
        Me.ToolsToolStripMenuItem.Text = "&Tools"
        '
        'ServicesToolStripMenuItem
        '
        Me.ServicesToolStripMenuItem.Name = "ServicesToolStripMenuItem"
        Me.ServicesToolStripMenuItem.Text = "&Services"
        '
        'LinkServerToolStripMenuItem
        '
        Me.LinkServerToolStripMenuItem.Name = "LinkServerToolStripMenuItem"
        Me.LinkServerToolStripMenuItem.Text = "&VeldaLor Server"
        '
        'GroupsToolStripMenuItem
        '
        Me.GroupsToolStripMenuItem.Name = "GroupsToolStripMenuItem"
        Me.GroupsToolStripMenuItem.Text = "&Groups"
        '
        'UsersToolStripMenuItem
        '
        Me.UsersToolStripMenuItem.Name = "UsersToolStripMenuItem"
        Me.UsersToolStripMenuItem.Text = "&Users"
        '
        'PluginsToolStripMenuItem
        '
        Me.PluginsToolStripMenuItem.Name = "PluginsToolStripMenuItem"
        Me.PluginsToolStripMenuItem.Text = "&Plugins"
        '
        'CentralLogToolStripMenuItem
        '
        Me.CentralLogToolStripMenuItem.Name = "CentralLogToolStripMenuItem"
        Me.CentralLogToolStripMenuItem.Text = "&Central Log"
        '
        'ToolStripSeparator8
        '
        Me.ToolStripSeparator8.Name = "ToolStripSeparator8"
        '
        'UserImportExportToolStripMenuItem
        '
        Me.UserImportExportToolStripMenuItem.Name = "UserImportExportToolStripMenuItem"
        Me.UserImportExportToolStripMenuItem.Text = "User &Import/Export..."
        '
        'ToolStripSeparator11
        '
        Me.ToolStripSeparator11.Name = "ToolStripSeparator11"
        '
        'ClearPasswordToolStripMenuItem
        '
        Me.ClearPasswordToolStripMenuItem.Name = "ClearPasswordToolStripMenuItem"
        Me.ClearPasswordToolStripMenuItem.Text = "Clear Saved Pass&word"
        '
        'HelpToolStripMenuItem
        '
        Me.HelpToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ContentsToolStripMenuItem, Me.AboutToolStripMenuItem})
        Me.HelpToolStripMenuItem.Name = "HelpToolStripMenuItem"
        Me.HelpToolStripMenuItem.Text = "&Help"
        '
        'ContentsToolStripMenuItem
        '
        Me.ContentsToolStripMenuItem.Name = "ContentsToolStripMenuItem"
        Me.ContentsToolStripMenuItem.Text = "&Contents"
        AddHandler Me.ContentsToolStripMenuItem.Click, AddressOf Me.ContentsToolStripMenuItem_Click
        '
        'AboutToolStripMenuItem
        '
        Me.AboutToolStripMenuItem.Name = "AboutToolStripMenuItem"
        Me.AboutToolStripMenuItem.Text = "&About..."
        AddHandler Me.AboutToolStripMenuItem.Click, AddressOf Me.AboutToolStripMenuItem_Click
        '
        'tStrip
        '
        Me.tStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FoldersToolStripButton, Me.ToolStripSeparator2, Me.tsbRefresh, Me.ToolStripSeparator1, Me.ToolStripLSProStatus, Me.ToolStripSeparator3, Me.tsbRun, Me.tsbStop, Me.ToolStripCSStatus, Me.ToolStripSeparator5, Me.ToolStripLSStatus})
        Me.tStrip.Location = New System.Drawing.Point(0, 24)
        Me.tStrip.Name = "tStrip"
        Me.tStrip.Size = New System.Drawing.Size(900, 25)
        '
        'FoldersToolStripButton
        '
        Me.FoldersToolStripButton.Checked = True
        Me.FoldersToolStripButton.Name = "FoldersToolStripButton"
        Me.FoldersToolStripButton.Text = "Folders"
        AddHandler Me.FoldersToolStripButton.Click, AddressOf Me.FoldersToolStripButton_Click
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        '
        'tsbRefresh
        '
        Me.tsbRefresh.Name = "tsbRefresh"
        Me.tsbRefresh.Text = "Refresh"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        '
        'ToolStripLSProStatus
        '
        Me.ToolStripLSProStatus.Name = "ToolStripLSProStatus"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        '
        'tsbRun
        '
        Me.tsbRun.Name = "tsbRun"
        Me.tsbRun.Text = "Start"
        '
        'tsbStop
        '
        Me.tsbStop.Name = "tsbStop"
        Me.tsbStop.Text = "Stop"
        '
        'ToolStripCSStatus
        '
        Me.ToolStripCSStatus.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ToolStripCSStatus.Name = "ToolStripCSStatus"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        '
        'ToolStripLSStatus
        '
        Me.ToolStripLSStatus.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ToolStripLSStatus.Name = "ToolStripLSStatus"
        '
        'StatusStrip
        '
        Me.StatusStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabel})
        Me.StatusStrip.Location = New System.Drawing.Point(0, 618)
        Me.StatusStrip.Name = "StatusStrip"
        Me.StatusStrip.Size = New System.Drawing.Size(900, 22)
        '
        'ToolStripStatusLabel
        '
        Me.ToolStripStatusLabel.Name = "ToolStripStatusLabel"
        '
        'SplitContainer
        '
        Me.SplitContainer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitContainer.Location = New System.Drawing.Point(0, 49)
        Me.SplitContainer.Name = "SplitContainer"
        '
        'SplitContainer.Panel1
        '
        Me.SplitContainer.Panel1.Controls.Add(Me.Panel1)
        '
        'SplitContainer.Panel2
        '
        Me.SplitContainer.Panel2.Controls.Add(Me.lstView)
        Me.SplitContainer.Panel2.Controls.Add(Me.pnlLS)
        Me.SplitContainer.Panel2.Controls.Add(Me.pnlPlugin)
        Me.SplitContainer.Panel2.Controls.Add(Me.pnlCentralLog)
        Me.SplitContainer.Panel2.Controls.Add(Me.pnlClusterLinkserver)
        Me.SplitContainer.Size = New System.Drawing.Size(900, 569)
        Me.SplitContainer.SplitterDistance = 150
        '
        'Panel1
        '
        Me.Panel1.AutoScroll = True
        Me.Panel1.BackColor = System.Drawing.SystemColors.Window
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel1.Controls.Add(Me.btnServices)
        Me.Panel1.Controls.Add(Me.lblBtnServices)
        Me.Panel1.Controls.Add(Me.btnLinkServer)
        Me.Panel1.Controls.Add(Me.lblBtnLinkServer)
        Me.Panel1.Controls.Add(Me.btnGroups)
        Me.Panel1.Controls.Add(Me.lblBtnGroups)
        Me.Panel1.Controls.Add(Me.btnUsers)
        Me.Panel1.Controls.Add(Me.lblBtnUsers)
        Me.Panel1.Controls.Add(Me.btnPlugin)
        Me.Panel1.Controls.Add(Me.lblBtnPlugin)
        Me.Panel1.Controls.Add(Me.lblCLSNewUserCount)
        Me.Panel1.Controls.Add(Me.btnClusterLinkServer)
        Me.Panel1.Controls.Add(Me.lblBtnClusterLinkServer)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(150, 569)
        '
        'btnServices
        '
        Me.btnServices.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnServices.Image = CType(resources.GetObject("btnServices.Image"), System.Drawing.Image)
        Me.btnServices.Location = New System.Drawing.Point(49, 14)
        Me.btnServices.Name = "btnServices"
        Me.btnServices.Size = New System.Drawing.Size(32, 32)
        Me.btnServices.TabStop = False
        '
        'lblBtnServices
        '
        Me.lblBtnServices.Location = New System.Drawing.Point(6, 49)
        Me.lblBtnServices.Name = "lblBtnServices"
        Me.lblBtnServices.Size = New System.Drawing.Size(118, 17)
        Me.lblBtnServices.Text = "Services"
        Me.lblBtnServices.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnLinkServer
        '
        Me.btnLinkServer.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnLinkServer.Image = CType(resources.GetObject("btnLinkServer.Image"), System.Drawing.Image)
        Me.btnLinkServer.Location = New System.Drawing.Point(49, 86)
        Me.btnLinkServer.Name = "btnLinkServer"
        Me.btnLinkServer.Size = New System.Drawing.Size(32, 32)
        Me.btnLinkServer.TabStop = False
        '
        'lblBtnLinkServer
        '
        Me.lblBtnLinkServer.Location = New System.Drawing.Point(6, 121)
        Me.lblBtnLinkServer.Name = "lblBtnLinkServer"
        Me.lblBtnLinkServer.Size = New System.Drawing.Size(118, 17)
        Me.lblBtnLinkServer.Text = "VeldaLor Server"
        Me.lblBtnLinkServer.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnGroups
        '
        Me.btnGroups.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnGroups.Image = CType(resources.GetObject("btnGroups.Image"), System.Drawing.Image)
        Me.btnGroups.Location = New System.Drawing.Point(49, 158)
        Me.btnGroups.Name = "btnGroups"
        Me.btnGroups.Size = New System.Drawing.Size(32, 32)
        Me.btnGroups.TabStop = False
        '
        'lblBtnGroups
        '
        Me.lblBtnGroups.Location = New System.Drawing.Point(6, 193)
        Me.lblBtnGroups.Name = "lblBtnGroups"
        Me.lblBtnGroups.Size = New System.Drawing.Size(118, 17)
        Me.lblBtnGroups.Text = "Groups"
        Me.lblBtnGroups.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnUsers
        '
        Me.btnUsers.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnUsers.Image = CType(resources.GetObject("btnUsers.Image"), System.Drawing.Image)
        Me.btnUsers.Location = New System.Drawing.Point(49, 230)
        Me.btnUsers.Name = "btnUsers"
        Me.btnUsers.Size = New System.Drawing.Size(32, 32)
        Me.btnUsers.TabStop = False
        '
        'lblBtnUsers
        '
        Me.lblBtnUsers.Location = New System.Drawing.Point(6, 265)
        Me.lblBtnUsers.Name = "lblBtnUsers"
        Me.lblBtnUsers.Size = New System.Drawing.Size(118, 17)
        Me.lblBtnUsers.Text = "Users"
        Me.lblBtnUsers.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnPlugin
        '
        Me.btnPlugin.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnPlugin.Image = CType(resources.GetObject("btnPlugin.Image"), System.Drawing.Image)
        Me.btnPlugin.Location = New System.Drawing.Point(49, 302)
        Me.btnPlugin.Name = "btnPlugin"
        Me.btnPlugin.Size = New System.Drawing.Size(32, 32)
        Me.btnPlugin.TabStop = False
        '
        'lblBtnPlugin
        '
        Me.lblBtnPlugin.Location = New System.Drawing.Point(6, 337)
        Me.lblBtnPlugin.Name = "lblBtnPlugin"
        Me.lblBtnPlugin.Size = New System.Drawing.Size(118, 17)
        Me.lblBtnPlugin.Text = "Plugins"
        Me.lblBtnPlugin.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblCLSNewUserCount
        '
        Me.lblCLSNewUserCount.AutoSize = True
        Me.lblCLSNewUserCount.BackColor = System.Drawing.Color.Red
        Me.lblCLSNewUserCount.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCLSNewUserCount.ForeColor = System.Drawing.Color.White
        Me.lblCLSNewUserCount.Location = New System.Drawing.Point(75, 368)
        Me.lblCLSNewUserCount.Name = "lblCLSNewUserCount"
        Me.lblCLSNewUserCount.Text = "0"
        Me.lblCLSNewUserCount.Visible = False
        '
        'btnClusterLinkServer
        '
        Me.btnClusterLinkServer.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnClusterLinkServer.Image = CType(resources.GetObject("btnClusterLinkServer.Image"), System.Drawing.Image)
        Me.btnClusterLinkServer.Location = New System.Drawing.Point(49, 374)
        Me.btnClusterLinkServer.Name = "btnClusterLinkServer"
        Me.btnClusterLinkServer.Size = New System.Drawing.Size(32, 32)
        Me.btnClusterLinkServer.TabStop = False
        '
        'lblBtnClusterLinkServer
        '
        Me.lblBtnClusterLinkServer.Location = New System.Drawing.Point(6, 409)
        Me.lblBtnClusterLinkServer.Name = "lblBtnClusterLinkServer"
        Me.lblBtnClusterLinkServer.Size = New System.Drawing.Size(118, 30)
        Me.lblBtnClusterLinkServer.Text = "Cluster VeldaLor Server"
        Me.lblBtnClusterLinkServer.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lstView
        '
        Me.lstView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstView.FullRowSelect = True
        Me.lstView.HideSelection = False
        Me.lstView.Location = New System.Drawing.Point(0, 0)
        Me.lstView.Name = "lstView"
        Me.lstView.Size = New System.Drawing.Size(746, 569)
        Me.lstView.SmallImageList = Me.ListViewSmallImageList
        Me.lstView.View = System.Windows.Forms.View.Details
        AddHandler Me.lstView.ColumnClick, AddressOf Me.lstView_ColumnClick
        AddHandler Me.lstView.DoubleClick, AddressOf Me.lstView_DoubleClick
        AddHandler Me.lstView.ItemSelectionChanged, AddressOf Me.lstView_ItemSelectionChanged
        '
        'ListViewSmallImageList
        '
        Me.ListViewSmallImageList.ImageStream = CType(resources.GetObject("ListViewSmallImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ListViewSmallImageList.TransparentColor = System.Drawing.Color.Transparent
        Me.ListViewSmallImageList.Images.SetKeyName(0, "SERVICE")
        Me.ListViewSmallImageList.Images.SetKeyName(1, "SERVICE_S")
        Me.ListViewSmallImageList.Images.SetKeyName(2, "GROUP")
        Me.ListViewSmallImageList.Images.SetKeyName(3, "MALE")
        Me.ListViewSmallImageList.Images.SetKeyName(4, "FEMALE")
        Me.ListViewSmallImageList.Images.SetKeyName(5, "ADMIN")
        Me.ListViewSmallImageList.Images.SetKeyName(6, "MALE_MANAGER")
        Me.ListViewSmallImageList.Images.SetKeyName(7, "FEMALE_MANAGER")
        Me.ListViewSmallImageList.Images.SetKeyName(8, "PLUGIN")
        Me.ListViewSmallImageList.Images.SetKeyName(9, "CONNECT_LS")
        Me.ListViewSmallImageList.Images.SetKeyName(10, "DISCONNECT_LS")
        '
        'pnlLS
        '
        Me.pnlLS.AutoScroll = True
        Me.pnlLS.Controls.Add(Me.Label29)
        Me.pnlLS.Controls.Add(Me.Label1)
        Me.pnlLS.Controls.Add(Me.txtCompanyName)
        Me.pnlLS.Controls.Add(Me.Label28)
        Me.pnlLS.Controls.Add(Me.txtLSRegID)
        Me.pnlLS.Controls.Add(Me.Label2)
        Me.pnlLS.Controls.Add(Me.txtOMRegID)
        Me.pnlLS.Controls.Add(Me.Label30)
        Me.pnlLS.Controls.Add(Me.Label13)
        Me.pnlLS.Controls.Add(Me.chkLog)
        Me.pnlLS.Controls.Add(Me.Label14)
        Me.pnlLS.Controls.Add(Me.txtLogPath)
        Me.pnlLS.Controls.Add(Me.btnLogBrowse)
        Me.pnlLS.Controls.Add(Me.chkEncryption)
        Me.pnlLS.Controls.Add(Me.gbEncrypt)
        Me.pnlLS.Controls.Add(Me.Label18)
        Me.pnlLS.Controls.Add(Me.chkCSConnect)
        Me.pnlLS.Controls.Add(Me.Label17)
        Me.pnlLS.Controls.Add(Me.txtChatServer)
        Me.pnlLS.Controls.Add(Me.Label16)
        Me.pnlLS.Controls.Add(Me.txtAccessKey)
        Me.pnlLS.Controls.Add(Me.Label19)
        Me.pnlLS.Controls.Add(Me.LinkLabel1)
        Me.pnlLS.Controls.Add(Me.chkProxy)
        Me.pnlLS.Controls.Add(Me.gbProxy)
        Me.pnlLS.Controls.Add(Me.GroupBox1)
        Me.pnlLS.Controls.Add(Me.Label7)
        Me.pnlLS.Controls.Add(Me.lblDatabase)
        Me.pnlLS.Controls.Add(Me.lnkSwitchDatabase)
        Me.pnlLS.Controls.Add(Me.Label3)
        Me.pnlLS.Controls.Add(Me.btnClientSettings)
        Me.pnlLS.Controls.Add(Me.btnSave)
        Me.pnlLS.Controls.Add(Me.btnLSSave)
        Me.pnlLS.Controls.Add(Me.btnLSReset)
        Me.pnlLS.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlLS.Location = New System.Drawing.Point(0, 0)
        Me.pnlLS.Name = "pnlLS"
        Me.pnlLS.Size = New System.Drawing.Size(746, 569)
        Me.pnlLS.Visible = False
        '
        'Label29
        '
        Me.Label29.AutoSize = True
        Me.Label29.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label29.Location = New System.Drawing.Point(15, 12)
        Me.Label29.Name = "Label29"
        Me.Label29.Text = "Registration"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(15, 40)
        Me.Label1.Name = "Label1"
        Me.Label1.Text = "Company Name:"
        '
        'txtCompanyName
        '
        Me.txtCompanyName.Location = New System.Drawing.Point(185, 37)
        Me.txtCompanyName.Name = "txtCompanyName"
        Me.txtCompanyName.Size = New System.Drawing.Size(170, 20)
        '
        'Label28
        '
        Me.Label28.AutoSize = True
        Me.Label28.Location = New System.Drawing.Point(15, 66)
        Me.Label28.Name = "Label28"
        Me.Label28.Text = "VeldaLor Server Registration ID:"
        '
        'txtLSRegID
        '
        Me.txtLSRegID.Location = New System.Drawing.Point(185, 63)
        Me.txtLSRegID.Name = "txtLSRegID"
        Me.txtLSRegID.Size = New System.Drawing.Size(170, 20)
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(15, 92)
        Me.Label2.Name = "Label2"
        Me.Label2.Text = "VeldaLor Registration ID:"
        '
        'txtOMRegID
        '
        Me.txtOMRegID.Location = New System.Drawing.Point(185, 89)
        Me.txtOMRegID.Name = "txtOMRegID"
        Me.txtOMRegID.Size = New System.Drawing.Size(170, 20)
        '
        'Label30
        '
        Me.Label30.ForeColor = System.Drawing.SystemColors.GrayText
        Me.Label30.Location = New System.Drawing.Point(15, 115)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(340, 28)
        Me.Label30.Text = "Leave the registration IDs empty to run the trial version."
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.Location = New System.Drawing.Point(15, 150)
        Me.Label13.Name = "Label13"
        Me.Label13.Text = "Chat Log"
        '
        'chkLog
        '
        Me.chkLog.AutoSize = True
        Me.chkLog.Location = New System.Drawing.Point(18, 172)
        Me.chkLog.Name = "chkLog"
        Me.chkLog.Text = "Write chat log"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(15, 200)
        Me.Label14.Name = "Label14"
        Me.Label14.Text = "Log Path:"
        '
        'txtLogPath
        '
        Me.txtLogPath.Enabled = False
        Me.txtLogPath.Location = New System.Drawing.Point(80, 197)
        Me.txtLogPath.Name = "txtLogPath"
        Me.txtLogPath.Size = New System.Drawing.Size(240, 20)
        '
        'btnLogBrowse
        '
        Me.btnLogBrowse.Enabled = False
        Me.btnLogBrowse.Location = New System.Drawing.Point(325, 196)
        Me.btnLogBrowse.Name = "btnLogBrowse"
        Me.btnLogBrowse.Size = New System.Drawing.Size(30, 22)
        Me.btnLogBrowse.Text = "..."
        '
        'chkEncryption
        '
        Me.chkEncryption.AutoSize = True
        Me.chkEncryption.Location = New System.Drawing.Point(18, 234)
        Me.chkEncryption.Name = "chkEncryption"
        Me.chkEncryption.Text = "Encrypt messages"
        '
        'gbEncrypt
        '
        Me.gbEncrypt.Controls.Add(Me.optSystemKey)
        Me.gbEncrypt.Controls.Add(Me.optCustomKey)
        Me.gbEncrypt.Controls.Add(Me.txtCustomKey)
        Me.gbEncrypt.Location = New System.Drawing.Point(15, 256)
        Me.gbEncrypt.Name = "gbEncrypt"
        Me.gbEncrypt.Size = New System.Drawing.Size(340, 75)
        Me.gbEncrypt.TabStop = False
        Me.gbEncrypt.Text = "Encryption Key"
        '
        'optSystemKey
        '
        Me.optSystemKey.AutoSize = True
        Me.optSystemKey.Checked = True
        Me.optSystemKey.Location = New System.Drawing.Point(12, 20)
        Me.optSystemKey.Name = "optSystemKey"
        Me.optSystemKey.TabStop = True
        Me.optSystemKey.Text = "System Key"
        '
        'optCustomKey
        '
        Me.optCustomKey.AutoSize = True
        Me.optCustomKey.Location = New System.Drawing.Point(12, 45)
        Me.optCustomKey.Name = "optCustomKey"
        Me.optCustomKey.Text = "Custom Key:"
        '
        'txtCustomKey
        '
        Me.txtCustomKey.Enabled = False
        Me.txtCustomKey.Location = New System.Drawing.Point(110, 44)
        Me.txtCustomKey.Name = "txtCustomKey"
        Me.txtCustomKey.Size = New System.Drawing.Size(215, 20)
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label18.Location = New System.Drawing.Point(375, 12)
        Me.Label18.Name = "Label18"
        Me.Label18.Text = "Chat Server"
        '
        'chkCSConnect
        '
        Me.chkCSConnect.AutoSize = True
        Me.chkCSConnect.Location = New System.Drawing.Point(378, 36)
        Me.chkCSConnect.Name = "chkCSConnect"
        Me.chkCSConnect.Text = "Connect to the chat server"
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(375, 64)
        Me.Label17.Name = "Label17"
        Me.Label17.Text = "Server:"
        '
        'txtChatServer
        '
        Me.txtChatServer.Location = New System.Drawing.Point(460, 61)
        Me.txtChatServer.Name = "txtChatServer"
        Me.txtChatServer.Size = New System.Drawing.Size(255, 20)
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(375, 90)
        Me.Label16.Name = "Label16"
        Me.Label16.Text = "Access Key:"
        '
        'txtAccessKey
        '
        Me.txtAccessKey.Location = New System.Drawing.Point(460, 87)
        Me.txtAccessKey.Name = "txtAccessKey"
        Me.txtAccessKey.Size = New System.Drawing.Size(255, 20)
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(457, 113)
        Me.Label19.Name = "Label19"
        Me.Label19.Text = "No access key?"
        '
        'LinkLabel1
        '
        Me.LinkLabel1.AutoSize = True
        Me.LinkLabel1.Location = New System.Drawing.Point(545, 113)
        Me.LinkLabel1.Name = "LinkLabel1"
        Me.LinkLabel1.TabStop = True
        Me.LinkLabel1.Text = "Visit the web site"
        '
        'chkProxy
        '
        Me.chkProxy.AutoSize = True
        Me.chkProxy.Location = New System.Drawing.Point(378, 140)
        Me.chkProxy.Name = "chkProxy"
        Me.chkProxy.Text = "Use a proxy server"
        '
        'gbProxy
        '
        Me.gbProxy.Controls.Add(Me.Label15)
        Me.gbProxy.Controls.Add(Me.txtProxyServer)
        Me.gbProxy.Controls.Add(Me.Label4)
        Me.gbProxy.Controls.Add(Me.txtProxyPort)
        Me.gbProxy.Controls.Add(Me.Label12)
        Me.gbProxy.Controls.Add(Me.txtProxyUser)
        Me.gbProxy.Controls.Add(Me.Label11)
        Me.gbProxy.Controls.Add(Me.txtProxyPassword)
        Me.gbProxy.Enabled = False
        Me.gbProxy.Location = New System.Drawing.Point(375, 162)
        Me.gbProxy.Name = "gbProxy"
        Me.gbProxy.Size = New System.Drawing.Size(340, 105)
        Me.gbProxy.TabStop = False
        Me.gbProxy.Text = "Proxy"
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(12, 24)
        Me.Label15.Name = "Label15"
        Me.Label15.Text = "Server:"
        '
        'txtProxyServer
        '
        Me.txtProxyServer.Location = New System.Drawing.Point(75, 21)
        Me.txtProxyServer.Name = "txtProxyServer"
        Me.txtProxyServer.Size = New System.Drawing.Size(150, 20)
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(235, 24)
        Me.Label4.Name = "Label4"
        Me.Label4.Text = "Port:"
        '
        'txtProxyPort
        '
        Me.txtProxyPort.Location = New System.Drawing.Point(270, 21)
        Me.txtProxyPort.Name = "txtProxyPort"
        Me.txtProxyPort.Size = New System.Drawing.Size(55, 20)
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(12, 50)
        Me.Label12.Name = "Label12"
        Me.Label12.Text = "User:"
        '
        'txtProxyUser
        '
        Me.txtProxyUser.Location = New System.Drawing.Point(75, 47)
        Me.txtProxyUser.Name = "txtProxyUser"
        Me.txtProxyUser.Size = New System.Drawing.Size(150, 20)
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(12, 76)
        Me.Label11.Name = "Label11"
        Me.Label11.Text = "Password:"
        '
        'txtProxyPassword
        '
        Me.txtProxyPassword.Location = New System.Drawing.Point(75, 73)
        Me.txtProxyPassword.Name = "txtProxyPassword"
        Me.txtProxyPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtProxyPassword.Size = New System.Drawing.Size(150, 20)
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.chkADAuthentication)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.txtLDAPHostName)
        Me.GroupBox1.Location = New System.Drawing.Point(375, 276)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(340, 80)
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Active Directory"
        '
        'chkADAuthentication
        '
        Me.chkADAuthentication.AutoSize = True
        Me.chkADAuthentication.Location = New System.Drawing.Point(15, 22)
        Me.chkADAuthentication.Name = "chkADAuthentication"
        Me.chkADAuthentication.Text = "Authenticate users against Active Directory"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(12, 50)
        Me.Label5.Name = "Label5"
        Me.Label5.Text = "LDAP Host Name:"
        '
        'txtLDAPHostName
        '
        Me.txtLDAPHostName.Enabled = False
        Me.txtLDAPHostName.Location = New System.Drawing.Point(115, 47)
        Me.txtLDAPHostName.Name = "txtLDAPHostName"
        Me.txtLDAPHostName.Size = New System.Drawing.Size(210, 20)
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(15, 372)
        Me.Label7.Name = "Label7"
        Me.Label7.Text = "Database"
        '
        'lblDatabase
        '
        Me.lblDatabase.AutoSize = True
        Me.lblDatabase.Location = New System.Drawing.Point(15, 396)
        Me.lblDatabase.Name = "lblDatabase"
        Me.lblDatabase.Text = "Current Database:"
        '
        'lnkSwitchDatabase
        '
        Me.lnkSwitchDatabase.AutoSize = True
        Me.lnkSwitchDatabase.Location = New System.Drawing.Point(110, 396)
        Me.lnkSwitchDatabase.Name = "lnkSwitchDatabase"
        Me.lnkSwitchDatabase.TabStop = True
        Me.lnkSwitchDatabase.Text = "(Switch Database)"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(375, 372)
        Me.Label3.Name = "Label3"
        Me.Label3.Text = "Client Settings"
        '
        'btnClientSettings
        '
        Me.btnClientSettings.Location = New System.Drawing.Point(378, 391)
        Me.btnClientSettings.Name = "btnClientSettings"
        Me.btnClientSettings.Size = New System.Drawing.Size(120, 23)
        Me.btnClientSettings.Text = "Client Settings..."
        '
        'btnSave
        '
        Me.btnSave.Location = New System.Drawing.Point(420, 440)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(90, 23)
        Me.btnSave.Text = "Save"
        '
        'btnLSSave
        '
        Me.btnLSSave.Location = New System.Drawing.Point(516, 440)
        Me.btnLSSave.Name = "btnLSSave"
        Me.btnLSSave.Size = New System.Drawing.Size(103, 23)
        Me.btnLSSave.Text = "Save && Restart"
        '
        'btnLSReset
        '
        Me.btnLSReset.Location = New System.Drawing.Point(625, 440)
        Me.btnLSReset.Name = "btnLSReset"
        Me.btnLSReset.Size = New System.Drawing.Size(90, 23)
        Me.btnLSReset.Text = "Reset"
        '
        'pnlPlugin
        '
        Me.pnlPlugin.AutoScroll = True
        Me.pnlPlugin.Controls.Add(Me.Label23)
        Me.pnlPlugin.Controls.Add(Me.lstvPlugin)
        Me.pnlPlugin.Controls.Add(Me.Label20)
        Me.pnlPlugin.Controls.Add(Me.Label21)
        Me.pnlPlugin.Controls.Add(Me.txtPluginPath)
        Me.pnlPlugin.Controls.Add(Me.btnPluginBrowse)
        Me.pnlPlugin.Controls.Add(Me.btnInstallPlugin)
        Me.pnlPlugin.Controls.Add(Me.Label24)
        Me.pnlPlugin.Controls.Add(Me.Label8)
        Me.pnlPlugin.Controls.Add(Me.Label6)
        Me.pnlPlugin.Controls.Add(Me.txtPluginPortNo)
        Me.pnlPlugin.Controls.Add(Me.btnSavePluginSettings)
        Me.pnlPlugin.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlPlugin.Location = New System.Drawing.Point(0, 0)
        Me.pnlPlugin.Name = "pnlPlugin"
        Me.pnlPlugin.Size = New System.Drawing.Size(746, 569)
        Me.pnlPlugin.Visible = False
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label23.Location = New System.Drawing.Point(15, 12)
        Me.Label23.Name = "Label23"
        Me.Label23.Text = "Installed Plugins"
        '
        'lstvPlugin
        '
        Me.lstvPlugin.ContextMenuStrip = Me.cmsPlugin
        Me.lstvPlugin.FullRowSelect = True
        Me.lstvPlugin.HideSelection = False
        Me.lstvPlugin.Location = New System.Drawing.Point(18, 34)
        Me.lstvPlugin.MultiSelect = False
        Me.lstvPlugin.Name = "lstvPlugin"
        Me.lstvPlugin.Size = New System.Drawing.Size(696, 220)
        Me.lstvPlugin.View = System.Windows.Forms.View.Details
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label20.Location = New System.Drawing.Point(15, 272)
        Me.Label20.Name = "Label20"
        Me.Label20.Text = "Install Plugin"
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Location = New System.Drawing.Point(15, 299)
        Me.Label21.Name = "Label21"
        Me.Label21.Text = "Plugin File (.zip):"
        '
        'txtPluginPath
        '
        Me.txtPluginPath.Location = New System.Drawing.Point(110, 296)
        Me.txtPluginPath.Name = "txtPluginPath"
        Me.txtPluginPath.Size = New System.Drawing.Size(380, 20)
        '
        'btnPluginBrowse
        '
        Me.btnPluginBrowse.Location = New System.Drawing.Point(496, 295)
        Me.btnPluginBrowse.Name = "btnPluginBrowse"
        Me.btnPluginBrowse.Size = New System.Drawing.Size(80, 23)
        Me.btnPluginBrowse.Text = "Browse..."
        '
        'btnInstallPlugin
        '
        Me.btnInstallPlugin.Enabled = False
        Me.btnInstallPlugin.Location = New System.Drawing.Point(582, 295)
        Me.btnInstallPlugin.Name = "btnInstallPlugin"
        Me.btnInstallPlugin.Size = New System.Drawing.Size(80, 23)
        Me.btnInstallPlugin.Text = "Install"
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.ForeColor = System.Drawing.SystemColors.GrayText
        Me.Label24.Location = New System.Drawing.Point(107, 322)
        Me.Label24.Name = "Label24"
        Me.Label24.Text = "Restart VeldaLor Server Pro Service after installing a plugin."
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(15, 356)
        Me.Label8.Name = "Label8"
        Me.Label8.Text = "Plugin Settings"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(15, 383)
        Me.Label6.Name = "Label6"
        Me.Label6.Text = "Port No:"
        '
        'txtPluginPortNo
        '
        Me.txtPluginPortNo.Location = New System.Drawing.Point(110, 380)
        Me.txtPluginPortNo.MaxLength = 5
        Me.txtPluginPortNo.Name = "txtPluginPortNo"
        Me.txtPluginPortNo.Size = New System.Drawing.Size(80, 20)
        '
        'btnSavePluginSettings
        '
        Me.btnSavePluginSettings.Enabled = False
        Me.btnSavePluginSettings.Location = New System.Drawing.Point(196, 379)
        Me.btnSavePluginSettings.Name = "btnSavePluginSettings"
        Me.btnSavePluginSettings.Size = New System.Drawing.Size(80, 23)
        Me.btnSavePluginSettings.Text = "Save"
        '
        'pnlCentralLog
        '
        Me.pnlCentralLog.Controls.Add(Me.Label26)
        Me.pnlCentralLog.Controls.Add(Me.cboCLUser)
        Me.pnlCentralLog.Controls.Add(Me.Label27)
        Me.pnlCentralLog.Controls.Add(Me.dtpCLFrom)
        Me.pnlCentralLog.Controls.Add(Me.Label9)
        Me.pnlCentralLog.Controls.Add(Me.dtpCLTo)
        Me.pnlCentralLog.Controls.Add(Me.btnCLGo)
        Me.pnlCentralLog.Controls.Add(Me.lblCLFailure)
        Me.pnlCentralLog.Controls.Add(Me.lblCLLoading)
        Me.pnlCentralLog.Controls.Add(Me.dgvCentralLog)
        Me.pnlCentralLog.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlCentralLog.Location = New System.Drawing.Point(0, 0)
        Me.pnlCentralLog.Name = "pnlCentralLog"
        Me.pnlCentralLog.Size = New System.Drawing.Size(746, 569)
        Me.pnlCentralLog.Visible = False
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.Location = New System.Drawing.Point(15, 17)
        Me.Label26.Name = "Label26"
        Me.Label26.Text = "User:"
        '
        'cboCLUser
        '
        Me.cboCLUser.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboCLUser.Location = New System.Drawing.Point(55, 14)
        Me.cboCLUser.Name = "cboCLUser"
        Me.cboCLUser.Size = New System.Drawing.Size(200, 21)
        '
        'Label27
        '
        Me.Label27.AutoSize = True
        Me.Label27.Location = New System.Drawing.Point(270, 17)
        Me.Label27.Name = "Label27"
        Me.Label27.Text = "From:"
        '
        'dtpCLFrom
        '
        Me.dtpCLFrom.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpCLFrom.Location = New System.Drawing.Point(308, 14)
        Me.dtpCLFrom.Name = "dtpCLFrom"
        Me.dtpCLFrom.Size = New System.Drawing.Size(100, 20)
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(420, 17)
        Me.Label9.Name = "Label9"
        Me.Label9.Text = "To:"
        '
        'dtpCLTo
        '
        Me.dtpCLTo.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpCLTo.Location = New System.Drawing.Point(446, 14)
        Me.dtpCLTo.Name = "dtpCLTo"
        Me.dtpCLTo.Size = New System.Drawing.Size(100, 20)
        '
        'btnCLGo
        '
        Me.btnCLGo.Location = New System.Drawing.Point(560, 13)
        Me.btnCLGo.Name = "btnCLGo"
        Me.btnCLGo.Size = New System.Drawing.Size(60, 23)
        Me.btnCLGo.Text = "Go"
        '
        'lblCLFailure
        '
        Me.lblCLFailure.AutoSize = True
        Me.lblCLFailure.ForeColor = System.Drawing.Color.Red
        Me.lblCLFailure.Location = New System.Drawing.Point(15, 44)
        Me.lblCLFailure.Name = "lblCLFailure"
        Me.lblCLFailure.Text = "No chat log was found for this user and dates."
        Me.lblCLFailure.Visible = False
        '
        'lblCLLoading
        '
        Me.lblCLLoading.BackColor = System.Drawing.SystemColors.Window
        Me.lblCLLoading.Location = New System.Drawing.Point(19, 65)
        Me.lblCLLoading.Name = "lblCLLoading"
        Me.lblCLLoading.Size = New System.Drawing.Size(694, 398)
        Me.lblCLLoading.Text = "Loading..."
        Me.lblCLLoading.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblCLLoading.Visible = False
        '
        'dgvCentralLog
        '
        Me.dgvCentralLog.AllowUserToAddRows = False
        Me.dgvCentralLog.AllowUserToDeleteRows = False
        Me.dgvCentralLog.BackgroundColor = System.Drawing.SystemColors.Window
        Me.dgvCentralLog.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvCentralLog.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colTime, Me.colFrom, Me.colTo, Me.colMessage})
        Me.dgvCentralLog.Location = New System.Drawing.Point(18, 64)
        Me.dgvCentralLog.Name = "dgvCentralLog"
        Me.dgvCentralLog.ReadOnly = True
        Me.dgvCentralLog.RowHeadersVisible = False
        Me.dgvCentralLog.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvCentralLog.Size = New System.Drawing.Size(696, 400)
        '
        'colTime
        '
        Me.colTime.DataPropertyName = "Logtime"
        Me.colTime.HeaderText = "Time"
        Me.colTime.Name = "colTime"
        Me.colTime.ReadOnly = True
        Me.colTime.Width = 130
        '
        'colFrom
        '
        Me.colFrom.DataPropertyName = "Fromuser"
        Me.colFrom.HeaderText = "From"
        Me.colFrom.Name = "colFrom"
        Me.colFrom.ReadOnly = True
        Me.colFrom.Width = 110
        '
        'colTo
        '
        Me.colTo.DataPropertyName = "Touser"
        Me.colTo.HeaderText = "To"
        Me.colTo.Name = "colTo"
        Me.colTo.ReadOnly = True
        Me.colTo.Width = 110
        '
        'colMessage
        '
        Me.colMessage.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.colMessage.DataPropertyName = "Message"
        Me.colMessage.HeaderText = "Message"
        Me.colMessage.Name = "colMessage"
        Me.colMessage.ReadOnly = True
        '
        'pnlClusterLinkserver
        '
        Me.pnlClusterLinkserver.Controls.Add(Me.Label22)
        Me.pnlClusterLinkserver.Controls.Add(Me.txtIdentificationName)
        Me.pnlClusterLinkserver.Controls.Add(Me.btnSaveIdentification)
        Me.pnlClusterLinkserver.Controls.Add(Me.Label33)
        Me.pnlClusterLinkserver.Controls.Add(Me.picAddClusterLinkserver)
        Me.pnlClusterLinkserver.Controls.Add(Me.lstvClusterLinkserver)
        Me.pnlClusterLinkserver.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlClusterLinkserver.Location = New System.Drawing.Point(0, 0)
        Me.pnlClusterLinkserver.Name = "pnlClusterLinkserver"
        Me.pnlClusterLinkserver.Size = New System.Drawing.Size(746, 569)
        Me.pnlClusterLinkserver.Visible = False
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Location = New System.Drawing.Point(15, 17)
        Me.Label22.Name = "Label22"
        Me.Label22.Text = "Identification Name:"
        '
        'txtIdentificationName
        '
        Me.txtIdentificationName.Location = New System.Drawing.Point(125, 14)
        Me.txtIdentificationName.MaxLength = 12
        Me.txtIdentificationName.Name = "txtIdentificationName"
        Me.txtIdentificationName.Size = New System.Drawing.Size(150, 20)
        '
        'btnSaveIdentification
        '
        Me.btnSaveIdentification.Location = New System.Drawing.Point(281, 13)
        Me.btnSaveIdentification.Name = "btnSaveIdentification"
        Me.btnSaveIdentification.Size = New System.Drawing.Size(75, 23)
        Me.btnSaveIdentification.Text = "Save"
        '
        'Label33
        '
        Me.Label33.AutoSize = True
        Me.Label33.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label33.Location = New System.Drawing.Point(15, 52)
        Me.Label33.Name = "Label33"
        Me.Label33.Text = "Cluster VeldaLor Servers"
        '
        'picAddClusterLinkserver
        '
        Me.picAddClusterLinkserver.Cursor = System.Windows.Forms.Cursors.Hand
        Me.picAddClusterLinkserver.Image = CType(resources.GetObject("picAddClusterLinkserver.Image"), System.Drawing.Image)
        Me.picAddClusterLinkserver.Location = New System.Drawing.Point(180, 50)
        Me.picAddClusterLinkserver.Name = "picAddClusterLinkserver"
        Me.picAddClusterLinkserver.Size = New System.Drawing.Size(16, 16)
        Me.picAddClusterLinkserver.TabStop = False
        '
        'lstvClusterLinkserver
        '
        Me.lstvClusterLinkserver.ContextMenuStrip = Me.cmsClusterLinkserver
        Me.lstvClusterLinkserver.FullRowSelect = True
        Me.lstvClusterLinkserver.HideSelection = False
        Me.lstvClusterLinkserver.Location = New System.Drawing.Point(18, 74)
        Me.lstvClusterLinkserver.MultiSelect = False
        Me.lstvClusterLinkserver.Name = "lstvClusterLinkserver"
        Me.lstvClusterLinkserver.Size = New System.Drawing.Size(711, 480)
        Me.lstvClusterLinkserver.SmallImageList = Me.ListViewSmallImageList
        Me.lstvClusterLinkserver.View = System.Windows.Forms.View.Details
        '
        'cmsServices
        '
        Me.cmsServices.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuServiceStart, Me.mnuServiceStop, Me.ToolStripSeparator4, Me.mnuServiceProperties})
        Me.cmsServices.Name = "cmsServices"
        '
        'mnuServiceStart
        '
        Me.mnuServiceStart.Name = "mnuServiceStart"
        Me.mnuServiceStart.Text = "Start"
        '
        'mnuServiceStop
        '
        Me.mnuServiceStop.Name = "mnuServiceStop"
        Me.mnuServiceStop.Text = "Stop"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        '
        'mnuServiceProperties
        '
        Me.mnuServiceProperties.Name = "mnuServiceProperties"
        Me.mnuServiceProperties.Text = "Properties"
        '
        'cmsLS
        '
        Me.cmsLS.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuLSNew, Me.mnuLsEdit, Me.ToolStripMenuItem2, Me.mnuLsDelete})
        Me.cmsLS.Name = "cmsLS"
        '
        'mnuLSNew
        '
        Me.mnuLSNew.Name = "mnuLSNew"
        Me.mnuLSNew.Text = "New"
        '
        'mnuLsEdit
        '
        Me.mnuLsEdit.Name = "mnuLsEdit"
        Me.mnuLsEdit.Text = "Edit"
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        '
        'mnuLsDelete
        '
        Me.mnuLsDelete.Name = "mnuLsDelete"
        Me.mnuLsDelete.Text = "Delete"
        '
        'cmsGroup
        '
        Me.cmsGroup.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuGroupNew, Me.mnuGroupEdit, Me.ToolStripSeparator9, Me.mnuGroupDelete})
        Me.cmsGroup.Name = "cmsGroup"
        '
        'mnuGroupNew
        '
        Me.mnuGroupNew.Name = "mnuGroupNew"
        Me.mnuGroupNew.Text = "New Group"
        '
        'mnuGroupEdit
        '
        Me.mnuGroupEdit.Name = "mnuGroupEdit"
        Me.mnuGroupEdit.Text = "Edit Group"
        '
        'ToolStripSeparator9
        '
        Me.ToolStripSeparator9.Name = "ToolStripSeparator9"
        '
        'mnuGroupDelete
        '
        Me.mnuGroupDelete.Name = "mnuGroupDelete"
        Me.mnuGroupDelete.Text = "Delete Group"
        '
        'cmsUser
        '
        Me.cmsUser.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuUserNew, Me.mnuUserEdit, Me.ToolStripMenuItem1, Me.mnuUserDelete})
        Me.cmsUser.Name = "cmsUser"
        '
        'mnuUserNew
        '
        Me.mnuUserNew.Name = "mnuUserNew"
        Me.mnuUserNew.Text = "New User"
        '
        'mnuUserEdit
        '
        Me.mnuUserEdit.Name = "mnuUserEdit"
        Me.mnuUserEdit.Text = "Edit User"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        '
        'mnuUserDelete
        '
        Me.mnuUserDelete.Name = "mnuUserDelete"
        Me.mnuUserDelete.Text = "Delete User"
        '
        'cmsPlugin
        '
        Me.cmsPlugin.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuPluginOpen, Me.mnuPluginDelete})
        Me.cmsPlugin.Name = "cmsPlugin"
        '
        'mnuPluginOpen
        '
        Me.mnuPluginOpen.Name = "mnuPluginOpen"
        Me.mnuPluginOpen.Text = "Open"
        '
        'mnuPluginDelete
        '
        Me.mnuPluginDelete.Name = "mnuPluginDelete"
        Me.mnuPluginDelete.Text = "Delete"
        '
        'cmsClusterLinkserver
        '
        Me.cmsClusterLinkserver.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuClusterLinkserverNew, Me.mnuClusterLinkserverEdit, Me.ToolStripSeparator12, Me.mnuClusterLinkserverDelete, Me.ToolStripSeparator13, Me.mnuClusterLinkserverRefresh})
        Me.cmsClusterLinkserver.Name = "cmsClusterLinkserver"
        '
        'mnuClusterLinkserverNew
        '
        Me.mnuClusterLinkserverNew.Name = "mnuClusterLinkserverNew"
        Me.mnuClusterLinkserverNew.Text = "New"
        '
        'mnuClusterLinkserverEdit
        '
        Me.mnuClusterLinkserverEdit.Name = "mnuClusterLinkserverEdit"
        Me.mnuClusterLinkserverEdit.Text = "Edit"
        '
        'ToolStripSeparator12
        '
        Me.ToolStripSeparator12.Name = "ToolStripSeparator12"
        '
        'mnuClusterLinkserverDelete
        '
        Me.mnuClusterLinkserverDelete.Name = "mnuClusterLinkserverDelete"
        Me.mnuClusterLinkserverDelete.Text = "Delete"
        '
        'ToolStripSeparator13
        '
        Me.ToolStripSeparator13.Name = "ToolStripSeparator13"
        '
        'mnuClusterLinkserverRefresh
        '
        Me.mnuClusterLinkserverRefresh.Name = "mnuClusterLinkserverRefresh"
        Me.mnuClusterLinkserverRefresh.Text = "Refresh"
        '
        'Main
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(900, 640)
        Me.Controls.Add(Me.SplitContainer)
        Me.Controls.Add(Me.StatusStrip)
        Me.Controls.Add(Me.tStrip)
        Me.Controls.Add(Me.MenuStrip)
        Me.KeyPreview = True
        Me.MainMenuStrip = Me.MenuStrip
        Me.Name = "Main"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "VeldaLor Server Pro Manager"
        Me.MenuStrip.ResumeLayout(False)
        Me.MenuStrip.PerformLayout()
        Me.tStrip.ResumeLayout(False)
        Me.tStrip.PerformLayout()
        Me.StatusStrip.ResumeLayout(False)
        Me.StatusStrip.PerformLayout()
        Me.SplitContainer.Panel1.ResumeLayout(False)
        Me.SplitContainer.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me.btnServices, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnLinkServer, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnGroups, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnUsers, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnPlugin, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnClusterLinkServer, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlLS.ResumeLayout(False)
        Me.pnlLS.PerformLayout()
        Me.gbEncrypt.ResumeLayout(False)
        Me.gbEncrypt.PerformLayout()
        Me.gbProxy.ResumeLayout(False)
        Me.gbProxy.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.pnlPlugin.ResumeLayout(False)
        Me.pnlPlugin.PerformLayout()
        Me.pnlCentralLog.ResumeLayout(False)
        Me.pnlCentralLog.PerformLayout()
        CType(Me.dgvCentralLog, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlClusterLinkserver.ResumeLayout(False)
        Me.pnlClusterLinkserver.PerformLayout()
        CType(Me.picAddClusterLinkserver, System.ComponentModel.ISupportInitialize).EndInit()
        Me.cmsServices.ResumeLayout(False)
        Me.cmsLS.ResumeLayout(False)
        Me.cmsGroup.ResumeLayout(False)
        Me.cmsUser.ResumeLayout(False)
        Me.cmsPlugin.ResumeLayout(False)
        Me.cmsClusterLinkserver.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents MenuStrip As System.Windows.Forms.MenuStrip
    Friend WithEvents FileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExitToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ViewToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HelpToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContentsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AboutToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
End Class
