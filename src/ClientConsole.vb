' A per-client console form that reads plugin tables through the control center's SQL calls. It
' shows antivirus counts on a dashboard, lists the client's non-Linux computers in a grid, and
' queues maintenance scripts for selected rows. The constructor stores the control center and the
' client id, and each visibility change reloads settings, counts and the grid. Three buttons
' switch between the dashboard, devices and settings panels, showing one at a time. Grid menu
' items take the computer id from column 0 and open a screen, open a status dialog or insert
' scheduledscripts rows, while the save button writes the two auto-install checkboxes back.
Partial Public Class ClientConsole

    ''' <summary>
    ''' Client id as text, formatted into quoted WHERE clauses in every query below; it is set once,
    ''' in the constructor.
    ''' </summary>
    Private ClientID As String = ""

    ''' <summary>
    ''' Every query and statement goes through this object, so the constructor must set it before
    ''' any handler runs.
    ''' </summary>
    Private myICC As LabTech.Interfaces.IControlCenter

    Private Response As String = ""
    Private Access_Token As String = ""
    ''' <summary>
    ''' Holds the value of the 'ClientID' row in the properties table, not the client this console
    ''' is showing, which is ClientID above.
    ''' </summary>
    Private Client_ID As String = ""
   Private ClientSecret As String = ""

    Private MyAPI As New VelrarenAPIFunctions
    ''' <summary>
    ''' Compared against 1 to decide whether errors in LoadDevices and getAgentStatus are shown or
    ''' silently dropped.
    ''' </summary>
    Private DEBUG As Integer = 0
    Private TESTAPI As Integer = 0
    Public Sub New(ByVal ID As Integer, ByVal objClient As LabTech.Interfaces.IControlCenter)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        myICC = objClient
        ' The Integer is converted implicitly to its decimal text, so 42 becomes "42".
        ClientID = ID
    End Sub

   ''' <summary>
   ''' Runs whenever Visible changes, on hiding as well as showing, and each run repeats all the
   ''' queries below.
   ''' </summary>
   Private Sub ClientConsole_VisibleChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        ' A count, not the value itself. DEBUG equals 1 only when exactly one row is set to '1',
        ' so the debug message boxes appear only in that case.
        DEBUG = myICC.GetSQL("SELECT count(Value) FROM plugin_velraren_properties WHERE `Name` = 'DEBUG' and `Value` = '1'")
        TESTAPI = myICC.GetSQL("SELECT count(Value) FROM plugin_velraren_properties WHERE `Name` = 'TESTAPI' and `Value` = '1'")
        ' If(x, "") turns a Nothing result into an empty string.
        Client_ID = If(myICC.GetSQL("SELECT Value FROM plugin_velraren_properties WHERE `Name` = 'ClientID'"), "")
        ClientSecret = If(myICC.GetSQL("SELECT Value FROM plugin_velraren_properties WHERE `Name` = 'ClientSecret'"), "")

        ' Counts this client's agents whose definitions version differs from the highest version
        ' across all agents in the table; NOT LIKE with the maximum acts as the not-equal test,
        ' and the count goes straight into the label.
        lbl_OutOfDateDefs.Text = myICC.GetSQL(String.Format("Select count(DeviceID) FROM  `plugin_velraren_agents` WHERE ClientID = '{0}' and `AV_Version_VPS` NOT LIKE (SELECT max(AV_Version_VPS) FROM `plugin_velraren_agents`);", ClientID))
        lbl_OutOfDateAgents.Text = myICC.GetSQL(String.Format("Select count(DeviceID) FROM  `plugin_velraren_agents` WHERE ClientID = '{0}' and `AV_Version_Program` NOT LIKE (SELECT max(AV_Version_Program) FROM `plugin_velraren_agents`);", ClientID))
        ' Sums threat counts over every device id belonging to this client's agents.
        Dim VirusesDetected As String = If(myICC.GetSQL(String.Format("SELECT SUM(Threat_TotalCount) as ActiveThreats FROM plugin_velraren_av_counts WHERE DeviceID in (SELECT DeviceID FROM `plugin_velraren_agents` WHERE ClientID = '{0}' and DeviceID IS NOT NULL);", ClientID)), "")
        ' A result of "-9999" is displayed as "0"; any other text, including an empty string, is
        ' displayed unchanged.
        If VirusesDetected IsNot Nothing AndAlso (VirusesDetected = "-9999") Then
            lbl_VirusesDetected.Text = "0"
        Else
            lbl_VirusesDetected.Text = VirusesDetected
        End If
        Dim VirusesQuarntined As String = If(myICC.GetSQL(String.Format("SELECT SUM(Chest_TotalCount) as QuarntinedThreats FROM plugin_velraren_av_counts WHERE DeviceID in (SELECT DeviceID FROM `plugin_velraren_agents` WHERE ClientID = '{0}' and DeviceID IS NOT NULL);", ClientID)), "")
        If VirusesQuarntined IsNot Nothing AndAlso (VirusesQuarntined = "-9999") Then
            lbl_VirusesQuarntined.Text = "0"
        Else
            lbl_VirusesQuarntined.Text = VirusesQuarntined
        End If
    ' The grid is refilled after the labels, so it is current each time the form becomes visible.
    LoadDevices()
    End Sub

    ''' <summary>
    ''' Fills the device grid from one query and then colors the status and health cells; it is
    ''' called on visibility change and when the devices panel opens.
    ''' </summary>
    Private Sub LoadDevices()
        ' The left joins keep computers with no agent row, whose agent columns come back null.
        ' Online is 'Yes' when the last contact is within five minutes. The client name is reached
        ' through the agent's ClientID, but the filter uses the computer's ClientID.
        Dim s As String = String.Format("SELECT c.ComputerID, c.Name, IF(c.LastContact > date_add(now(),interval -5 minute),'Yes','No') As Online, l.Name as Location, d.Name as Client, a.Status, a.Health , IF(a.UninstallDate IS NOT NULL,'Yes','No') As AVUninstalled, IF(a.InstallDate IS NOT NULL,'Yes','No') As AVInstalled FROM computers c LEFT JOIN plugin_velraren_agents a ON c.ComputerID = a.ComputerID LEFT JOIN locations l on c.LocationID = l.LocationID Left Join clients d on d.ClientID = a.ClientID Where c.ClientID = '{0}' and c.OS NOT LIKE '%linux%'", ClientID)
        Dim dsComputers As DataSet = myICC.GetDataSet(s)
        ' The grid is cleared first, so a query that returns no rows leaves it empty.
        dgv_Velraren.Rows.Clear()
        ' With no rows the grid stays empty after the clear above.
        If dsComputers.Tables(0).Rows.Count > 0 Then
            ' Lets enumerate them into the data grid view control
            Try

                For i As Integer = 0 To dsComputers.Tables(0).Rows.Count - 1
                    ' Appending "" turns a DBNull column into an empty string, so computers
                    ' without an agent row give empty status, health and so on.
                    Dim compID As String = dsComputers.Tables(0).Rows(i)("ComputerID") & ""
                    Dim status As String = dsComputers.Tables(0).Rows(i)("Status") & ""
                    Dim health As String = dsComputers.Tables(0).Rows(i)("Health") & ""
                    Dim location As String = dsComputers.Tables(0).Rows(i)("Location") & ""
                    Dim client As String = dsComputers.Tables(0).Rows(i)("Client") & ""
                    Dim agent As String = dsComputers.Tables(0).Rows(i)("Name") & ""
                    Dim online As String = dsComputers.Tables(0).Rows(i)("Online") & ""
                    Dim avinstalled As String = dsComputers.Tables(0).Rows(i)("AVInstalled") & ""
                    Dim avuninstalled As String = dsComputers.Tables(0).Rows(i)("AVUninstalled") & ""
                    ' Empty status or health is replaced with "NONE", which the coloring pass
                    ' below then paints red.
                    If status = "" Then
                        status = "NONE"
                    End If
                    If health = "" Then
                        health = "NONE"
                    End If
                    ' Both icons start red and turn green only on an explicit 'Yes'.
                    Dim AgentOnline As Image = My.Resources.bullet_red
                    Dim AVinstalledImage As Image = My.Resources.red_shield
                    If online = "Yes" Then
                        AgentOnline = My.Resources.bullet_green
                    End If
                    If avinstalled = "Yes" Then
                        AVinstalledImage = My.Resources.green_shield
                    End If
                    ' Checked after the install flag, so an agent with both dates set, installed
                    ' and later uninstalled, shows the red shield.
                    If avuninstalled = "Yes" Then
                        AVinstalledImage = My.Resources.red_shield
                    End If

                    ' Column order is 0 id, 1 online icon, 2 name, 3 location, 4 shield, 5 status,
                    ' 6 health; the coloring pass and the menu handlers depend on indexes 0, 5 and
                    ' 6.
                    dgv_Velraren.Rows.Add(New Object() {compID, AgentOnline, agent, location, AVinstalledImage, status, health})
                Next

                ' Lets apply some text formatting if need be.
                For i As Integer = 0 To dgv_Velraren.Rows.Count - 1
                    ' Lets change the Datagrid text color based on the status === 
                    ' ACTIVE =======
                    If dgv_Velraren.Rows(i).Cells(5).Value <> "ACTIVE" Then
                        ' Any status other than exactly "ACTIVE", "NONE" included, is shown red.
                        dgv_Velraren.Rows(i).Cells(5).Style.ForeColor = Color.Red
                    Else
                        dgv_Velraren.Rows(i).Cells(5).Style.ForeColor = Color.Green
                    End If
                    ' SAFE ========
                    If dgv_Velraren.Rows(i).Cells(6).Value <> "SAFE" Then
                        ' Likewise, any health other than exactly "SAFE" is shown red.
                        dgv_Velraren.Rows(i).Cells(6).Style.ForeColor = Color.Red
                    Else
                        dgv_Velraren.Rows(i).Cells(6).Style.ForeColor = Color.Green
                    End If
                Next

            Catch exDevices As Exception
                ' Outside debug mode the error is swallowed, and the grid may keep the rows added
                ' before the failure.
                If DEBUG = 1 Then
                    MessageBox.Show(exDevices.Message)
                End If
            End Try
        End If
    End Sub
    Private Sub Btn_DashBoard_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_DashBoard.Click
        ' Each panel button makes its own panel visible and hides the other two.
        Panel_Dashboard.Visible = True
        Panel_Devices.Visible = False
        Panel_Settings.Visible = False
    End Sub

    Private Sub Btn_Devices_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_Devices.Click
        Panel_Dashboard.Visible = False
        Panel_Settings.Visible = False
        Panel_Devices.Visible = True


        ' Reloading here picks up agent changes made since the form was last shown.
        LoadDevices()
    End Sub

    Private Sub btn_Settings_Click(sender As Object, e As EventArgs) Handles btn_Settings.Click
         Panel_Dashboard.Visible = False
        Panel_Devices.Visible = False
        Panel_Settings.Visible = True
        ' Each count is of client rows with the flag set to '1'; a box is checked only when
        ' exactly one row matches.
        Dim AutoWorkstations As Integer = Integer.Parse(myICC.GetSQL(String.Format("SELECT Count(*) FROM plugin_velraren_clients WHERE AutoInstallWorkstation = '1' and ClientID = '{0}'", ClientID)))
        Dim AutoServers As Integer = Integer.Parse(myICC.GetSQL(String.Format("SELECT Count(*) FROM plugin_velraren_clients WHERE AutoInstallServers = '1' and ClientID = '{0}'", ClientID)))
        ' Boxes are only ever set to checked here, so a box already checked stays checked even if
        ' the count is now 0.
        If AutoWorkstations = 1 Then
            cbox_AutoDeployWorkstations.Checked = True
        End If
        If AutoServers = 1 Then
            cbox_AutoDeployServers.Checked = True
        End If
    End Sub
    Private Sub dgv_VelrarenSelect(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles dgv_Velraren.MouseClick
        ' Cells, row headers and column headers all get the agent menu; a click elsewhere leaves
        ' the current ContextMenuStrip as it is.
        Dim info As DataGridView.HitTestInfo = dgv_Velraren.HitTest(e.X, e.Y)
        If info.Type = DataGridViewHitTestType.Cell Then
            dgv_Velraren.ContextMenuStrip = AgentMenuStrip
        ElseIf info.Type = DataGridViewHitTestType.RowHeader Then
            dgv_Velraren.ContextMenuStrip = AgentMenuStrip
        ElseIf info.Type = DataGridViewHitTestType.ColumnHeader Then
            dgv_Velraren.ContextMenuStrip = AgentMenuStrip
        End If
    End Sub
    Private Sub Console_Click(sender As Object, e As EventArgs) Handles AgentMenuItem_Console.Click
        ' Uses the current row, not the selection, so only one computer is opened even when
        ' several rows are selected.
        Dim selectedrowindex As Integer = dgv_Velraren.CurrentRow.Index
        Dim strID As String = String.Format(dgv_Velraren(0, selectedrowindex).Value)
        ' On a control center that does not implement IControlCenter4, the click does nothing.
        If TypeOf myICC Is LabTech.Interfaces.IControlCenter4 Then
            CType(myICC, LabTech.Interfaces.IControlCenter4).OpenComputerScreen(strID)
        End If
    End Sub
    Private Sub AVScan_Click(sender As Object, e As EventArgs) Handles AgentMenuItem_Scan.Click
        ' Commits any pending cell edit before the selected rows are read.
        dgv_Velraren.EndEdit() 'end edits
        Dim row As DataGridViewRow
        For Each row In dgv_Velraren.SelectedRows
            Try
                Dim ComputerID As String = row.Cells(0).Value.ToString()
                ' The script id is looked up by name on every pass. A missing script makes Parse
                ' throw, which skips that row and shows why.
                Dim ScriptID As Integer = Integer.Parse(myICC.GetSQL("SELECT ScriptId FROM lt_scripts WHERE ScriptName = 'Velraren Business Maintenance'"))
                ' Always False here, so the priority below is always "8".
                Dim IsScheduled As Boolean = False

                ' Add one more that was selected.
                Dim SQLStatement As String = String.Format("Insert Into scheduledscripts (`ComputerID`,`ScriptID`,`NextRun`,`Interval`,`Repeat`,`Priority`,`Parameters`,`ScheduleType`,`EffectiveStartDate`) Values({0},{1},NOW(),0,false,{2},'CMD=SCANHOST|',{3},{4})", ComputerID, ScriptID, If(IsScheduled, "10", "8"), "1", "CURDATE()")
                ' With computer 57 and script 312, the values become
                ' (57,312,NOW(),0,false,8,'CMD=SCANHOST|',1,CURDATE()). Each selected row gets its
                ' own insert, and a failure on one row shows its message and moves on to the next.
                myICC.SetSQL(SQLStatement)
            Catch exAdd As Exception
                MessageBox.Show(exAdd.Message)
            End Try
        Next
    End Sub
    Private Sub AVUninstall_Click(sender As Object, e As EventArgs) Handles AgentMenuItem_Uninstall.Click
        dgv_Velraren.EndEdit() 'end edits
        Dim row As DataGridViewRow
        For Each row In dgv_Velraren.SelectedRows
            Try
                ' The per-row flow matches the scan handler; only the command parameter differs.
                Dim ComputerID As String = row.Cells(0).Value.ToString()
                Dim ScriptID As Integer = Integer.Parse(myICC.GetSQL("SELECT ScriptId FROM lt_scripts WHERE ScriptName = 'Velraren Business Maintenance'"))
                Dim IsScheduled As Boolean = False

                ' Add one more that was selected.
                Dim SQLStatement As String = String.Format("Insert Into scheduledscripts (`ComputerID`,`ScriptID`,`NextRun`,`Interval`,`Repeat`,`Priority`,`Parameters`,`ScheduleType`,`EffectiveStartDate`) Values({0},{1},NOW(),0,false,{2},'CMD=REMOVEAV|',{3},{4})", ComputerID, ScriptID, If(IsScheduled, "10", "8"), "1", "CURDATE()")
                ' Queues a one-off run with 'CMD=REMOVEAV|' for this computer.
                myICC.SetSQL(SQLStatement)
            Catch exAdd As Exception
                MessageBox.Show(exAdd.Message)
            End Try
        Next
    End Sub
    Private Sub AVInstall_Click(sender As Object, e As EventArgs) Handles AgentMenuItem_Install.Click
        dgv_Velraren.EndEdit() 'end edits
        ' Installs are scheduled only when exactly one client row has a non-null installer URL.
        ' Otherwise nothing is queued, and a message says why.
        If CInt(myICC.GetSQL(String.Format("SELECT count(WinInstallerURL) FROM plugin_velraren_clients Where ClientID = '{0}' and WinInstallerURL IS NOT NULL;", ClientID))) = 1 Then
            For Each row As DataGridViewRow In dgv_Velraren.SelectedRows
                Try
                    ' The computer id comes from grid column 0, as in the other menu handlers.
                    Dim ComputerID As String = row.Cells(0).Value.ToString()
                    Dim ScriptID As Integer = Integer.Parse(myICC.GetSQL("SELECT ScriptId FROM lt_scripts WHERE ScriptName = 'Velraren Business Maintenance'"))
                    Dim IsScheduled As Boolean = False

                    ' Add one more that was selected.
                    Dim SQLStatement As String = String.Format("Insert Into scheduledscripts (`ComputerID`,`ScriptID`,`NextRun`,`Interval`,`Repeat`,`Priority`,`Parameters`,`ScheduleType`,`EffectiveStartDate`) Values({0},{1},NOW(),0,false,{2},'CMD=INSTALL|',{3},{4})", ComputerID, ScriptID, If(IsScheduled, "10", "8"), "1", "CURDATE()")
                    ' Queues a one-off run with 'CMD=INSTALL|' for this computer.
                    myICC.SetSQL(SQLStatement)
                Catch exAdd As Exception
                    MessageBox.Show(exAdd.Message)
                End Try
            Next
        Else
            ' Reached when the count is 0 or greater than 1.
            MessageBox.Show("Maintenance service has not completetd yet for this company. Allow 1 hour after enabling a company for maintenance to complete.")
        End If
    End Sub

    Private Sub getAgentStatus(sender As Object, e As EventArgs) Handles AgentMenuItem_ViewStatus.Click
        Dim selectedrowindex As Integer = dgv_Velraren.CurrentRow.Index
        Dim strID As String = String.Format(dgv_Velraren(0, selectedrowindex).Value)
        ' Empty when the computer has no agent row, in which case no dialog opens.
        Dim DeviceID As String = If(myICC.GetSQL(String.Format("SELECT DeviceID FROM plugin_velraren_agents WHERE ComputerID = '{0}'", strID)), "")

        If DeviceID <> "" Then
            ' ShowDialog blocks the console until the status form closes.
            Dim form As DeviceStatusForm = New DeviceStatusForm(myICC,DeviceID)
            form.ShowDialog()
        Else
            If DEBUG = 1 Then
                MessageBox.Show("No Device ID")
            End If
        End If
    End Sub
    ''' <summary>
    ''' Writes both flags on every save, whichever boxes changed, and each UPDATE touches every
    ''' clients row with this ClientID.
    ''' </summary>
    Private Sub btn_SaveConfig_Click(sender As Object, e As EventArgs) Handles btn_SaveConfig.Click
        Try
            If Not cbox_AutoDeployServers.Checked Then
                ' Lets update it in the proper table every time it is unchecked.
                myICC.SetSQL(String.Format("UPDATE `plugin_velraren_clients` SET `AutoInstallServers` = '0' WHERE `ClientID` = '{0}'", ClientID))
            Else
                myICC.SetSQL(String.Format("UPDATE `plugin_velraren_clients` SET `AutoInstallServers` = '1' WHERE `ClientID` = '{0}'", ClientID))
            End If
            If Not cbox_AutoDeployWorkstations.Checked Then
                ' Lets update it in the proper table every time it is unchecked.
                myICC.SetSQL(String.Format("UPDATE `plugin_velraren_clients` SET `AutoInstallWorkstation` = '0' WHERE `ClientID` = '{0}'", ClientID))
            Else
                myICC.SetSQL(String.Format("UPDATE `plugin_velraren_clients` SET `AutoInstallWorkstation` = '1' WHERE `ClientID` = '{0}'", ClientID))
            End If
        Catch exSaveSettings As Exception
            ' A failure in the first UPDATE skips the second, and the message does not carry the
            ' exception text.
            MessageBox.Show("Failed saving settings")

        End Try
    End Sub

End Class
