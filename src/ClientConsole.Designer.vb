<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ClientConsole
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.btn_Settings = New System.Windows.Forms.Button()
        Me.btn_DashBoard = New System.Windows.Forms.Button()
        Me.btn_Devices = New System.Windows.Forms.Button()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.MainPanel = New System.Windows.Forms.Panel()
        Me.Panel_Settings = New System.Windows.Forms.Panel()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.cbox_AutoDeployServers = New System.Windows.Forms.CheckBox()
        Me.cbox_AutoDeployWorkstations = New System.Windows.Forms.CheckBox()
        Me.btn_SaveConfig = New System.Windows.Forms.Button()
        Me.Panel_Dashboard = New System.Windows.Forms.Panel()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.lbl_OutOfDateDefs = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.PictureBox5 = New System.Windows.Forms.PictureBox()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.lbl_VirusesQuarntined = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.PictureBox4 = New System.Windows.Forms.PictureBox()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.lbl_VirusesDetected = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.PictureBox3 = New System.Windows.Forms.PictureBox()
        Me.Widget_OutOfDate = New System.Windows.Forms.Panel()
        Me.lbl_OutOfDateAgents = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.Panel_Devices = New System.Windows.Forms.Panel()
        Me.dgv_Velraren = New System.Windows.Forms.DataGridView()
        Me.ComputerID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Online = New System.Windows.Forms.DataGridViewImageColumn()
        Me.Agent = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.LocationName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.AV = New System.Windows.Forms.DataGridViewImageColumn()
        Me.Status = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Health = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.AgentMenuStrip = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.AgentMenuItem_Console = New System.Windows.Forms.ToolStripMenuItem()
        Me.AgentMenuItem_ViewStatus = New System.Windows.Forms.ToolStripMenuItem()
        Me.AgentMenuItem_Scan = New System.Windows.Forms.ToolStripMenuItem()
        Me.AgentMenuItem_Install = New System.Windows.Forms.ToolStripMenuItem()
        Me.AgentMenuItem_Uninstall = New System.Windows.Forms.ToolStripMenuItem()
        Me.Panel1.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MainPanel.SuspendLayout()
        Me.Panel_Settings.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.Panel_Dashboard.SuspendLayout()
        Me.Panel4.SuspendLayout()
        CType(Me.PictureBox5, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel3.SuspendLayout()
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel2.SuspendLayout()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Widget_OutOfDate.SuspendLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel_Devices.SuspendLayout()
        CType(Me.dgv_Velraren, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.AgentMenuStrip.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(28, Byte), Integer), CType(CType(56, Byte), Integer))
        Me.Panel1.Controls.Add(Me.btn_Settings)
        Me.Panel1.Controls.Add(Me.btn_DashBoard)
        Me.Panel1.Controls.Add(Me.btn_Devices)
        Me.Panel1.Controls.Add(Me.PictureBox1)
        Me.Panel1.Location = New System.Drawing.Point(1, -2)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(228, 540)
        Me.Panel1.TabIndex = 1
        '
        'btn_Settings
        '
        Me.btn_Settings.FlatAppearance.BorderSize = 0
        Me.btn_Settings.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(24, Byte), Integer), CType(CType(144, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.btn_Settings.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(24, Byte), Integer), CType(CType(144, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.btn_Settings.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn_Settings.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Settings.ForeColor = System.Drawing.Color.FromArgb(CType(CType(127, Byte), Integer), CType(CType(143, Byte), Integer), CType(CType(164, Byte), Integer))
        Me.btn_Settings.Image = My.Resources.Resources.Accounts_icon
        Me.btn_Settings.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btn_Settings.Location = New System.Drawing.Point(15, 132)
        Me.btn_Settings.Name = "btn_Settings"
        Me.btn_Settings.Size = New System.Drawing.Size(186, 33)
        Me.btn_Settings.TabIndex = 6
        Me.btn_Settings.Text = "Settings"
        Me.btn_Settings.UseVisualStyleBackColor = True
        '
        'btn_DashBoard
        '
        Me.btn_DashBoard.FlatAppearance.BorderSize = 0
        Me.btn_DashBoard.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(24, Byte), Integer), CType(CType(144, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.btn_DashBoard.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(24, Byte), Integer), CType(CType(144, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.btn_DashBoard.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn_DashBoard.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_DashBoard.ForeColor = System.Drawing.Color.FromArgb(CType(CType(127, Byte), Integer), CType(CType(143, Byte), Integer), CType(CType(164, Byte), Integer))
        Me.btn_DashBoard.Image = My.Resources.Resources.home_icon
        Me.btn_DashBoard.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btn_DashBoard.Location = New System.Drawing.Point(14, 65)
        Me.btn_DashBoard.Name = "btn_DashBoard"
        Me.btn_DashBoard.Size = New System.Drawing.Size(186, 33)
        Me.btn_DashBoard.TabIndex = 5
        Me.btn_DashBoard.Text = "Dashboard"
        Me.btn_DashBoard.UseVisualStyleBackColor = True
        '
        'btn_Devices
        '
        Me.btn_Devices.FlatAppearance.BorderSize = 0
        Me.btn_Devices.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(24, Byte), Integer), CType(CType(144, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.btn_Devices.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(24, Byte), Integer), CType(CType(144, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.btn_Devices.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn_Devices.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Devices.ForeColor = System.Drawing.Color.FromArgb(CType(CType(127, Byte), Integer), CType(CType(143, Byte), Integer), CType(CType(164, Byte), Integer))
        Me.btn_Devices.Image = My.Resources.Resources.devices_icon
        Me.btn_Devices.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btn_Devices.Location = New System.Drawing.Point(14, 98)
        Me.btn_Devices.Name = "btn_Devices"
        Me.btn_Devices.Size = New System.Drawing.Size(186, 33)
        Me.btn_Devices.TabIndex = 4
        Me.btn_Devices.Text = "Devices"
        Me.btn_Devices.UseVisualStyleBackColor = True
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = My.Resources.Resources.logo_velraren_business_rgb_negative
        Me.PictureBox1.Location = New System.Drawing.Point(4, 3)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(221, 56)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox1.TabIndex = 0
        Me.PictureBox1.TabStop = False
        '
        'MainPanel
        '
        Me.MainPanel.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.MainPanel.Controls.Add(Me.Panel_Settings)
        Me.MainPanel.Controls.Add(Me.Panel_Dashboard)
        Me.MainPanel.Controls.Add(Me.Panel_Devices)
        Me.MainPanel.Location = New System.Drawing.Point(231, 1)
        Me.MainPanel.Name = "MainPanel"
        Me.MainPanel.Size = New System.Drawing.Size(702, 536)
        Me.MainPanel.TabIndex = 4
        '
        'Panel_Settings
        '
        Me.Panel_Settings.Controls.Add(Me.GroupBox1)
        Me.Panel_Settings.Controls.Add(Me.btn_SaveConfig)
        Me.Panel_Settings.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel_Settings.Location = New System.Drawing.Point(0, 0)
        Me.Panel_Settings.Name = "Panel_Settings"
        Me.Panel_Settings.Size = New System.Drawing.Size(702, 536)
        Me.Panel_Settings.TabIndex = 3
        Me.Panel_Settings.Visible = False
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.cbox_AutoDeployServers)
        Me.GroupBox1.Controls.Add(Me.cbox_AutoDeployWorkstations)
        Me.GroupBox1.Location = New System.Drawing.Point(24, 63)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(339, 154)
        Me.GroupBox1.TabIndex = 5
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Auto Deploy Antivirus"
        '
        'cbox_AutoDeployServers
        '
        Me.cbox_AutoDeployServers.AutoSize = True
        Me.cbox_AutoDeployServers.Location = New System.Drawing.Point(39, 76)
        Me.cbox_AutoDeployServers.Name = "cbox_AutoDeployServers"
        Me.cbox_AutoDeployServers.Size = New System.Drawing.Size(146, 17)
        Me.cbox_AutoDeployServers.TabIndex = 1
        Me.cbox_AutoDeployServers.Text = "Auto deploy to any server"
        Me.cbox_AutoDeployServers.UseVisualStyleBackColor = True
        '
        'cbox_AutoDeployWorkstations
        '
        Me.cbox_AutoDeployWorkstations.AutoSize = True
        Me.cbox_AutoDeployWorkstations.Location = New System.Drawing.Point(39, 42)
        Me.cbox_AutoDeployWorkstations.Name = "cbox_AutoDeployWorkstations"
        Me.cbox_AutoDeployWorkstations.Size = New System.Drawing.Size(165, 17)
        Me.cbox_AutoDeployWorkstations.TabIndex = 0
        Me.cbox_AutoDeployWorkstations.Text = "Auto deply to any workstation"
        Me.cbox_AutoDeployWorkstations.UseVisualStyleBackColor = True
        '
        'btn_SaveConfig
        '
        Me.btn_SaveConfig.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn_SaveConfig.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_SaveConfig.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btn_SaveConfig.Image = My.Resources.Resources.tool_icon
        Me.btn_SaveConfig.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btn_SaveConfig.Location = New System.Drawing.Point(490, 423)
        Me.btn_SaveConfig.Name = "btn_SaveConfig"
        Me.btn_SaveConfig.Size = New System.Drawing.Size(148, 33)
        Me.btn_SaveConfig.TabIndex = 4
        Me.btn_SaveConfig.Text = "Save Settings"
        Me.btn_SaveConfig.UseVisualStyleBackColor = True
        '
        'Panel_Dashboard
        '
        Me.Panel_Dashboard.Controls.Add(Me.Panel4)
        Me.Panel_Dashboard.Controls.Add(Me.Panel3)
        Me.Panel_Dashboard.Controls.Add(Me.Panel2)
        Me.Panel_Dashboard.Controls.Add(Me.Widget_OutOfDate)
        Me.Panel_Dashboard.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel_Dashboard.Location = New System.Drawing.Point(0, 0)
        Me.Panel_Dashboard.Name = "Panel_Dashboard"
        Me.Panel_Dashboard.Size = New System.Drawing.Size(702, 536)
        Me.Panel_Dashboard.TabIndex = 2
        '
        'Panel4
        '
        Me.Panel4.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.Panel4.Controls.Add(Me.lbl_OutOfDateDefs)
        Me.Panel4.Controls.Add(Me.Label7)
        Me.Panel4.Controls.Add(Me.PictureBox5)
        Me.Panel4.Location = New System.Drawing.Point(353, 44)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(217, 115)
        Me.Panel4.TabIndex = 4
        '
        'lbl_OutOfDateDefs
        '
        Me.lbl_OutOfDateDefs.Font = New System.Drawing.Font("Arial", 24.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_OutOfDateDefs.ForeColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lbl_OutOfDateDefs.Location = New System.Drawing.Point(18, 46)
        Me.lbl_OutOfDateDefs.Name = "lbl_OutOfDateDefs"
        Me.lbl_OutOfDateDefs.Size = New System.Drawing.Size(113, 38)
        Me.lbl_OutOfDateDefs.TabIndex = 2
        Me.lbl_OutOfDateDefs.Text = "0"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.ForeColor = System.Drawing.SystemColors.ControlDark
        Me.Label7.Location = New System.Drawing.Point(12, 20)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(134, 16)
        Me.Label7.TabIndex = 1
        Me.Label7.Text = "Out of date definitions"
        '
        'PictureBox5
        '
        Me.PictureBox5.Image = My.Resources.Resources.outdated_defs
        Me.PictureBox5.Location = New System.Drawing.Point(154, 39)
        Me.PictureBox5.Name = "PictureBox5"
        Me.PictureBox5.Size = New System.Drawing.Size(49, 45)
        Me.PictureBox5.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox5.TabIndex = 0
        Me.PictureBox5.TabStop = False
        '
        'Panel3
        '
        Me.Panel3.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.Panel3.Controls.Add(Me.lbl_VirusesQuarntined)
        Me.Panel3.Controls.Add(Me.Label5)
        Me.Panel3.Controls.Add(Me.PictureBox4)
        Me.Panel3.Location = New System.Drawing.Point(353, 215)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(217, 115)
        Me.Panel3.TabIndex = 2
        '
        'lbl_VirusesQuarntined
        '
        Me.lbl_VirusesQuarntined.Font = New System.Drawing.Font("Arial", 24.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_VirusesQuarntined.ForeColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lbl_VirusesQuarntined.Location = New System.Drawing.Point(18, 46)
        Me.lbl_VirusesQuarntined.Name = "lbl_VirusesQuarntined"
        Me.lbl_VirusesQuarntined.Size = New System.Drawing.Size(100, 38)
        Me.lbl_VirusesQuarntined.TabIndex = 2
        Me.lbl_VirusesQuarntined.Text = "0"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.SystemColors.ControlDark
        Me.Label5.Location = New System.Drawing.Point(12, 20)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(119, 16)
        Me.Label5.TabIndex = 1
        Me.Label5.Text = "Viruses Quarntined"
        '
        'PictureBox4
        '
        Me.PictureBox4.Image = My.Resources.Resources.Shield_Icon
        Me.PictureBox4.Location = New System.Drawing.Point(154, 39)
        Me.PictureBox4.Name = "PictureBox4"
        Me.PictureBox4.Size = New System.Drawing.Size(49, 45)
        Me.PictureBox4.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox4.TabIndex = 0
        Me.PictureBox4.TabStop = False
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.Panel2.Controls.Add(Me.lbl_VirusesDetected)
        Me.Panel2.Controls.Add(Me.Label3)
        Me.Panel2.Controls.Add(Me.PictureBox3)
        Me.Panel2.Location = New System.Drawing.Point(59, 215)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(217, 115)
        Me.Panel2.TabIndex = 1
        '
        'lbl_VirusesDetected
        '
        Me.lbl_VirusesDetected.Font = New System.Drawing.Font("Arial", 24.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_VirusesDetected.ForeColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lbl_VirusesDetected.Location = New System.Drawing.Point(18, 46)
        Me.lbl_VirusesDetected.Name = "lbl_VirusesDetected"
        Me.lbl_VirusesDetected.Size = New System.Drawing.Size(100, 38)
        Me.lbl_VirusesDetected.TabIndex = 2
        Me.lbl_VirusesDetected.Text = "0"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlDark
        Me.Label3.Location = New System.Drawing.Point(12, 20)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(108, 16)
        Me.Label3.TabIndex = 1
        Me.Label3.Text = "Viruses Detected"
        '
        'PictureBox3
        '
        Me.PictureBox3.Image = My.Resources.Resources.globe_icon
        Me.PictureBox3.Location = New System.Drawing.Point(154, 39)
        Me.PictureBox3.Name = "PictureBox3"
        Me.PictureBox3.Size = New System.Drawing.Size(49, 45)
        Me.PictureBox3.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox3.TabIndex = 0
        Me.PictureBox3.TabStop = False
        '
        'Widget_OutOfDate
        '
        Me.Widget_OutOfDate.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.Widget_OutOfDate.Controls.Add(Me.lbl_OutOfDateAgents)
        Me.Widget_OutOfDate.Controls.Add(Me.Label1)
        Me.Widget_OutOfDate.Controls.Add(Me.PictureBox2)
        Me.Widget_OutOfDate.Location = New System.Drawing.Point(59, 44)
        Me.Widget_OutOfDate.Name = "Widget_OutOfDate"
        Me.Widget_OutOfDate.Size = New System.Drawing.Size(217, 115)
        Me.Widget_OutOfDate.TabIndex = 0
        '
        'lbl_OutOfDateAgents
        '
        Me.lbl_OutOfDateAgents.Font = New System.Drawing.Font("Arial", 24.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_OutOfDateAgents.ForeColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lbl_OutOfDateAgents.Location = New System.Drawing.Point(18, 46)
        Me.lbl_OutOfDateAgents.Name = "lbl_OutOfDateAgents"
        Me.lbl_OutOfDateAgents.Size = New System.Drawing.Size(100, 38)
        Me.lbl_OutOfDateAgents.TabIndex = 2
        Me.lbl_OutOfDateAgents.Text = "0"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlDark
        Me.Label1.Location = New System.Drawing.Point(12, 20)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(115, 16)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Out of date agents"
        '
        'PictureBox2
        '
        Me.PictureBox2.Image = My.Resources.Resources.Geog_icon
        Me.PictureBox2.Location = New System.Drawing.Point(154, 39)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(49, 45)
        Me.PictureBox2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox2.TabIndex = 0
        Me.PictureBox2.TabStop = False
        '
        'Panel_Devices
        '
        Me.Panel_Devices.Controls.Add(Me.dgv_Velraren)
        Me.Panel_Devices.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel_Devices.Location = New System.Drawing.Point(0, 0)
        Me.Panel_Devices.Name = "Panel_Devices"
        Me.Panel_Devices.Size = New System.Drawing.Size(702, 536)
        Me.Panel_Devices.TabIndex = 0
        Me.Panel_Devices.Visible = False
        '
        'dgv_Velraren
        '
        Me.dgv_Velraren.AllowUserToAddRows = False
        Me.dgv_Velraren.AllowUserToDeleteRows = False
        Me.dgv_Velraren.AllowUserToResizeColumns = False
        Me.dgv_Velraren.AllowUserToResizeRows = False
        Me.dgv_Velraren.BackgroundColor = System.Drawing.SystemColors.Window
        Me.dgv_Velraren.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.dgv_Velraren.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgv_Velraren.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ComputerID, Me.Online, Me.Agent, Me.LocationName, Me.AV, Me.Status, Me.Health})
        Me.dgv_Velraren.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgv_Velraren.Location = New System.Drawing.Point(0, 0)
        Me.dgv_Velraren.Name = "dgv_Velraren"
        Me.dgv_Velraren.ReadOnly = True
        Me.dgv_Velraren.RowHeadersVisible = False
        Me.dgv_Velraren.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgv_Velraren.Size = New System.Drawing.Size(702, 536)
        Me.dgv_Velraren.TabIndex = 1
        '
        'ComputerID
        '
        Me.ComputerID.HeaderText = "ID"
        Me.ComputerID.Name = "ComputerID"
        Me.ComputerID.ReadOnly = True
        Me.ComputerID.Visible = False
        '
        'Online
        '
        Me.Online.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.Online.HeaderText = ""
        Me.Online.Name = "Online"
        Me.Online.ReadOnly = True
        Me.Online.Width = 25
        '
        'Agent
        '
        Me.Agent.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.Agent.HeaderText = "Agent"
        Me.Agent.Name = "Agent"
        Me.Agent.ReadOnly = True
        '
        'LocationName
        '
        Me.LocationName.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.LocationName.HeaderText = "Location"
        Me.LocationName.Name = "LocationName"
        Me.LocationName.ReadOnly = True
        '
        'AV
        '
        Me.AV.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.AV.HeaderText = "AV"
        Me.AV.Name = "AV"
        Me.AV.ReadOnly = True
        Me.AV.Width = 35
        '
        'Status
        '
        Me.Status.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.Status.HeaderText = "Status"
        Me.Status.Name = "Status"
        Me.Status.ReadOnly = True
        Me.Status.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.Status.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'Health
        '
        Me.Health.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.Health.HeaderText = "Health"
        Me.Health.Name = "Health"
        Me.Health.ReadOnly = True
        Me.Health.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.Health.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'AgentMenuStrip
        '
        Me.AgentMenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AgentMenuItem_Console, Me.AgentMenuItem_ViewStatus, Me.AgentMenuItem_Scan, Me.AgentMenuItem_Install, Me.AgentMenuItem_Uninstall})
        Me.AgentMenuStrip.Name = "AgentMenuStrip"
        Me.AgentMenuStrip.Size = New System.Drawing.Size(153, 114)
        '
        'AgentMenuItem_Console
        '
        Me.AgentMenuItem_Console.Image = My.Resources.Resources.comp_icon
        Me.AgentMenuItem_Console.Name = "AgentMenuItem_Console"
        Me.AgentMenuItem_Console.Size = New System.Drawing.Size(152, 22)
        Me.AgentMenuItem_Console.Text = "Open Console"
        '
        'AgentMenuItem_ViewStatus
        '
        Me.AgentMenuItem_ViewStatus.Image = My.Resources.Resources.edit
        Me.AgentMenuItem_ViewStatus.Name = "AgentMenuItem_ViewStatus"
        Me.AgentMenuItem_ViewStatus.Size = New System.Drawing.Size(152, 22)
        Me.AgentMenuItem_ViewStatus.Text = "View Status"
        '
        'AgentMenuItem_Scan
        '
        Me.AgentMenuItem_Scan.Image = My.Resources.Resources.save
        Me.AgentMenuItem_Scan.Name = "AgentMenuItem_Scan"
        Me.AgentMenuItem_Scan.Size = New System.Drawing.Size(152, 22)
        Me.AgentMenuItem_Scan.Text = "Scan Agent"
        '
        'AgentMenuItem_Install
        '
        Me.AgentMenuItem_Install.Image = My.Resources.Resources.shield
        Me.AgentMenuItem_Install.Name = "AgentMenuItem_Install"
        Me.AgentMenuItem_Install.Size = New System.Drawing.Size(152, 22)
        Me.AgentMenuItem_Install.Text = "Install Velraren"
        '
        'AgentMenuItem_Uninstall
        '
        Me.AgentMenuItem_Uninstall.Image = My.Resources.Resources.delete
        Me.AgentMenuItem_Uninstall.Name = "AgentMenuItem_Uninstall"
        Me.AgentMenuItem_Uninstall.Size = New System.Drawing.Size(152, 22)
        Me.AgentMenuItem_Uninstall.Text = "Uninstall Velraren"
        '
        'ClientConsole
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.MainPanel)
        Me.Controls.Add(Me.Panel1)
        Me.Name = "ClientConsole"
        Me.Size = New System.Drawing.Size(934, 538)
        Me.Panel1.ResumeLayout(False)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MainPanel.ResumeLayout(False)
        Me.Panel_Settings.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.Panel_Dashboard.ResumeLayout(False)
        Me.Panel4.ResumeLayout(False)
        Me.Panel4.PerformLayout()
        CType(Me.PictureBox5, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Widget_OutOfDate.ResumeLayout(False)
        Me.Widget_OutOfDate.PerformLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel_Devices.ResumeLayout(False)
        CType(Me.dgv_Velraren, System.ComponentModel.ISupportInitialize).EndInit()
        Me.AgentMenuStrip.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents btn_DashBoard As System.Windows.Forms.Button
    Friend WithEvents btn_Devices As System.Windows.Forms.Button
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents MainPanel As System.Windows.Forms.Panel
    Friend WithEvents Panel_Dashboard As System.Windows.Forms.Panel
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents lbl_VirusesQuarntined As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents PictureBox4 As System.Windows.Forms.PictureBox
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents lbl_VirusesDetected As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents PictureBox3 As System.Windows.Forms.PictureBox
    Friend WithEvents Widget_OutOfDate As System.Windows.Forms.Panel
    Friend WithEvents lbl_OutOfDateAgents As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents Panel_Devices As System.Windows.Forms.Panel
    Friend WithEvents dgv_Velraren As System.Windows.Forms.DataGridView
    Friend WithEvents ComputerID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Online As System.Windows.Forms.DataGridViewImageColumn
    Friend WithEvents Agent As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents LocationName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents AV As System.Windows.Forms.DataGridViewImageColumn
    Friend WithEvents Status As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Health As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents AgentMenuStrip As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents AgentMenuItem_Console As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AgentMenuItem_ViewStatus As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AgentMenuItem_Scan As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AgentMenuItem_Install As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AgentMenuItem_Uninstall As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents lbl_OutOfDateDefs As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents PictureBox5 As System.Windows.Forms.PictureBox
    Friend WithEvents btn_Settings As System.Windows.Forms.Button
    Friend WithEvents Panel_Settings As System.Windows.Forms.Panel
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents cbox_AutoDeployServers As System.Windows.Forms.CheckBox
    Friend WithEvents cbox_AutoDeployWorkstations As System.Windows.Forms.CheckBox
    Friend WithEvents btn_SaveConfig As System.Windows.Forms.Button

End Class
