<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmUserImportExport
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
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.pnlMain = New System.Windows.Forms.Panel()
        Me.btnImportBrowse = New System.Windows.Forms.Button()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.txtImportPath = New System.Windows.Forms.TextBox()
        Me.rdoADUserImport = New System.Windows.Forms.RadioButton()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.lnkDownloadTemplate = New System.Windows.Forms.LinkLabel()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.rdoUserImport = New System.Windows.Forms.RadioButton()
        Me.rdoUserExport = New System.Windows.Forms.RadioButton()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.pnlACDirectoryUserList = New System.Windows.Forms.Panel()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.rdoOverwrite = New System.Windows.Forms.RadioButton()
        Me.rdoSkip = New System.Windows.Forms.RadioButton()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.dgvADUsersList = New System.Windows.Forms.DataGridView()
        Me.dcSelect = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.dcLoginName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dcName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dcEmail = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dcPhone = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dcGender = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dcRole = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dcGroupName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.pnlExportSuccess = New System.Windows.Forms.Panel()
        Me.lnkExportFile = New System.Windows.Forms.LinkLabel()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.pnlImportSuccess = New System.Windows.Forms.Panel()
        Me.lblProcessUserCount = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.lblNewUsers = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.lblProcessUser = New System.Windows.Forms.Label()
        Me.pnlADImportMain = New System.Windows.Forms.Panel()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtLDAPHostName = New System.Windows.Forms.TextBox()
        Me.rdoADSpecifiedAccount = New System.Windows.Forms.RadioButton()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.txtADPassword = New System.Windows.Forms.TextBox()
        Me.txtADLoginID = New System.Windows.Forms.TextBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.rdoADCurrentAccount = New System.Windows.Forms.RadioButton()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.btnPrev = New System.Windows.Forms.Button()
        Me.btnDone = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.btnImport = New System.Windows.Forms.Button()
        Me.btnNext = New System.Windows.Forms.Button()
        Me.btnExport = New System.Windows.Forms.Button()
        Me.pnlMain.SuspendLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.pnlACDirectoryUserList.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        CType(Me.dgvADUsersList, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlExportSuccess.SuspendLayout()
        Me.pnlImportSuccess.SuspendLayout()
        Me.pnlADImportMain.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlMain
        '
        Me.pnlMain.BackColor = System.Drawing.Color.White
        Me.pnlMain.Controls.Add(Me.btnImportBrowse)
        Me.pnlMain.Controls.Add(Me.Label23)
        Me.pnlMain.Controls.Add(Me.txtImportPath)
        Me.pnlMain.Controls.Add(Me.rdoADUserImport)
        Me.pnlMain.Controls.Add(Me.Label22)
        Me.pnlMain.Controls.Add(Me.lnkDownloadTemplate)
        Me.pnlMain.Controls.Add(Me.Label3)
        Me.pnlMain.Controls.Add(Me.rdoUserImport)
        Me.pnlMain.Controls.Add(Me.rdoUserExport)
        Me.pnlMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlMain.Location = New System.Drawing.Point(0, 0)
        Me.pnlMain.Name = "pnlMain"
        Me.pnlMain.Size = New System.Drawing.Size(845, 412)
        Me.pnlMain.TabIndex = 0
        '
        'btnImportBrowse
        '
        Me.btnImportBrowse.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.btnImportBrowse.Location = New System.Drawing.Point(531, 129)
        Me.btnImportBrowse.Name = "btnImportBrowse"
        Me.btnImportBrowse.Size = New System.Drawing.Size(26, 22)
        Me.btnImportBrowse.TabIndex = 2
        Me.btnImportBrowse.Text = "..."
        Me.btnImportBrowse.UseVisualStyleBackColor = False
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.ForeColor = System.Drawing.Color.Gray
        Me.Label23.Location = New System.Drawing.Point(23, 65)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(232, 13)
        Me.Label23.TabIndex = 54
        Me.Label23.Text = "This wizard helps you to import and export users"
        '
        'txtImportPath
        '
        Me.txtImportPath.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtImportPath.Location = New System.Drawing.Point(294, 130)
        Me.txtImportPath.Name = "txtImportPath"
        Me.txtImportPath.Size = New System.Drawing.Size(231, 20)
        Me.txtImportPath.TabIndex = 1
        '
        'rdoADUserImport
        '
        Me.rdoADUserImport.AutoSize = True
        Me.rdoADUserImport.Location = New System.Drawing.Point(26, 162)
        Me.rdoADUserImport.Name = "rdoADUserImport"
        Me.rdoADUserImport.Size = New System.Drawing.Size(229, 17)
        Me.rdoADUserImport.TabIndex = 4
        Me.rdoADUserImport.Text = "Import users from Microsoft Active Directory"
        Me.rdoADUserImport.UseVisualStyleBackColor = True
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label22.Location = New System.Drawing.Point(21, 26)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(254, 25)
        Me.Label22.TabIndex = 53
        Me.Label22.Text = "User Import and Export"
        '
        'lnkDownloadTemplate
        '
        Me.lnkDownloadTemplate.AutoSize = True
        Me.lnkDownloadTemplate.Location = New System.Drawing.Point(563, 135)
        Me.lnkDownloadTemplate.Name = "lnkDownloadTemplate"
        Me.lnkDownloadTemplate.Size = New System.Drawing.Size(112, 13)
        Me.lnkDownloadTemplate.TabIndex = 3
        Me.lnkDownloadTemplate.TabStop = True
        Me.lnkDownloadTemplate.Text = "Download Sample File"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.ForeColor = System.Drawing.Color.Gray
        Me.Label3.Location = New System.Drawing.Point(23, 103)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(134, 13)
        Me.Label3.TabIndex = 55
        Me.Label3.Text = "Select an action to perform"
        '
        'rdoUserImport
        '
        Me.rdoUserImport.AutoSize = True
        Me.rdoUserImport.Checked = True
        Me.rdoUserImport.Location = New System.Drawing.Point(26, 130)
        Me.rdoUserImport.Name = "rdoUserImport"
        Me.rdoUserImport.Size = New System.Drawing.Size(248, 17)
        Me.rdoUserImport.TabIndex = 0
        Me.rdoUserImport.TabStop = True
        Me.rdoUserImport.Text = "Import users from Comma separated value(.csv)"
        Me.rdoUserImport.UseVisualStyleBackColor = True
        '
        'rdoUserExport
        '
        Me.rdoUserExport.AutoSize = True
        Me.rdoUserExport.Location = New System.Drawing.Point(26, 193)
        Me.rdoUserExport.Name = "rdoUserExport"
        Me.rdoUserExport.Size = New System.Drawing.Size(241, 17)
        Me.rdoUserExport.TabIndex = 5
        Me.rdoUserExport.Text = "Export users to  Comma seperated value(.csv)"
        Me.rdoUserExport.UseVisualStyleBackColor = True
        '
        'SplitContainer1
        '
        Me.SplitContainer1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.SplitContainer1.IsSplitterFixed = True
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.pnlADImportMain)
        Me.SplitContainer1.Panel1.Controls.Add(Me.pnlMain)
        Me.SplitContainer1.Panel1.Controls.Add(Me.pnlACDirectoryUserList)
        Me.SplitContainer1.Panel1.Controls.Add(Me.pnlExportSuccess)
        Me.SplitContainer1.Panel1.Controls.Add(Me.pnlImportSuccess)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.SplitContainer1.Panel2.Controls.Add(Me.ProgressBar1)
        Me.SplitContainer1.Panel2.Controls.Add(Me.btnPrev)
        Me.SplitContainer1.Panel2.Controls.Add(Me.btnDone)
        Me.SplitContainer1.Panel2.Controls.Add(Me.btnClose)
        Me.SplitContainer1.Panel2.Controls.Add(Me.btnImport)
        Me.SplitContainer1.Panel2.Controls.Add(Me.btnNext)
        Me.SplitContainer1.Panel2.Controls.Add(Me.btnExport)
        Me.SplitContainer1.Size = New System.Drawing.Size(847, 459)
        Me.SplitContainer1.SplitterDistance = 414
        Me.SplitContainer1.TabIndex = 1
        Me.SplitContainer1.TabStop = False
        '
        'pnlACDirectoryUserList
        '
        Me.pnlACDirectoryUserList.BackColor = System.Drawing.Color.White
        Me.pnlACDirectoryUserList.Controls.Add(Me.Panel2)
        Me.pnlACDirectoryUserList.Controls.Add(Me.dgvADUsersList)
        Me.pnlACDirectoryUserList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlACDirectoryUserList.Location = New System.Drawing.Point(0, 0)
        Me.pnlACDirectoryUserList.Name = "pnlACDirectoryUserList"
        Me.pnlACDirectoryUserList.Size = New System.Drawing.Size(845, 412)
        Me.pnlACDirectoryUserList.TabIndex = 57
        '
        'Panel2
        '
        Me.Panel2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel2.Controls.Add(Me.GroupBox3)
        Me.Panel2.Controls.Add(Me.Label18)
        Me.Panel2.Location = New System.Drawing.Point(8, 9)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(826, 49)
        Me.Panel2.TabIndex = 56
        '
        'GroupBox3
        '
        Me.GroupBox3.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox3.Controls.Add(Me.rdoOverwrite)
        Me.GroupBox3.Controls.Add(Me.rdoSkip)
        Me.GroupBox3.Location = New System.Drawing.Point(641, 1)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(175, 42)
        Me.GroupBox3.TabIndex = 62
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "If user exists"
        '
        'rdoOverwrite
        '
        Me.rdoOverwrite.AutoSize = True
        Me.rdoOverwrite.ForeColor = System.Drawing.Color.Black
        Me.rdoOverwrite.Location = New System.Drawing.Point(88, 19)
        Me.rdoOverwrite.Name = "rdoOverwrite"
        Me.rdoOverwrite.Size = New System.Drawing.Size(70, 17)
        Me.rdoOverwrite.TabIndex = 12
        Me.rdoOverwrite.TabStop = True
        Me.rdoOverwrite.Text = "Overwrite"
        Me.rdoOverwrite.UseVisualStyleBackColor = True
        '
        'rdoSkip
        '
        Me.rdoSkip.AutoSize = True
        Me.rdoSkip.Checked = True
        Me.rdoSkip.ForeColor = System.Drawing.Color.Black
        Me.rdoSkip.Location = New System.Drawing.Point(17, 19)
        Me.rdoSkip.Name = "rdoSkip"
        Me.rdoSkip.Size = New System.Drawing.Size(46, 17)
        Me.rdoSkip.TabIndex = 11
        Me.rdoSkip.TabStop = True
        Me.rdoSkip.Text = "Skip"
        Me.rdoSkip.UseVisualStyleBackColor = True
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label18.Location = New System.Drawing.Point(8, 12)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(73, 25)
        Me.Label18.TabIndex = 54
        Me.Label18.Text = "Users"
        '
        'dgvADUsersList
        '
        Me.dgvADUsersList.AllowUserToAddRows = False
        Me.dgvADUsersList.AllowUserToDeleteRows = False
        Me.dgvADUsersList.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvADUsersList.BackgroundColor = System.Drawing.Color.White
        Me.dgvADUsersList.BorderStyle = System.Windows.Forms.BorderStyle.None
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvADUsersList.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle3
        Me.dgvADUsersList.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvADUsersList.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.dcSelect, Me.dcLoginName, Me.dcName, Me.dcEmail, Me.dcPhone, Me.dcGender, Me.dcRole, Me.dcGroupName})
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle4.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle4.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle4.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle4.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgvADUsersList.DefaultCellStyle = DataGridViewCellStyle4
        Me.dgvADUsersList.Location = New System.Drawing.Point(10, 66)
        Me.dgvADUsersList.Name = "dgvADUsersList"
        Me.dgvADUsersList.RowHeadersVisible = False
        Me.dgvADUsersList.Size = New System.Drawing.Size(826, 337)
        Me.dgvADUsersList.TabIndex = 55
        '
        'dcSelect
        '
        Me.dcSelect.DataPropertyName = "IsSelect"
        Me.dcSelect.HeaderText = ""
        Me.dcSelect.Name = "dcSelect"
        Me.dcSelect.Width = 40
        '
        'dcLoginName
        '
        Me.dcLoginName.DataPropertyName = "LoginName"
        Me.dcLoginName.HeaderText = "Login Name"
        Me.dcLoginName.Name = "dcLoginName"
        Me.dcLoginName.ReadOnly = True
        Me.dcLoginName.Width = 150
        '
        'dcName
        '
        Me.dcName.DataPropertyName = "DisplayName"
        Me.dcName.HeaderText = "Display Name"
        Me.dcName.Name = "dcName"
        Me.dcName.ReadOnly = True
        Me.dcName.Width = 150
        '
        'dcEmail
        '
        Me.dcEmail.DataPropertyName = "Email"
        Me.dcEmail.HeaderText = "Email"
        Me.dcEmail.Name = "dcEmail"
        Me.dcEmail.ReadOnly = True
        Me.dcEmail.Width = 195
        '
        'dcPhone
        '
        Me.dcPhone.DataPropertyName = "Phone"
        Me.dcPhone.HeaderText = "Phone"
        Me.dcPhone.Name = "dcPhone"
        Me.dcPhone.ReadOnly = True
        Me.dcPhone.Width = 63
        '
        'dcGender
        '
        Me.dcGender.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.dcGender.DataPropertyName = "Gender"
        Me.dcGender.HeaderText = "Gender"
        Me.dcGender.Name = "dcGender"
        Me.dcGender.ReadOnly = True
        Me.dcGender.Width = 67
        '
        'dcRole
        '
        Me.dcRole.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.dcRole.DataPropertyName = "Role"
        Me.dcRole.HeaderText = "Role"
        Me.dcRole.Name = "dcRole"
        Me.dcRole.ReadOnly = True
        Me.dcRole.Width = 54
        '
        'dcGroupName
        '
        Me.dcGroupName.DataPropertyName = "GroupName"
        Me.dcGroupName.HeaderText = "Group Name"
        Me.dcGroupName.Name = "dcGroupName"
        Me.dcGroupName.ReadOnly = True
        Me.dcGroupName.Width = 92
        '
        'pnlExportSuccess
        '
        Me.pnlExportSuccess.BackColor = System.Drawing.Color.White
        Me.pnlExportSuccess.Controls.Add(Me.lnkExportFile)
        Me.pnlExportSuccess.Controls.Add(Me.Label9)
        Me.pnlExportSuccess.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlExportSuccess.Location = New System.Drawing.Point(0, 0)
        Me.pnlExportSuccess.Name = "pnlExportSuccess"
        Me.pnlExportSuccess.Size = New System.Drawing.Size(845, 412)
        Me.pnlExportSuccess.TabIndex = 4
        '
        'lnkExportFile
        '
        Me.lnkExportFile.AutoSize = True
        Me.lnkExportFile.Location = New System.Drawing.Point(38, 78)
        Me.lnkExportFile.Name = "lnkExportFile"
        Me.lnkExportFile.Size = New System.Drawing.Size(23, 13)
        Me.lnkExportFile.TabIndex = 63
        Me.lnkExportFile.TabStop = True
        Me.lnkExportFile.Text = "File"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(37, 41)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(404, 24)
        Me.Label9.TabIndex = 62
        Me.Label9.Text = "Successfully exported the user data to file:"
        '
        'pnlImportSuccess
        '
        Me.pnlImportSuccess.BackColor = System.Drawing.Color.White
        Me.pnlImportSuccess.Controls.Add(Me.lblProcessUserCount)
        Me.pnlImportSuccess.Controls.Add(Me.Label5)
        Me.pnlImportSuccess.Controls.Add(Me.lblNewUsers)
        Me.pnlImportSuccess.Controls.Add(Me.Label6)
        Me.pnlImportSuccess.Controls.Add(Me.lblProcessUser)
        Me.pnlImportSuccess.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlImportSuccess.Location = New System.Drawing.Point(0, 0)
        Me.pnlImportSuccess.Name = "pnlImportSuccess"
        Me.pnlImportSuccess.Size = New System.Drawing.Size(845, 412)
        Me.pnlImportSuccess.TabIndex = 3
        '
        'lblProcessUserCount
        '
        Me.lblProcessUserCount.AutoSize = True
        Me.lblProcessUserCount.Location = New System.Drawing.Point(161, 121)
        Me.lblProcessUserCount.Name = "lblProcessUserCount"
        Me.lblProcessUserCount.Size = New System.Drawing.Size(13, 13)
        Me.lblProcessUserCount.TabIndex = 4
        Me.lblProcessUserCount.Text = "0"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(26, 39)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(297, 24)
        Me.Label5.TabIndex = 57
        Me.Label5.Text = "Import completed successfully!"
        '
        'lblNewUsers
        '
        Me.lblNewUsers.AutoSize = True
        Me.lblNewUsers.Location = New System.Drawing.Point(161, 91)
        Me.lblNewUsers.Name = "lblNewUsers"
        Me.lblNewUsers.Size = New System.Drawing.Size(13, 13)
        Me.lblNewUsers.TabIndex = 3
        Me.lblNewUsers.Text = "0"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(27, 90)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(72, 13)
        Me.Label6.TabIndex = 0
        Me.Label6.Text = "New Users:"
        '
        'lblProcessUser
        '
        Me.lblProcessUser.AutoSize = True
        Me.lblProcessUser.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblProcessUser.Location = New System.Drawing.Point(27, 121)
        Me.lblProcessUser.Name = "lblProcessUser"
        Me.lblProcessUser.Size = New System.Drawing.Size(93, 13)
        Me.lblProcessUser.TabIndex = 1
        Me.lblProcessUser.Text = "Skipped Users:"
        '
        'pnlADImportMain
        '
        Me.pnlADImportMain.BackColor = System.Drawing.Color.White
        Me.pnlADImportMain.Controls.Add(Me.Label2)
        Me.pnlADImportMain.Controls.Add(Me.txtLDAPHostName)
        Me.pnlADImportMain.Controls.Add(Me.rdoADSpecifiedAccount)
        Me.pnlADImportMain.Controls.Add(Me.Label12)
        Me.pnlADImportMain.Controls.Add(Me.Label15)
        Me.pnlADImportMain.Controls.Add(Me.Label14)
        Me.pnlADImportMain.Controls.Add(Me.txtADPassword)
        Me.pnlADImportMain.Controls.Add(Me.txtADLoginID)
        Me.pnlADImportMain.Controls.Add(Me.Label13)
        Me.pnlADImportMain.Controls.Add(Me.rdoADCurrentAccount)
        Me.pnlADImportMain.Controls.Add(Me.Label16)
        Me.pnlADImportMain.Controls.Add(Me.Label17)
        Me.pnlADImportMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlADImportMain.Location = New System.Drawing.Point(0, 0)
        Me.pnlADImportMain.Name = "pnlADImportMain"
        Me.pnlADImportMain.Size = New System.Drawing.Size(845, 412)
        Me.pnlADImportMain.TabIndex = 56
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(23, 116)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(97, 13)
        Me.Label2.TabIndex = 63
        Me.Label2.Text = "LDAP Host Name :"
        '
        'txtLDAPHostName
        '
        Me.txtLDAPHostName.Location = New System.Drawing.Point(124, 115)
        Me.txtLDAPHostName.Name = "txtLDAPHostName"
        Me.txtLDAPHostName.Size = New System.Drawing.Size(188, 20)
        Me.txtLDAPHostName.TabIndex = 6
        '
        'rdoADSpecifiedAccount
        '
        Me.rdoADSpecifiedAccount.AutoSize = True
        Me.rdoADSpecifiedAccount.Location = New System.Drawing.Point(26, 206)
        Me.rdoADSpecifiedAccount.Name = "rdoADSpecifiedAccount"
        Me.rdoADSpecifiedAccount.Size = New System.Drawing.Size(112, 17)
        Me.rdoADSpecifiedAccount.TabIndex = 8
        Me.rdoADSpecifiedAccount.Text = "Specified Account"
        Me.rdoADSpecifiedAccount.UseVisualStyleBackColor = True
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.ForeColor = System.Drawing.Color.Gray
        Me.Label12.Location = New System.Drawing.Point(23, 65)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(241, 13)
        Me.Label12.TabIndex = 54
        Me.Label12.Text = "Specify the way to connect to the active directory"
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.ForeColor = System.Drawing.Color.Gray
        Me.Label15.Location = New System.Drawing.Point(44, 231)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(301, 13)
        Me.Label15.TabIndex = 57
        Me.Label15.Text = "Server authentication using the Login ID and Password below."
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.Location = New System.Drawing.Point(21, 26)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(251, 25)
        Me.Label14.TabIndex = 53
        Me.Label14.Text = "Active Directory Import"
        '
        'txtADPassword
        '
        Me.txtADPassword.Enabled = False
        Me.txtADPassword.Location = New System.Drawing.Point(106, 293)
        Me.txtADPassword.Name = "txtADPassword"
        Me.txtADPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtADPassword.Size = New System.Drawing.Size(177, 20)
        Me.txtADPassword.TabIndex = 10
        '
        'txtADLoginID
        '
        Me.txtADLoginID.Enabled = False
        Me.txtADLoginID.Location = New System.Drawing.Point(106, 257)
        Me.txtADLoginID.Name = "txtADLoginID"
        Me.txtADLoginID.Size = New System.Drawing.Size(177, 20)
        Me.txtADLoginID.TabIndex = 9
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.ForeColor = System.Drawing.Color.Gray
        Me.Label13.Location = New System.Drawing.Point(43, 179)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(249, 13)
        Me.Label13.TabIndex = 55
        Me.Label13.Text = "Windows authentication credentials of current user."
        '
        'rdoADCurrentAccount
        '
        Me.rdoADCurrentAccount.AutoSize = True
        Me.rdoADCurrentAccount.Checked = True
        Me.rdoADCurrentAccount.Location = New System.Drawing.Point(26, 155)
        Me.rdoADCurrentAccount.Name = "rdoADCurrentAccount"
        Me.rdoADCurrentAccount.Size = New System.Drawing.Size(102, 17)
        Me.rdoADCurrentAccount.TabIndex = 7
        Me.rdoADCurrentAccount.TabStop = True
        Me.rdoADCurrentAccount.Text = "Current Account"
        Me.rdoADCurrentAccount.UseVisualStyleBackColor = True
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(47, 260)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(53, 13)
        Me.Label16.TabIndex = 58
        Me.Label16.Text = "Login ID :"
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(47, 297)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(59, 13)
        Me.Label17.TabIndex = 60
        Me.Label17.Text = "Password :"
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(11, 8)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(307, 23)
        Me.ProgressBar1.TabIndex = 61
        Me.ProgressBar1.Visible = False
        '
        'btnPrev
        '
        Me.btnPrev.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnPrev.Location = New System.Drawing.Point(533, 7)
        Me.btnPrev.Name = "btnPrev"
        Me.btnPrev.Size = New System.Drawing.Size(97, 26)
        Me.btnPrev.TabIndex = 18
        Me.btnPrev.Text = "Previous"
        Me.btnPrev.UseVisualStyleBackColor = True
        '
        'btnDone
        '
        Me.btnDone.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnDone.Location = New System.Drawing.Point(739, 7)
        Me.btnDone.Name = "btnDone"
        Me.btnDone.Size = New System.Drawing.Size(97, 26)
        Me.btnDone.TabIndex = 63
        Me.btnDone.Text = "Done"
        Me.btnDone.UseVisualStyleBackColor = True
        '
        'btnClose
        '
        Me.btnClose.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnClose.Location = New System.Drawing.Point(739, 7)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(97, 26)
        Me.btnClose.TabIndex = 17
        Me.btnClose.Text = "Close"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'btnImport
        '
        Me.btnImport.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnImport.Location = New System.Drawing.Point(636, 7)
        Me.btnImport.Name = "btnImport"
        Me.btnImport.Size = New System.Drawing.Size(97, 26)
        Me.btnImport.TabIndex = 15
        Me.btnImport.Text = "Import"
        Me.btnImport.UseVisualStyleBackColor = True
        '
        'btnNext
        '
        Me.btnNext.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnNext.Location = New System.Drawing.Point(636, 7)
        Me.btnNext.Name = "btnNext"
        Me.btnNext.Size = New System.Drawing.Size(97, 26)
        Me.btnNext.TabIndex = 14
        Me.btnNext.Text = "Next"
        Me.btnNext.UseVisualStyleBackColor = True
        '
        'btnExport
        '
        Me.btnExport.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnExport.Location = New System.Drawing.Point(636, 7)
        Me.btnExport.Name = "btnExport"
        Me.btnExport.Size = New System.Drawing.Size(97, 26)
        Me.btnExport.TabIndex = 3
        Me.btnExport.Text = "Export"
        Me.btnExport.UseVisualStyleBackColor = True
        '
        'frmUserImportExport
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(847, 459)
        Me.Controls.Add(Me.SplitContainer1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmUserImportExport"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Users Import and Export"
        Me.pnlMain.ResumeLayout(False)
        Me.pnlMain.PerformLayout()
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.pnlACDirectoryUserList.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        CType(Me.dgvADUsersList, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlExportSuccess.ResumeLayout(False)
        Me.pnlExportSuccess.PerformLayout()
        Me.pnlImportSuccess.ResumeLayout(False)
        Me.pnlImportSuccess.PerformLayout()
        Me.pnlADImportMain.ResumeLayout(False)
        Me.pnlADImportMain.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlMain As System.Windows.Forms.Panel
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents rdoUserExport As System.Windows.Forms.RadioButton
    Friend WithEvents rdoUserImport As System.Windows.Forms.RadioButton
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents btnNext As System.Windows.Forms.Button
    Friend WithEvents btnPrev As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents btnExport As System.Windows.Forms.Button
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents btnImport As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents btnDone As System.Windows.Forms.Button
    Friend WithEvents lnkDownloadTemplate As System.Windows.Forms.LinkLabel
    Friend WithEvents pnlImportSuccess As System.Windows.Forms.Panel
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents lblProcessUser As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents lblProcessUserCount As System.Windows.Forms.Label
    Friend WithEvents lblNewUsers As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents pnlExportSuccess As System.Windows.Forms.Panel
    Friend WithEvents rdoADUserImport As System.Windows.Forms.RadioButton
    Friend WithEvents pnlADImportMain As System.Windows.Forms.Panel
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents pnlACDirectoryUserList As System.Windows.Forms.Panel
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents dgvADUsersList As System.Windows.Forms.DataGridView
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents rdoOverwrite As System.Windows.Forms.RadioButton
    Friend WithEvents rdoSkip As System.Windows.Forms.RadioButton
    Friend WithEvents btnImportBrowse As System.Windows.Forms.Button
    Friend WithEvents txtImportPath As System.Windows.Forms.TextBox
    Friend WithEvents txtLDAPHostName As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtADPassword As System.Windows.Forms.TextBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents txtADLoginID As System.Windows.Forms.TextBox
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents rdoADSpecifiedAccount As System.Windows.Forms.RadioButton
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents rdoADCurrentAccount As System.Windows.Forms.RadioButton
    Friend WithEvents lnkExportFile As System.Windows.Forms.LinkLabel
    Friend WithEvents dcSelect As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents dcLoginName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dcName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dcEmail As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dcPhone As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dcGender As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dcRole As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dcGroupName As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
