<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DeviceStatusForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DeviceStatusForm))
        Me.tbox_Terminal = New System.Windows.Forms.RichTextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.lbl_AgentName = New System.Windows.Forms.Label()
        Me.lbl_ClientName = New System.Windows.Forms.Label()
        Me.lbl_Status = New System.Windows.Forms.Label()
        Me.lbl_Health = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'tbox_Terminal
        '
        Me.tbox_Terminal.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tbox_Terminal.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.tbox_Terminal.Location = New System.Drawing.Point(12, 52)
        Me.tbox_Terminal.Name = "tbox_Terminal"
        Me.tbox_Terminal.Size = New System.Drawing.Size(525, 386)
        Me.tbox_Terminal.TabIndex = 1
        Me.tbox_Terminal.Text = ""
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(33, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(38, 13)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Agent:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(308, 7)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(37, 13)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Status"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(308, 25)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(38, 13)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "Health"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(33, 30)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(36, 13)
        Me.Label4.TabIndex = 5
        Me.Label4.Text = "Client:"
        '
        'lbl_AgentName
        '
        Me.lbl_AgentName.AutoSize = True
        Me.lbl_AgentName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_AgentName.ForeColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lbl_AgentName.Location = New System.Drawing.Point(78, 9)
        Me.lbl_AgentName.Name = "lbl_AgentName"
        Me.lbl_AgentName.Size = New System.Drawing.Size(0, 13)
        Me.lbl_AgentName.TabIndex = 6
        '
        'lbl_ClientName
        '
        Me.lbl_ClientName.AutoSize = True
        Me.lbl_ClientName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_ClientName.ForeColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lbl_ClientName.Location = New System.Drawing.Point(78, 30)
        Me.lbl_ClientName.Name = "lbl_ClientName"
        Me.lbl_ClientName.Size = New System.Drawing.Size(0, 13)
        Me.lbl_ClientName.TabIndex = 7
        '
        'lbl_Status
        '
        Me.lbl_Status.AutoSize = True
        Me.lbl_Status.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Status.ForeColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lbl_Status.Location = New System.Drawing.Point(351, 9)
        Me.lbl_Status.Name = "lbl_Status"
        Me.lbl_Status.Size = New System.Drawing.Size(0, 13)
        Me.lbl_Status.TabIndex = 8
        '
        'lbl_Health
        '
        Me.lbl_Health.AutoSize = True
        Me.lbl_Health.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Health.ForeColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lbl_Health.Location = New System.Drawing.Point(351, 25)
        Me.lbl_Health.Name = "lbl_Health"
        Me.lbl_Health.Size = New System.Drawing.Size(0, 13)
        Me.lbl_Health.TabIndex = 9
        '
        'DeviceStatusForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(547, 450)
        Me.Controls.Add(Me.lbl_Health)
        Me.Controls.Add(Me.lbl_Status)
        Me.Controls.Add(Me.lbl_ClientName)
        Me.Controls.Add(Me.lbl_AgentName)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.tbox_Terminal)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "DeviceStatusForm"
        Me.Text = "Device Status"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents tbox_Terminal As System.Windows.Forms.RichTextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents lbl_AgentName As System.Windows.Forms.Label
    Friend WithEvents lbl_ClientName As System.Windows.Forms.Label
    Friend WithEvents lbl_Status As System.Windows.Forms.Label
    Friend WithEvents lbl_Health As System.Windows.Forms.Label
End Class
