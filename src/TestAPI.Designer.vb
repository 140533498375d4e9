<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TestAPI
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TestAPI))
        Me.tbox_Terminal = New System.Windows.Forms.RichTextBox()
        Me.btn_GetToken = New System.Windows.Forms.Button()
        Me.btn_GetMSP = New System.Windows.Forms.Button()
        Me.btn_GetInstaller = New System.Windows.Forms.Button()
        Me.btn_GetDevices = New System.Windows.Forms.Button()
        Me.btn_GetCompanies = New System.Windows.Forms.Button()
        Me.btn_AVThreat = New System.Windows.Forms.Button()
        Me.btn_AVChest = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'tbox_Terminal
        '
        Me.tbox_Terminal.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tbox_Terminal.Location = New System.Drawing.Point(12, 92)
        Me.tbox_Terminal.Name = "tbox_Terminal"
        Me.tbox_Terminal.Size = New System.Drawing.Size(776, 346)
        Me.tbox_Terminal.TabIndex = 0
        Me.tbox_Terminal.Text = ""
        '
        'btn_GetToken
        '
        Me.btn_GetToken.Location = New System.Drawing.Point(26, 12)
        Me.btn_GetToken.Name = "btn_GetToken"
        Me.btn_GetToken.Size = New System.Drawing.Size(88, 23)
        Me.btn_GetToken.TabIndex = 1
        Me.btn_GetToken.Text = "Get Token"
        Me.btn_GetToken.UseVisualStyleBackColor = True
        '
        'btn_GetMSP
        '
        Me.btn_GetMSP.Location = New System.Drawing.Point(26, 41)
        Me.btn_GetMSP.Name = "btn_GetMSP"
        Me.btn_GetMSP.Size = New System.Drawing.Size(88, 23)
        Me.btn_GetMSP.TabIndex = 2
        Me.btn_GetMSP.Text = "Get MSP Info"
        Me.btn_GetMSP.UseVisualStyleBackColor = True
        '
        'btn_GetInstaller
        '
        Me.btn_GetInstaller.Location = New System.Drawing.Point(120, 12)
        Me.btn_GetInstaller.Name = "btn_GetInstaller"
        Me.btn_GetInstaller.Size = New System.Drawing.Size(88, 23)
        Me.btn_GetInstaller.TabIndex = 3
        Me.btn_GetInstaller.Text = "Get Installer"
        Me.btn_GetInstaller.UseVisualStyleBackColor = True
        '
        'btn_GetDevices
        '
        Me.btn_GetDevices.Location = New System.Drawing.Point(120, 41)
        Me.btn_GetDevices.Name = "btn_GetDevices"
        Me.btn_GetDevices.Size = New System.Drawing.Size(88, 23)
        Me.btn_GetDevices.TabIndex = 4
        Me.btn_GetDevices.Text = "Get Devices"
        Me.btn_GetDevices.UseVisualStyleBackColor = True
        '
        'btn_GetCompanies
        '
        Me.btn_GetCompanies.Location = New System.Drawing.Point(214, 12)
        Me.btn_GetCompanies.Name = "btn_GetCompanies"
        Me.btn_GetCompanies.Size = New System.Drawing.Size(88, 23)
        Me.btn_GetCompanies.TabIndex = 5
        Me.btn_GetCompanies.Text = "Get Companies"
        Me.btn_GetCompanies.UseVisualStyleBackColor = True
        '
        'btn_AVThreat
        '
        Me.btn_AVThreat.Location = New System.Drawing.Point(308, 12)
        Me.btn_AVThreat.Name = "btn_AVThreat"
        Me.btn_AVThreat.Size = New System.Drawing.Size(122, 23)
        Me.btn_AVThreat.TabIndex = 6
        Me.btn_AVThreat.Text = "Get Device Threats"
        Me.btn_AVThreat.UseVisualStyleBackColor = True
        '
        'btn_AVChest
        '
        Me.btn_AVChest.Location = New System.Drawing.Point(308, 41)
        Me.btn_AVChest.Name = "btn_AVChest"
        Me.btn_AVChest.Size = New System.Drawing.Size(122, 23)
        Me.btn_AVChest.TabIndex = 7
        Me.btn_AVChest.Text = "Get Device Chest"
        Me.btn_AVChest.UseVisualStyleBackColor = True
        '
        'TestAPI
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(800, 450)
        Me.Controls.Add(Me.btn_AVChest)
        Me.Controls.Add(Me.btn_AVThreat)
        Me.Controls.Add(Me.btn_GetCompanies)
        Me.Controls.Add(Me.btn_GetDevices)
        Me.Controls.Add(Me.btn_GetInstaller)
        Me.Controls.Add(Me.btn_GetMSP)
        Me.Controls.Add(Me.btn_GetToken)
        Me.Controls.Add(Me.tbox_Terminal)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "TestAPI"
        Me.Text = "TestAPI"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents tbox_Terminal As System.Windows.Forms.RichTextBox
    Friend WithEvents btn_GetToken As Button
    Friend WithEvents btn_GetMSP As Button
    Friend WithEvents btn_GetInstaller As Button
    Friend WithEvents btn_GetDevices As Button
    Friend WithEvents btn_GetCompanies As Button
    Friend WithEvents btn_AVThreat As Button
    Friend WithEvents btn_AVChest As Button
End Class
