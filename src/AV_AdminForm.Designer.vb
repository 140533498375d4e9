<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AV_AdminForm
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
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AV_AdminForm))
        Me.dgv_Clients = New System.Windows.Forms.DataGridView()
        Me.ClientID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CheckBox = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.ClientEnabled = New System.Windows.Forms.DataGridViewImageColumn()
        Me.ClientName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Locations = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.WinAgents = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.MacAgents = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Company_ID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.pbox_Gears = New System.Windows.Forms.PictureBox()
        Me.btn_DisableClients = New System.Windows.Forms.Button()
        Me.btn_EnableClients = New System.Windows.Forms.Button()
        CType(Me.dgv_Clients, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbox_Gears, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'dgv_Clients
        '
        Me.dgv_Clients.AllowUserToAddRows = False
        Me.dgv_Clients.AllowUserToDeleteRows = False
        Me.dgv_Clients.AllowUserToResizeColumns = False
        Me.dgv_Clients.AllowUserToResizeRows = False
        Me.dgv_Clients.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgv_Clients.BackgroundColor = System.Drawing.SystemColors.ControlLightLight
        Me.dgv_Clients.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        Me.dgv_Clients.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgv_Clients.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ClientID, Me.CheckBox, Me.ClientEnabled, Me.ClientName, Me.Locations, Me.WinAgents, Me.MacAgents, Me.Company_ID})
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgv_Clients.DefaultCellStyle = DataGridViewCellStyle3
        Me.dgv_Clients.Location = New System.Drawing.Point(12, 36)
        Me.dgv_Clients.Name = "dgv_Clients"
        Me.dgv_Clients.RowHeadersVisible = False
        Me.dgv_Clients.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.dgv_Clients.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgv_Clients.Size = New System.Drawing.Size(491, 271)
        Me.dgv_Clients.TabIndex = 0
        '
        'ClientID
        '
        Me.ClientID.HeaderText = "ClientID"
        Me.ClientID.Name = "ClientID"
        Me.ClientID.Visible = False
        '
        'CheckBox
        '
        Me.CheckBox.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.CheckBox.HeaderText = ""
        Me.CheckBox.Name = "CheckBox"
        Me.CheckBox.Width = 30
        '
        'ClientEnabled
        '
        Me.ClientEnabled.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.ColumnHeader
        Me.ClientEnabled.HeaderText = "Enabled"
        Me.ClientEnabled.Name = "ClientEnabled"
        Me.ClientEnabled.Width = 52
        '
        'ClientName
        '
        Me.ClientName.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        DataGridViewCellStyle4.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle4.ForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle4.SelectionForeColor = System.Drawing.Color.Black
        Me.ClientName.DefaultCellStyle = DataGridViewCellStyle4
        Me.ClientName.HeaderText = "Client"
        Me.ClientName.Name = "ClientName"
        Me.ClientName.ReadOnly = True
        '
        'Locations
        '
        Me.Locations.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.ColumnHeader
        Me.Locations.HeaderText = "Locations"
        Me.Locations.Name = "Locations"
        Me.Locations.ReadOnly = True
        Me.Locations.Width = 78
        '
        'WinAgents
        '
        Me.WinAgents.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.ColumnHeader
        Me.WinAgents.HeaderText = "Windows"
        Me.WinAgents.Name = "WinAgents"
        Me.WinAgents.ReadOnly = True
        Me.WinAgents.Width = 76
        '
        'MacAgents
        '
        Me.MacAgents.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.ColumnHeader
        Me.MacAgents.HeaderText = "Macs"
        Me.MacAgents.Name = "MacAgents"
        Me.MacAgents.ReadOnly = True
        Me.MacAgents.Width = 58
        '
        'Company_ID
        '
        Me.Company_ID.HeaderText = "ID"
        Me.Company_ID.Name = "Company_ID"
        Me.Company_ID.ReadOnly = True
        Me.Company_ID.Visible = False
        '
        'Timer1
        '
        '
        'pbox_Gears
        '
        Me.pbox_Gears.Image = Global.GalbeDex.My.Resources.Resources.loader
        Me.pbox_Gears.Location = New System.Drawing.Point(121, 317)
        Me.pbox_Gears.Name = "pbox_Gears"
        Me.pbox_Gears.Size = New System.Drawing.Size(25, 25)
        Me.pbox_Gears.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pbox_Gears.TabIndex = 5
        Me.pbox_Gears.TabStop = False
        Me.pbox_Gears.Visible = False
        '
        'btn_DisableClients
        '
        Me.btn_DisableClients.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btn_DisableClients.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn_DisableClients.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_DisableClients.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btn_DisableClients.Image = Global.GalbeDex.My.Resources.Resources.shield
        Me.btn_DisableClients.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btn_DisableClients.Location = New System.Drawing.Point(332, 313)
        Me.btn_DisableClients.Name = "btn_DisableClients"
        Me.btn_DisableClients.Size = New System.Drawing.Size(172, 33)
        Me.btn_DisableClients.TabIndex = 4
        Me.btn_DisableClients.Text = "Disable Client(s)"
        Me.btn_DisableClients.UseVisualStyleBackColor = True
        '
        'btn_EnableClients
        '
        Me.btn_EnableClients.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btn_EnableClients.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn_EnableClients.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_EnableClients.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btn_EnableClients.Image = Global.GalbeDex.My.Resources.Resources.shield
        Me.btn_EnableClients.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btn_EnableClients.Location = New System.Drawing.Point(156, 313)
        Me.btn_EnableClients.Name = "btn_EnableClients"
        Me.btn_EnableClients.Size = New System.Drawing.Size(170, 33)
        Me.btn_EnableClients.TabIndex = 3
        Me.btn_EnableClients.Text = "   Enable Client(s)"
        Me.btn_EnableClients.UseVisualStyleBackColor = True
        '
        'AV_AdminForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.ClientSize = New System.Drawing.Size(516, 373)
        Me.Controls.Add(Me.pbox_Gears)
        Me.Controls.Add(Me.btn_DisableClients)
        Me.Controls.Add(Me.btn_EnableClients)
        Me.Controls.Add(Me.dgv_Clients)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "AV_AdminForm"
        Me.Text = "Velraren Business - Clients"
        CType(Me.dgv_Clients, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbox_Gears, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents dgv_Clients As System.Windows.Forms.DataGridView
    Friend WithEvents btn_EnableClients As System.Windows.Forms.Button
    Friend WithEvents btn_DisableClients As System.Windows.Forms.Button
    Friend WithEvents ClientID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CheckBox As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents ClientEnabled As System.Windows.Forms.DataGridViewImageColumn
    Friend WithEvents ClientName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Locations As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents WinAgents As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents MacAgents As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Company_ID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents pbox_Gears As System.Windows.Forms.PictureBox
End Class
