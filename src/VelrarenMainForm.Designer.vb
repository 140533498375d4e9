<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class VelrarenMainForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(VelrarenMainForm))
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.btn_OnlinePortal = New System.Windows.Forms.Button()
        Me.btn_DashBoard = New System.Windows.Forms.Button()
        Me.btn_Devices = New System.Windows.Forms.Button()
        Me.btn_Settings = New System.Windows.Forms.Button()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.dgv_Velraren = New System.Windows.Forms.DataGridView()
        Me.ComputerID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Online = New System.Windows.Forms.DataGridViewImageColumn()
        Me.Agent = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ClientName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.LocationName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.AV = New System.Windows.Forms.DataGridViewImageColumn()
        Me.Status = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Health = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ClientID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.MainPanel = New System.Windows.Forms.Panel()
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
        Me.Panel_Settings = New System.Windows.Forms.Panel()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.tbox_Password = New System.Windows.Forms.TextBox()
        Me.tbox_Email = New System.Windows.Forms.TextBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.rb_SpeedNormal = New System.Windows.Forms.RadioButton()
        Me.rb_SpeedFast = New System.Windows.Forms.RadioButton()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.tbox_Client_Secret = New System.Windows.Forms.TextBox()
        Me.tbox_Client_ID = New System.Windows.Forms.TextBox()
        Me.btn_SaveConfig = New System.Windows.Forms.Button()
        Me.Panel_Devices = New System.Windows.Forms.Panel()
        Me.AgentMenuStrip = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.AgentMenuItem_Console = New System.Windows.Forms.ToolStripMenuItem()
        Me.AgentMenuItem_ClientConsole = New System.Windows.Forms.ToolStripMenuItem()
        Me.AgentMenuItem_ViewStatus = New System.Windows.Forms.ToolStripMenuItem()
        Me.AgentMenuItem_Scan = New System.Windows.Forms.ToolStripMenuItem()
        Me.AgentMenuItem_Uninstall = New System.Windows.Forms.ToolStripMenuItem()
        Me.btn_TestAPI = New System.Windows.Forms.Button()
        Me.btn_EnableClients = New System.Windows.Forms.Button()
        Me.Panel1.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgv_Velraren, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MainPanel.SuspendLayout()
        Me.Panel_Dashboard.SuspendLayout()
        Me.Panel4.SuspendLayout()
        CType(Me.PictureBox5, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel3.SuspendLayout()
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel2.SuspendLayout()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Widget_OutOfDate.SuspendLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel_Settings.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.Panel_Devices.SuspendLayout()
        Me.AgentMenuStrip.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(28, Byte), Integer), CType(CType(56, Byte), Integer))
        Me.Panel1.Controls.Add(Me.btn_OnlinePortal)
        Me.Panel1.Controls.Add(Me.btn_DashBoard)
        Me.Panel1.Controls.Add(Me.btn_Devices)
        Me.Panel1.Controls.Add(Me.btn_Settings)
        Me.Panel1.Controls.Add(Me.PictureBox1)
        Me.Panel1.Location = New System.Drawing.Point(-2, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(228, 540)
        Me.Panel1.TabIndex = 0
        '
        'btn_OnlinePortal
        '
        Me.btn_OnlinePortal.FlatAppearance.BorderSize = 0
        Me.btn_OnlinePortal.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(24, Byte), Integer), CType(CType(144, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.btn_OnlinePortal.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(24, Byte), Integer), CType(CType(144, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.btn_OnlinePortal.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn_OnlinePortal.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_OnlinePortal.ForeColor = System.Drawing.Color.FromArgb(CType(CType(127, Byte), Integer), CType(CType(143, Byte), Integer), CType(CType(164, Byte), Integer))
        Me.btn_OnlinePortal.Image = My.Resources.Resources.Advanced_icon
        Me.btn_OnlinePortal.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btn_OnlinePortal.Location = New System.Drawing.Point(14, 493)
        Me.btn_OnlinePortal.Name = "btn_OnlinePortal"
        Me.btn_OnlinePortal.Size = New System.Drawing.Size(186, 33)
        Me.btn_OnlinePortal.TabIndex = 6
        Me.btn_OnlinePortal.Text = "Online Portal"
        Me.btn_OnlinePortal.UseVisualStyleBackColor = True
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
        Me.btn_Settings.Location = New System.Drawing.Point(14, 133)
        Me.btn_Settings.Name = "btn_Settings"
        Me.btn_Settings.Size = New System.Drawing.Size(186, 33)
        Me.btn_Settings.TabIndex = 3
        Me.btn_Settings.Text = "Settings"
        Me.btn_Settings.UseVisualStyleBackColor = True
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
        'dgv_Velraren
        '
        Me.dgv_Velraren.AllowUserToAddRows = False
        Me.dgv_Velraren.AllowUserToDeleteRows = False
        Me.dgv_Velraren.AllowUserToResizeColumns = False
        Me.dgv_Velraren.AllowUserToResizeRows = False
        Me.dgv_Velraren.BackgroundColor = System.Drawing.SystemColors.Window
        Me.dgv_Velraren.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.dgv_Velraren.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgv_Velraren.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ComputerID, Me.Online, Me.Agent, Me.ClientName, Me.LocationName, Me.AV, Me.Status, Me.Health, Me.ClientID})
        Me.dgv_Velraren.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgv_Velraren.Location = New System.Drawing.Point(0, 0)
        Me.dgv_Velraren.Name = "dgv_Velraren"
        Me.dgv_Velraren.ReadOnly = True
        Me.dgv_Velraren.RowHeadersVisible = False
        Me.dgv_Velraren.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgv_Velraren.Size = New System.Drawing.Size(678, 480)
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
        'ClientName
        '
        Me.ClientName.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.ClientName.HeaderText = "Client"
        Me.ClientName.Name = "ClientName"
        Me.ClientName.ReadOnly = True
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
        'ClientID
        '
        Me.ClientID.HeaderText = "ClientID"
        Me.ClientID.Name = "ClientID"
        Me.ClientID.ReadOnly = True
        Me.ClientID.Visible = False
        '
        'MainPanel
        '
        Me.MainPanel.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.MainPanel.Controls.Add(Me.Panel_Dashboard)
        Me.MainPanel.Controls.Add(Me.Panel_Settings)
        Me.MainPanel.Controls.Add(Me.Panel_Devices)
        Me.MainPanel.Location = New System.Drawing.Point(230, 56)
        Me.MainPanel.Name = "MainPanel"
        Me.MainPanel.Size = New System.Drawing.Size(678, 480)
        Me.MainPanel.TabIndex = 3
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
        Me.Panel_Dashboard.Size = New System.Drawing.Size(678, 480)
        Me.Panel_Dashboard.TabIndex = 2
        '
        'Panel4
        '
        Me.Panel4.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.Panel4.Controls.Add(Me.lbl_OutOfDateDefs)
        Me.Panel4.Controls.Add(Me.Label7)
        Me.Panel4.Controls.Add(Me.PictureBox5)
        Me.Panel4.Location = New System.Drawing.Point(345, 21)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(217, 115)
        Me.Panel4.TabIndex = 3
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
        Me.Panel3.Location = New System.Drawing.Point(345, 188)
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
        Me.lbl_VirusesQuarntined.Size = New System.Drawing.Size(113, 38)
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
        Me.Panel2.Location = New System.Drawing.Point(46, 188)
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
        Me.lbl_VirusesDetected.Size = New System.Drawing.Size(118, 38)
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
        Me.Widget_OutOfDate.Location = New System.Drawing.Point(46, 21)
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
        Me.lbl_OutOfDateAgents.Size = New System.Drawing.Size(118, 38)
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
        Me.Label1.Size = New System.Drawing.Size(124, 16)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Out of date software"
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
        'Panel_Settings
        '
        Me.Panel_Settings.Controls.Add(Me.GroupBox3)
        Me.Panel_Settings.Controls.Add(Me.GroupBox2)
        Me.Panel_Settings.Controls.Add(Me.GroupBox1)
        Me.Panel_Settings.Controls.Add(Me.btn_SaveConfig)
        Me.Panel_Settings.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel_Settings.Location = New System.Drawing.Point(0, 0)
        Me.Panel_Settings.Name = "Panel_Settings"
        Me.Panel_Settings.Size = New System.Drawing.Size(678, 480)
        Me.Panel_Settings.TabIndex = 1
        Me.Panel_Settings.Visible = False
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Label6)
        Me.GroupBox3.Controls.Add(Me.Label8)
        Me.GroupBox3.Controls.Add(Me.tbox_Password)
        Me.GroupBox3.Controls.Add(Me.tbox_Email)
        Me.GroupBox3.Location = New System.Drawing.Point(24, 223)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(339, 154)
        Me.GroupBox3.TabIndex = 7
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Web Portal Access"
        Me.GroupBox3.Visible = False
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(43, 37)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(32, 13)
        Me.Label6.TabIndex = 0
        Me.Label6.Text = "Email"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(43, 83)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(53, 13)
        Me.Label8.TabIndex = 1
        Me.Label8.Text = "Password"
        '
        'tbox_Password
        '
        Me.tbox_Password.Location = New System.Drawing.Point(46, 99)
        Me.tbox_Password.Name = "tbox_Password"
        Me.tbox_Password.Size = New System.Drawing.Size(228, 20)
        Me.tbox_Password.TabIndex = 3
        '
        'tbox_Email
        '
        Me.tbox_Email.Location = New System.Drawing.Point(46, 53)
        Me.tbox_Email.Name = "tbox_Email"
        Me.tbox_Email.Size = New System.Drawing.Size(228, 20)
        Me.tbox_Email.TabIndex = 2
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.rb_SpeedNormal)
        Me.GroupBox2.Controls.Add(Me.rb_SpeedFast)
        Me.GroupBox2.Location = New System.Drawing.Point(403, 63)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(183, 154)
        Me.GroupBox2.TabIndex = 6
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Automation Speed"
        '
        'rb_SpeedNormal
        '
        Me.rb_SpeedNormal.AutoSize = True
        Me.rb_SpeedNormal.Checked = True
        Me.rb_SpeedNormal.Location = New System.Drawing.Point(38, 83)
        Me.rb_SpeedNormal.Name = "rb_SpeedNormal"
        Me.rb_SpeedNormal.Size = New System.Drawing.Size(58, 17)
        Me.rb_SpeedNormal.TabIndex = 1
        Me.rb_SpeedNormal.TabStop = True
        Me.rb_SpeedNormal.Text = "Normal"
        Me.rb_SpeedNormal.UseVisualStyleBackColor = True
        '
        'rb_SpeedFast
        '
        Me.rb_SpeedFast.AutoSize = True
        Me.rb_SpeedFast.Location = New System.Drawing.Point(38, 42)
        Me.rb_SpeedFast.Name = "rb_SpeedFast"
        Me.rb_SpeedFast.Size = New System.Drawing.Size(45, 17)
        Me.rb_SpeedFast.TabIndex = 0
        Me.rb_SpeedFast.Text = "Fast"
        Me.rb_SpeedFast.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.tbox_Client_Secret)
        Me.GroupBox1.Controls.Add(Me.tbox_Client_ID)
        Me.GroupBox1.Location = New System.Drawing.Point(24, 63)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(339, 154)
        Me.GroupBox1.TabIndex = 5
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "API Access"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(43, 37)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(47, 13)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "Client ID"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(43, 83)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(88, 13)
        Me.Label4.TabIndex = 1
        Me.Label4.Text = "Client Secret Key"
        '
        'tbox_Client_Secret
        '
        Me.tbox_Client_Secret.Location = New System.Drawing.Point(46, 99)
        Me.tbox_Client_Secret.Name = "tbox_Client_Secret"
        Me.tbox_Client_Secret.Size = New System.Drawing.Size(228, 20)
        Me.tbox_Client_Secret.TabIndex = 3
        '
        'tbox_Client_ID
        '
        Me.tbox_Client_ID.Location = New System.Drawing.Point(46, 53)
        Me.tbox_Client_ID.Name = "tbox_Client_ID"
        Me.tbox_Client_ID.Size = New System.Drawing.Size(228, 20)
        Me.tbox_Client_ID.TabIndex = 2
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
        'Panel_Devices
        '
        Me.Panel_Devices.Controls.Add(Me.dgv_Velraren)
        Me.Panel_Devices.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel_Devices.Location = New System.Drawing.Point(0, 0)
        Me.Panel_Devices.Name = "Panel_Devices"
        Me.Panel_Devices.Size = New System.Drawing.Size(678, 480)
        Me.Panel_Devices.TabIndex = 0
        Me.Panel_Devices.Visible = False
        '
        'AgentMenuStrip
        '
        Me.AgentMenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AgentMenuItem_Console, Me.AgentMenuItem_ClientConsole, Me.AgentMenuItem_ViewStatus, Me.AgentMenuItem_Scan, Me.AgentMenuItem_Uninstall})
        Me.AgentMenuStrip.Name = "AgentMenuStrip"
        Me.AgentMenuStrip.Size = New System.Drawing.Size(184, 114)
        '
        'AgentMenuItem_Console
        '
        Me.AgentMenuItem_Console.Image = My.Resources.Resources.comp_icon
        Me.AgentMenuItem_Console.Name = "AgentMenuItem_Console"
        Me.AgentMenuItem_Console.Size = New System.Drawing.Size(183, 22)
        Me.AgentMenuItem_Console.Text = "Open Console"
        '
        'AgentMenuItem_ClientConsole
        '
        Me.AgentMenuItem_ClientConsole.Image = My.Resources.Resources.home_icon
        Me.AgentMenuItem_ClientConsole.Name = "AgentMenuItem_ClientConsole"
        Me.AgentMenuItem_ClientConsole.Size = New System.Drawing.Size(183, 22)
        Me.AgentMenuItem_ClientConsole.Text = "Open Client Console"
        '
        'AgentMenuItem_ViewStatus
        '
        Me.AgentMenuItem_ViewStatus.Image = My.Resources.Resources.edit
        Me.AgentMenuItem_ViewStatus.Name = "AgentMenuItem_ViewStatus"
        Me.AgentMenuItem_ViewStatus.Size = New System.Drawing.Size(183, 22)
        Me.AgentMenuItem_ViewStatus.Text = "View Status"
        '
        'AgentMenuItem_Scan
        '
        Me.AgentMenuItem_Scan.Image = My.Resources.Resources.save
        Me.AgentMenuItem_Scan.Name = "AgentMenuItem_Scan"
        Me.AgentMenuItem_Scan.Size = New System.Drawing.Size(183, 22)
        Me.AgentMenuItem_Scan.Text = "Scan Agent"
        '
        'AgentMenuItem_Uninstall
        '
        Me.AgentMenuItem_Uninstall.Image = My.Resources.Resources.delete
        Me.AgentMenuItem_Uninstall.Name = "AgentMenuItem_Uninstall"
        Me.AgentMenuItem_Uninstall.Size = New System.Drawing.Size(183, 22)
        Me.AgentMenuItem_Uninstall.Text = "Uninstall Velraren"
        '
        'btn_TestAPI
        '
        Me.btn_TestAPI.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn_TestAPI.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_TestAPI.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btn_TestAPI.Image = My.Resources.Resources.shield
        Me.btn_TestAPI.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btn_TestAPI.Location = New System.Drawing.Point(551, 8)
        Me.btn_TestAPI.Name = "btn_TestAPI"
        Me.btn_TestAPI.Size = New System.Drawing.Size(114, 33)
        Me.btn_TestAPI.TabIndex = 4
        Me.btn_TestAPI.Text = "  Test API"
        Me.btn_TestAPI.UseVisualStyleBackColor = True
        Me.btn_TestAPI.Visible = False
        '
        'btn_EnableClients
        '
        Me.btn_EnableClients.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn_EnableClients.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_EnableClients.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btn_EnableClients.Image = My.Resources.Resources.shield
        Me.btn_EnableClients.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btn_EnableClients.Location = New System.Drawing.Point(720, 8)
        Me.btn_EnableClients.Name = "btn_EnableClients"
        Me.btn_EnableClients.Size = New System.Drawing.Size(148, 33)
        Me.btn_EnableClients.TabIndex = 2
        Me.btn_EnableClients.Text = "   Enable Clients"
        Me.btn_EnableClients.UseVisualStyleBackColor = True
        '
        'VelrarenMainForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(242, Byte), Integer), CType(CType(242, Byte), Integer), CType(CType(242, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(914, 538)
        Me.Controls.Add(Me.btn_TestAPI)
        Me.Controls.Add(Me.MainPanel)
        Me.Controls.Add(Me.btn_EnableClients)
        Me.Controls.Add(Me.Panel1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "VelrarenMainForm"
        Me.Text = "Velraren AV Console"
        Me.Panel1.ResumeLayout(False)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgv_Velraren, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MainPanel.ResumeLayout(False)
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
        Me.Panel_Settings.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.Panel_Devices.ResumeLayout(False)
        Me.AgentMenuStrip.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents dgv_Velraren As System.Windows.Forms.DataGridView
    Friend WithEvents btn_EnableClients As System.Windows.Forms.Button
    Friend WithEvents btn_Settings As System.Windows.Forms.Button
    Friend WithEvents btn_DashBoard As System.Windows.Forms.Button
    Friend WithEvents btn_Devices As System.Windows.Forms.Button
    Friend WithEvents btn_OnlinePortal As System.Windows.Forms.Button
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
    Friend WithEvents Panel_Settings As System.Windows.Forms.Panel
    Friend WithEvents Panel_Devices As System.Windows.Forms.Panel
    Friend WithEvents btn_SaveConfig As System.Windows.Forms.Button
    Friend WithEvents tbox_Client_Secret As System.Windows.Forms.TextBox
    Friend WithEvents tbox_Client_ID As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents btn_TestAPI As System.Windows.Forms.Button
    Friend WithEvents AgentMenuStrip As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents AgentMenuItem_Scan As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AgentMenuItem_Uninstall As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AgentMenuItem_ViewStatus As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AgentMenuItem_Console As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents rb_SpeedNormal As System.Windows.Forms.RadioButton
    Friend WithEvents rb_SpeedFast As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents lbl_OutOfDateDefs As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents PictureBox5 As System.Windows.Forms.PictureBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents tbox_Password As System.Windows.Forms.TextBox
    Friend WithEvents tbox_Email As System.Windows.Forms.TextBox
    Friend WithEvents ComputerID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Online As System.Windows.Forms.DataGridViewImageColumn
    Friend WithEvents Agent As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ClientName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents LocationName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents AV As System.Windows.Forms.DataGridViewImageColumn
    Friend WithEvents Status As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Health As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ClientID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents AgentMenuItem_ClientConsole As System.Windows.Forms.ToolStripMenuItem
End Class
