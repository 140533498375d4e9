' Provides the plugin's main window inside the host console. On load it checks the user's class,
' reads settings and dashboard counts from plugin_velraren_properties and
' plugin_velraren_av_counts, and fills the settings boxes. Three navigation buttons switch among
' the dashboard, devices and settings panels, and opening the devices panel reloads the agent grid
' from the database. Saving writes the settings back in one batched call, then asks
' VelrarenAPIFunctions for an access token and an account. The grid's context menu opens host
' screens or a status dialog, or queues the maintenance script for each selected row.
Imports LabTech.Interfaces

Public Class VelrarenMainForm
    ''' <summary>
    ''' The constructor stores the same host object twice. myICC runs SQL and is passed to child
    ''' dialogs. myICC2 supplies UserClasses and UserID.
    ''' </summary>
    Private myICC As IControlCenter
    Private myICC2 As IControlCenter2
    Private Response As String = ""
    Private Access_Token As String = ""
    Private Client_ID As String = ""
    Private ClientSecret As String = ""
    Private MyAPI As VelrarenAPIFunctions = New VelrarenAPIFunctions
    ''' <summary>
    ''' DEBUG, TestApiEnabled and CMDSPEED hold the result of a count query, so 1 means the matching
    ''' property row has Value '1'. Error message boxes appear only when DEBUG is 1.
    ''' </summary>
    Private DEBUG As Integer = 0
    Private TestApiEnabled As Integer = 0
    Private CMDSPEED As Integer = 0
    ''' <summary>
    ''' Class IDs are kept as the strings returned by the query and matched against the user's class
    ''' list in Load.
    ''' </summary>
    Private SuperAdminID As String = ""
    Private VelrarenID As String = ""
    Private WebPortalUser As String = ""
    Private WebPortalPass As String = ""

    Public Sub New(ByVal objClient As IControlCenter)
        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        myICC = objClient
        myICC2 = objClient
    End Sub

    Private Sub VelrarenMainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Both class IDs are looked up by name on every load. The access test combines them with
        ' Or rather than OrElse, so both Contains checks always run.
        SuperAdminID = myICC.GetSQL("SELECT ClassID FROM userclasses Where Name = 'Super Admin'")
        VelrarenID = myICC.GetSQL("SELECT ClassID FROM userclasses Where Name = 'VelrarenBusiness'")
        ' Access needs the user to be in the Super Admin or VelrarenBusiness user class, looked up
        ' by name. Otherwise the form closes while it is still loading.
        If myICC2.UserClasses.Contains(SuperAdminID) Or myICC2.UserClasses.Contains(VelrarenID) Then
            ' Counting rows where Name is DEBUG and Value is '1' gives 1 when the flag is set and
            ' 0 otherwise. The result is then stored as an Integer.
            DEBUG = myICC.GetSQL("SELECT count(Value) FROM plugin_velraren_properties WHERE `Name` = 'DEBUG' and `Value` = '1'")
            TestApiEnabled = myICC.GetSQL("SELECT count(Value) FROM plugin_velraren_properties WHERE `Name` = 'TESTAPI' and `Value` = '1'")
            ' If(..., "") turns a Nothing result into an empty string. The value "-9999" is also
            ' treated as unset further down.
            Client_ID = (If(myICC.GetSQL("SELECT Value FROM plugin_velraren_properties WHERE `Name` = 'ClientID'"), ""))
            ClientSecret = (If(myICC.GetSQL("SELECT Value FROM plugin_velraren_properties WHERE `Name` = 'ClientSecret'"), ""))
            WebPortalUser = (If(myICC.GetSQL("SELECT Value FROM plugin_velraren_properties WHERE `Name` = 'WebPortalUser'"), ""))
            WebPortalPass = (If(myICC.GetSQL("SELECT Value FROM plugin_velraren_properties WHERE `Name` = 'WebPortalPass'"), ""))
            CMDSPEED = myICC.GetSQL("SELECT Count(Value) AS CMDSPEED FROM plugin_velraren_properties WHERE `Name` = 'CMDSPEED' and `Value` = '1';")
            ' Sums the threat totals across all rows. For example, rows holding 3 and 4 show "7".
            ' "-9999" is shown as "0", and any other text, including empty, is shown as it is.
            Dim ActiveThreats As String = (If(myICC.GetSQL("SELECT SUM(Threat_TotalCount) as AcitveThreats FROM plugin_velraren_av_counts;"), ""))
            If ActiveThreats IsNot Nothing AndAlso ActiveThreats = "-9999" Then
                lbl_VirusesDetected.Text = "0"
            Else
                lbl_VirusesDetected.Text = ActiveThreats
            End If
            Dim QuarntinedThreats As String = (If(myICC.GetSQL("SELECT SUM(Chest_TotalCount) as QuarntinedThreats FROM plugin_velraren_av_counts;"), ""))
            If QuarntinedThreats IsNot Nothing AndAlso QuarntinedThreats = "-9999" Then
                lbl_VirusesQuarntined.Text = "0"
            Else
                lbl_VirusesQuarntined.Text = QuarntinedThreats
            End If

            ' NOT LIKE with a pattern that has no wildcards acts as an inequality test. Every
            ' agent whose version differs from the highest stored version is therefore counted.
            ' Rows with a NULL version give NULL and are not counted.
            lbl_OutOfDateAgents.Text = myICC.GetSQL("Select count(DeviceID) FROM  `plugin_velraren_agents` WHERE `AV_Version_Program` NOT LIKE (SELECT max(AV_Version_Program) FROM `plugin_velraren_agents`);")
            lbl_OutOfDateDefs.Text = myICC.GetSQL("Select count(DeviceID) FROM  `plugin_velraren_agents` WHERE `AV_Version_VPS` NOT LIKE (SELECT max(AV_Version_VPS) FROM `plugin_velraren_agents`);")
            ' A count of 1 selects the fast radio button. Any other value selects normal.
            If CMDSPEED = 1 Then
                rb_SpeedFast.Checked = True
                rb_SpeedNormal.Checked = False
            Else
                rb_SpeedFast.Checked = False
                rb_SpeedNormal.Checked = True
            End If
            ' An empty or "-9999" client ID counts as not configured. In that case the settings
            ' panel is shown instead of the dashboard, so credentials can be entered first.
            If Client_ID <> "" AndAlso Client_ID <> "-9999" Then
                tbox_Client_ID.Text = Client_ID
            Else
                Panel_Dashboard.Visible = False
                Panel_Devices.Visible = False
                Panel_Settings.Visible = True
            End If
            If ClientSecret <> "" AndAlso ClientSecret <> "-9999" Then
                tbox_Client_Secret.Text = ClientSecret
            End If
            If WebPortalUser <> "" AndAlso WebPortalUser <> "-9999" Then
                tbox_Email.Text = WebPortalUser
            End If
            If WebPortalPass <> "" AndAlso WebPortalPass <> "-9999" Then
                tbox_Password.Text = WebPortalPass
            End If
            ' This is the only place the test button is made visible. Otherwise it keeps its
            ' designer setting.
            If TestApiEnabled = 1 Then
                btn_TestAPI.Visible = True
            End If
        Else
            MessageBox.Show("Current Automate user is not allowed to manage Velraren Business globally. Please see your Automate Super Admin for permissions.")
            ' Closing from inside Load ends the form before the user can work with it.
            Me.Close()
        End If
    End Sub

    Private Sub LoadDevices()
        ' Inner joins to usersec and users, filtered on the current user's ID, keep only computers
        ' this user has a permission row for. Agents with an UninstallDate are left out. Online is
        ' 'Yes' when the last contact was within five minutes.
        Dim SQLQuery As String = String.Format("SELECT a.ComputerID, a.ClientID, a.Name, IF(c.LastContact > date_add(now(),interval -5 minute),'Yes','No') As Online, l.Name as Location, d.Name as Client, a.Status, a.Health , IF(a.InstallDate IS NOT NULL,'Yes','No') As AVInstalled FROM plugin_velraren_agents a Left JOIN computers c ON a.ComputerID = c.ComputerID LEFT JOIN locations l on c.LocationID = l.LocationID Left Join clients d on d.ClientID = a.ClientID JOIN usersec ON usersec.ComputerID = c.ComputerID JOIN users ON users.userid = usersec.userid Where a.UninstallDate IS NULL and users.UserID = '{0}'", myICC2.UserID)
        Dim ds As DataSet = myICC.GetDataSet(SQLQuery)
        ' The grid is cleared first, so an empty result leaves it empty.
        dgv_Velraren.Rows.Clear()
        If ds.Tables(0).Rows.Count > 0 Then
            Try
                For x = 0 To ds.Tables(0).Rows.Count - 1
                    ' In Visual Basic, concatenating DBNull with "" gives an empty string, so NULL
                    ' columns become "".
                    Dim compID As String = ds.Tables(0).Rows(x)("ComputerID") & ""
                    Dim clientIdText As String = ds.Tables(0).Rows(x)("ClientID") & ""
                    Dim statusText As String = ds.Tables(0).Rows(x)("Status") & ""
                    Dim healthText As String = ds.Tables(0).Rows(x)("Health") & ""
                    Dim locationText As String = ds.Tables(0).Rows(x)("Location") & ""
                    Dim Client As String = ds.Tables(0).Rows(x)("Client") & ""
                    Dim Agent As String = ds.Tables(0).Rows(x)("Name") & ""
                    Dim Online As String = ds.Tables(0).Rows(x)("Online") & ""
                    Dim AVInstalled As String = ds.Tables(0).Rows(x)("AVInstalled") & ""
                    ' An empty status or health becomes "NONE", which the colouring pass below
                    ' paints red.
                    If statusText = "" Then
                        statusText = "NONE"
                    End If
                    If healthText = "" Then
                        healthText = "NONE"
                    End If
                    ' Images default to red and switch to green only on an exact "Yes".
                    Dim OnlineImage As Image = My.Resources.bullet_red
                    Dim AVImage As Image = My.Resources.red_shield
                    If Online = "Yes" Then
                        OnlineImage = My.Resources.bullet_green
                    End If
                    If AVInstalled = "Yes" Then
                        AVImage = My.Resources.green_shield
                    End If
                    ' The argument order fixes the column indexes the other handlers rely on.
                    ' Column 0 is ComputerID, 6 is status, 7 is health and 8 is ClientID.
                    dgv_Velraren.Rows.Add(compID, OnlineImage, Agent, Client, locationText, AVImage, statusText, healthText, clientIdText)
                Next
                ' Status turns green only for "ACTIVE" and health only for "SAFE". Every other
                ' value, including "NONE", is red.
                For x = 0 To dgv_Velraren.Rows.Count - 1
                    If dgv_Velraren.Rows(x).Cells(6).Value <> "ACTIVE" Then
                        dgv_Velraren.Rows(x).Cells(6).Style.ForeColor = Color.Red
                    Else
                        dgv_Velraren.Rows(x).Cells(6).Style.ForeColor = Color.Green
                    End If
                    If dgv_Velraren.Rows(x).Cells(7).Value <> "SAFE" Then
                        dgv_Velraren.Rows(x).Cells(7).Style.ForeColor = Color.Red
                    Else
                        dgv_Velraren.Rows(x).Cells(7).Style.ForeColor = Color.Green
                    End If
                Next
            Catch ex As Exception
                ' An exception stops the fill partway, and rows already added stay in the grid.
                If DEBUG = 1 Then
                    MessageBox.Show(ex.Message)
                End If
            End Try
        End If
    End Sub

    Private Sub Btn_EnableClients_Click(sender As Object, e As EventArgs) Handles btn_EnableClients.Click
        ' The dialog receives the same host object. ShowDialog blocks until the dialog is closed.
        Dim EnableClientsForm As AV_AdminForm = New AV_AdminForm(myICC)
        EnableClientsForm.ShowDialog()
    End Sub

    ''' <summary>
    ''' Each navigation button leaves exactly one of the three panels visible.
    ''' </summary>
    Private Sub Btn_DashBoard_Click(sender As Object, e As EventArgs) Handles btn_DashBoard.Click
        Panel_Dashboard.Visible = True
        Panel_Devices.Visible = False
        Panel_Settings.Visible = False
    End Sub

    Private Sub Btn_Settings_Click(sender As Object, e As EventArgs) Handles btn_Settings.Click
        Panel_Dashboard.Visible = False
        Panel_Devices.Visible = False
        Panel_Settings.Visible = True
    End Sub

    Private Sub Btn_Devices_Click(sender As Object, e As EventArgs) Handles btn_Devices.Click
        Panel_Dashboard.Visible = False
        Panel_Devices.Visible = True
        Panel_Settings.Visible = False
        ' The grid is queried again on every click, so it reflects current database state.
        LoadDevices()
    End Sub

    Private Sub Btn_OnlinePortal_Click(sender As Object, e As EventArgs) Handles btn_OnlinePortal.Click
        ' The portal address is read on every click, and the fixed dashboard path is appended
        ' after a slash. Process.Start hands the resulting address to the shell's default handler.
        Dim WebPortalURL As String = (If(myICC.GetSQL("SELECT Value FROM plugin_velraren_properties WHERE `Name` = 'WebPortalURL'"), ""))
        System.Diagnostics.Process.Start(String.Format("{0}/#dashboard/overview", WebPortalURL))
    End Sub

    ''' <summary>
    ''' Backslashes are doubled, then single quotes are doubled. For example, O'Neil\a becomes
    ''' O''Neil\\a. Nothing becomes an empty string.
    ''' </summary>
    Private Shared Function EscapeSqlValue(ByVal value As String) As String
        If value Is Nothing Then
            Return ""
        End If
        Return value.Replace("\", "\\").Replace("'", "''")
    End Function

    Private Sub Btn_SaveConfig_Click(sender As Object, e As EventArgs) Handles btn_SaveConfig.Click
        ' Refresh repaints the label at once, because the rest of the handler runs on the UI
        ' thread before it returns.
        btn_SaveConfig.Text = "Saving"
        btn_SaveConfig.Refresh()
        Try
            ' In MySQL, REPLACE INTO overwrites an existing row when the new row collides on a
            ' primary or unique key. Otherwise it inserts a new row.
            Dim idSql As String = String.Format("REPLACE INTO plugin_velraren_properties (`Name`,`Value`) Values('ClientID','{0}');", EscapeSqlValue(tbox_Client_ID.Text))
            Dim keySql As String = String.Format("REPLACE INTO plugin_velraren_properties (`Name`,`Value`) Values('ClientSecret','{0}');", EscapeSqlValue(tbox_Client_Secret.Text))
            Dim webuserSql As String = String.Format("REPLACE INTO plugin_velraren_properties (`Name`,`Value`) Values('WebPortalUser','{0}');", EscapeSqlValue(tbox_Email.Text))
            Dim webpassSql As String = String.Format("REPLACE INTO plugin_velraren_properties (`Name`,`Value`) Values('WebPortalPass','{0}');", EscapeSqlValue(tbox_Password.Text))
            ' Fast saves '1' and normal saves '0', matching the count query in Load.
            Dim speedValue As Integer = 0
            If rb_SpeedFast.Checked Then
                speedValue = 1
            End If
            Dim cmdSql As String = String.Format("REPLACE INTO plugin_velraren_properties (`Name`,`Value`) Values('CMDSPEED','{0}');", speedValue)
            ' All five statements go out in one concatenated SetSQL call. The settings are stored
            ' before any authorization attempt, so they persist even if the token request fails.
            myICC.SetSQL(idSql + keySql + cmdSql + webuserSql + webpassSql)

            ' Grant type, scope and authorization server cannot be edited on this form. They come
            ' only from the properties table.
            Dim Grant_Type As String = (If(myICC.GetSQL("SELECT `Value` FROM plugin_velraren_properties WHERE `Name` = 'Grant_Type'"), ""))
            Dim Scope As String = (If(myICC.GetSQL("SELECT `Value` FROM plugin_velraren_properties WHERE `Name` = 'Scope'"), ""))
            Dim Auth_Server As String = (If(myICC.GetSQL("SELECT `Value` FROM plugin_velraren_properties WHERE `Name` = 'AuthorizationServer'"), ""))

            If Auth_Server = "" Then
                If DEBUG = 1 Then
                    MessageBox.Show("Failed - No Authorization Server address available.")
                End If
                ' Exit Sub inside the Try skips the label reset at the end, so each early exit
                ' restores the label itself.
                btn_SaveConfig.Text = "Save Settings"
                Exit Sub
            Else
                If DEBUG = 1 Then
                    MessageBox.Show(tbox_Client_ID.Text + " - " + tbox_Client_Secret.Text + " - " + Auth_Server + " - " + Grant_Type + " - " + Scope)
                End If
            End If

            ' The text box values are used rather than the fields read at load, so the credentials
            ' just typed are the ones tested. A reply beginning with "Failed" is treated as an
            ' error, and anything else is passed on as the token.
            Dim Access_Resp As String = MyAPI.PostNewAccessToken(tbox_Client_ID.Text, tbox_Client_Secret.Text, Auth_Server, Grant_Type, Scope)
            'check for simple failure from API call
            If Access_Resp.StartsWith("Failed") Then
                If DEBUG = 1 Then
                    MessageBox.Show(Access_Resp)
                End If
                btn_SaveConfig.Text = "Save Settings"
                btn_SaveConfig.Refresh()
                Exit Sub
            End If

            'check if account info is returned
            Dim AccountResp As String = MyAPI.GetMSPAccount(myICC, Access_Resp)

            'check if account returned
            If DEBUG = 1 And AccountResp.StartsWith("Failed") Then
                ' The condition uses And rather than AndAlso, so StartsWith is evaluated even when
                ' DEBUG is 0.
                MessageBox.Show(AccountResp)
            End If

        Catch ex As Exception
            If DEBUG = 1 Then
                MessageBox.Show(ex.Message)
            End If
            ' After the Catch, execution continues to the reset below, so the label is set twice
            ' on this path.
            btn_SaveConfig.Text = "Save Settings"
            btn_SaveConfig.Refresh()
        End Try
        btn_SaveConfig.Text = "Save Settings"
        btn_SaveConfig.Refresh()
    End Sub

    Private Sub btn_TestAPI_Click(sender As Object, e As EventArgs) Handles btn_TestAPI.Click
        ' The test dialog gets the host object and runs modally.
        Dim TestApiForm As TestAPI = New TestAPI(myICC)
        TestApiForm.ShowDialog()
    End Sub

    ''' <summary>
    ''' Clicking a cell, row header or column header assigns the agent menu. Clicks elsewhere never
    ''' clear it, so once assigned it stays.
    ''' </summary>
    Private Sub dgv_VelrarenSelect(sender As Object, e As MouseEventArgs) Handles dgv_Velraren.MouseClick
        Dim hti As DataGridView.HitTestInfo = dgv_Velraren.HitTest(e.X, e.Y)
        If (hti.Type = DataGridViewHitTestType.Cell) Then
            dgv_Velraren.ContextMenuStrip = AgentMenuStrip
        Else
            If (hti.Type = DataGridViewHitTestType.RowHeader) Then
                dgv_Velraren.ContextMenuStrip = AgentMenuStrip
            Else
                If (hti.Type = DataGridViewHitTestType.ColumnHeader) Then
                    dgv_Velraren.ContextMenuStrip = AgentMenuStrip
                End If
            End If
        End If
    End Sub

    Private Sub ClientConsole_Click(sender As Object, e As EventArgs) Handles AgentMenuItem_ClientConsole.Click
        ' The current row is used, not the selection. Column 8 holds the ClientID from
        ' LoadDevices. The cell value becomes a format string with no arguments, so a numeric ID
        ' comes out unchanged before the Int32 conversion.
        Dim rowIndex As Integer = dgv_Velraren.CurrentRow.Index
        Dim rowValue As String = String.Format(dgv_Velraren.Item(8, rowIndex).Value)
        ' The screen-opening methods live on IControlCenter4. TryCast gives Nothing when the host
        ' lacks that interface, and then the click does nothing.
        Dim myICC4 As IControlCenter4 = TryCast(myICC, IControlCenter4)
        If myICC4 IsNot Nothing Then
            myICC4.OpenClientScreen(CType(rowValue, Int32))
        End If
    End Sub

    Private Sub AgentConsole_Click(sender As Object, e As EventArgs) Handles AgentMenuItem_Console.Click
        Dim rowIndex As Integer = dgv_Velraren.CurrentRow.Index
        ' Column 0 holds the ComputerID written by LoadDevices.
        Dim rowValue As String = String.Format(dgv_Velraren.Item(0, rowIndex).Value)
        Dim myICC4 As IControlCenter4 = TryCast(myICC, IControlCenter4)
        If myICC4 IsNot Nothing Then
            myICC4.OpenComputerScreen(CType(rowValue, Int32))
        End If
    End Sub

    Private Sub AVScan_Click(sender As Object, e As EventArgs) Handles AgentMenuItem_Scan.Click
        ' EndEdit commits any pending cell edit before the selected rows are read.
        dgv_Velraren.EndEdit()
        ' The script ID is looked up by name once per click. If the result is not numeric,
        ' Int32.Parse throws outside the per-row Try, and no row is queued.
        Dim scriptID As Integer = Int32.Parse(myICC.GetSQL("SELECT ScriptId FROM lt_scripts WHERE ScriptName = 'Velraren Business Maintenance'"))
        ' isInteractive is never changed here, so the priority is always "8".
        Dim isInteractive As Boolean = False
        For Each row As DataGridViewRow In dgv_Velraren.SelectedRows
            Try
                Dim ComputerID As String = (row.Cells(0).Value.ToString())
                ' Inserts one run-now, non-repeating schedule row for each selected computer. For
                ' example, computer 42 with script 17 gives
                ' Values(42,17,NOW(),0,false,8,'CMD=SCANHOST|',1,CURDATE()).
                Dim insertCMD As String = String.Format("Insert Into scheduledscripts (`ComputerID`,`ScriptID`,`NextRun`,`Interval`,`Repeat`,`Priority`,`Parameters`,`ScheduleType`,`EffectiveStartDate`) Values({0},{1},NOW(),0,false,{2},'CMD=SCANHOST|',{3},{4})", ComputerID, scriptID, If(isInteractive, "10", "8"), "1", "CURDATE()")
                myICC.SetSQL(insertCMD)
            Catch ex As Exception
                ' A failure on one row is reported only in debug mode, and the loop moves on to
                ' the next selected row.
                If DEBUG = 1 Then
                    MessageBox.Show(ex.Message)
                End If
            End Try
        Next
    End Sub

    Private Sub AVUninstall_Click(sender As Object, e As EventArgs) Handles AgentMenuItem_Uninstall.Click
        dgv_Velraren.EndEdit()
        Dim scriptID As Integer = Int32.Parse(myICC.GetSQL("SELECT ScriptId FROM lt_scripts WHERE ScriptName = 'Velraren Business Maintenance'"))
        Dim isInteractive As Boolean = False
        For Each row As DataGridViewRow In dgv_Velraren.SelectedRows
            Try
                Dim ComputerID As String = (row.Cells(0).Value.ToString())
                ' This matches the scan insert except for the parameter string CMD=REMOVEAV|.
                Dim insertCMD As String = String.Format("Insert Into scheduledscripts (`ComputerID`,`ScriptID`,`NextRun`,`Interval`,`Repeat`,`Priority`,`Parameters`,`ScheduleType`,`EffectiveStartDate`) Values({0},{1},NOW(),0,false,{2},'CMD=REMOVEAV|',{3},{4})", ComputerID, scriptID, If(isInteractive, "10", "8"), "1", "CURDATE()")
                myICC.SetSQL(insertCMD)
            Catch ex As Exception
                If DEBUG = 1 Then
                    MessageBox.Show(ex.Message)
                End If
            End Try
        Next
    End Sub

    Private Sub getAgentStatus(sender As Object, e As EventArgs) Handles AgentMenuItem_ViewStatus.Click
        Dim rowIndex As Integer = dgv_Velraren.CurrentRow.Index
        Dim rowValue As String = String.Format(dgv_Velraren.Item(0, rowIndex).Value)
        ' The device ID is looked up from the current row's ComputerID. An empty result means
        ' there is no agent row, so no dialog opens.
        Dim DeviceID As String = (If(myICC.GetSQL(String.Format("SELECT DeviceID FROM plugin_velraren_agents WHERE ComputerID = '{0}'", rowValue)), ""))
        If DeviceID <> "" Then
            ' The status dialog gets the host object and the device ID, and runs modally.
            Dim AgentSummary As DeviceStatusForm = New DeviceStatusForm(myICC, DeviceID)
            AgentSummary.ShowDialog()
        Else
            If DEBUG = 1 Then
                MessageBox.Show("No Device ID")
            End If
        End If
    End Sub
End Class
