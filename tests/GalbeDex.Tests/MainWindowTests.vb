' Jobs 10 to 15: the plug-in's main window, opened from the View menu.
Imports System.IO

Public Class MainWindowTests

    ''' <summary>
    ''' Reads the Text of the one control with that name, whatever its control type.
    ''' </summary>
    Private Shared Function Text(ByVal form As Form, ByVal name As String) As String
        Return Harness.Find(Of Control)(form, name).Text
    End Function

    ''' <summary>
    ''' The dashboard figures come from the rows set up here. Viruses detected is 5, the sum of
    ''' Threat_TotalCount 2 + 3. Quarantined is 1, from Chest_TotalCount 1 + 0. One agent is out of
    ''' date: d3 has program version 21.3 against 21.4. One definition set is out of date: d2 has
    ''' VPS 261201 against 261214.
    ''' </summary>
    <Fact>
    Public Sub OpeningShowsDashboardAndSettingsOrTheSettingsPageFirst()
        Using h As New Harness()
            Harness.SetProperty("ClientID", "saved-id")
            Harness.SetProperty("ClientSecret", "saved-secret")
            Harness.SetProperty("CMDSPEED", "1")
            Harness.AddAgent(1, "d1", "ACTIVE", "SAFE", "21.4", "261214")
            Harness.AddAgent(2, "d2", "ACTIVE", "SAFE", "21.4", "261201")
            Harness.AddAgent(3, "d3", "ACTIVE", "SAFE", "21.3", "261214")
            Harness.Exec("INSERT INTO plugin_velraren_av_counts (DeviceID, Threat_TotalCount, Chest_TotalCount) VALUES ('d1', 2, 1), ('d2', 3, 0)")
            Dim main As Form = h.OpenMainWindow()
            Assert.Equal({"5", "1", "1", "1"}, {Text(main, "lbl_VirusesDetected"), Text(main, "lbl_VirusesQuarntined"), Text(main, "lbl_OutOfDateAgents"), Text(main, "lbl_OutOfDateDefs")})
            Assert.Equal({"saved-id", "saved-secret"}, {Text(main, "tbox_Client_ID"), Text(main, "tbox_Client_Secret")})
            ' The saved CMDSPEED of 1 selects the fast button. A saved ClientID makes the
            ' dashboard the first page shown. Without TESTAPI the Test API button stays hidden.
            Assert.True(Harness.Find(Of RadioButton)(main, "rb_SpeedFast").Checked)
            Assert.True(Harness.Find(Of Panel)(main, "Panel_Dashboard").Visible)
            Assert.False(Harness.Find(Of Panel)(main, "Panel_Settings").Visible)
            Assert.False(Harness.Find(Of Button)(main, "btn_TestAPI").Visible)
        End Using
        ' A user of the VelrarenBusiness class, no saved ClientID, and the Test API switched on.
        Using h As New Harness(userID:=2)
            ' User 2 is made a member of VelrarenBusiness so the window may open for them. Because
            ' user 2 has no saved ClientID, the settings page comes first. TESTAPI set to 1 shows
            ' the Test API button.
            Harness.Exec("INSERT INTO userclassmembers (UserID, ClassID) SELECT 2, ClassID FROM userclasses WHERE Name = 'VelrarenBusiness'")
            Harness.SetProperty("TESTAPI", "1")
            Dim main As Form = h.OpenMainWindow()
            Assert.True(Harness.Find(Of Panel)(main, "Panel_Settings").Visible)
            Assert.False(Harness.Find(Of Panel)(main, "Panel_Dashboard").Visible)
            Assert.Equal("", Text(main, "tbox_Client_ID"))
            Assert.True(Harness.Find(Of Button)(main, "btn_TestAPI").Visible)
        End Using
    End Sub

    ''' <summary>
    ''' User 2 belongs to no allowed class here. The message box is caught by a timer because it is
    ''' modal. The text is taken from a child control mentioning "not allowed", or else the box
    ''' caption; the test only needs a non-null value. WaitFor allows the window to close after the
    ''' box.
    ''' </summary>
    <Fact>
    Public Sub AUserOfNoAllowedClassGetsAMessageAndTheWindowCloses()
        Using h As New Harness(userID:=2)
            Dim message As String = Nothing
            Harness.WhenShown("MessageBoxForm", Sub(box)
                                                    message = box.Controls.Cast(Of Control)().Select(Function(c) c.Text).FirstOrDefault(Function(t) t.Contains("not allowed"))
                                                    If message Is Nothing Then message = box.Text
                                                    box.Close()
                                                End Sub)
            h.Host.Menus.Single().CreateViewMenu()(0).PerformClick()
            Assert.NotNull(message)
            Assert.True(Harness.WaitFor(Function() Harness.OpenForm("VelrarenMainForm") Is Nothing))
        End Using
    End Sub

    <Fact>
    Public Sub SaveSettingsStoresThemAndTheAccountOnlyForAKnownKey()
        Using h As New Harness()
            Dim main As Form = h.OpenMainWindow()
            Harness.Find(Of TextBox)(main, "tbox_Client_ID").Text = Harness.ClientKey
            Harness.Find(Of TextBox)(main, "tbox_Client_Secret").Text = "wrong"
            Harness.Find(Of TextBox)(main, "tbox_Email").Text = "tech@example.com"
            Harness.Find(Of TextBox)(main, "tbox_Password").Text = "pw"
            Harness.Find(Of RadioButton)(main, "rb_SpeedFast").Checked = True
            Harness.Find(Of Button)(main, "btn_SaveConfig").PerformClick()
            Dim saved = Function(name As String) Harness.Scalar("SELECT Value FROM plugin_velraren_properties WHERE Name = @p0", name)
            Assert.Equal({Harness.ClientKey, "wrong", "1", "tech@example.com", "pw"}, {saved("ClientID"), saved("ClientSecret"), saved("CMDSPEED"), saved("WebPortalUser"), saved("WebPortalPass")})
            Assert.Equal("", saved("MSPID"))
            Assert.Equal("", saved("DataCenterAddress"))

            Harness.Find(Of TextBox)(main, "tbox_Client_Secret").Text = Harness.ClientSecret
            Harness.Find(Of RadioButton)(main, "rb_SpeedNormal").Checked = True
            Harness.Find(Of Button)(main, "btn_SaveConfig").PerformClick()
            Assert.Equal("0", saved("CMDSPEED"))
            Assert.Equal(h.Api.State("msp").Value(Of String)("companyId"), saved("MSPID"))
            Assert.Equal({h.Api.Address, "Sample MSP", "MSP", "ADMIN"}, {saved("DataCenterAddress"), saved("MSPName"), saved("CompanyType"), saved("Role")})
        End Using
    End Sub

    ''' <summary>
    ''' Four agents are added, but d3 is marked uninstalled and computer 5 loses its usersec rows.
    ''' So only the two remaining computers are listed. The active, safe agent's status cells are
    ''' green; the inactive, severe one's are red.
    ''' </summary>
    <Fact>
    Public Sub DevicesListsTheAgentsTheUserMaySeeWithStatusColours()
        Using h As New Harness()
            Harness.AddAgent(1, "d1", "ACTIVE", "SAFE", "21.4", "261214")
            Harness.AddAgent(2, "d2", "INACTIVE", "SEVERE", "21.4", "261214")
            Harness.AddAgent(3, "d3", "ACTIVE", "SAFE", "21.4", "261214")
            Harness.AddAgent(5, "d5", "ACTIVE", "SAFE", "21.4", "261214")
            Harness.Exec("UPDATE plugin_velraren_agents SET UninstallDate = NOW() WHERE ComputerID = 3")
            Harness.Exec("DELETE FROM usersec WHERE ComputerID = 5")
            Dim main As Form = h.OpenMainWindow()
            Harness.Find(Of Button)(main, "btn_Devices").PerformClick()
            Dim grid As DataGridView = Harness.Find(Of DataGridView)(main, "dgv_Velraren")
            Assert.Equal({"HD-SRV01", "HD-WS01"}, grid.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Cells(2).Value)).OrderBy(Function(n) n))
            Dim ws As DataGridViewRow = grid.Rows(Harness.RowOf(grid, 2, "HD-WS01"))
            Dim srv As DataGridViewRow = grid.Rows(Harness.RowOf(grid, 2, "HD-SRV01"))
            Assert.Equal({"Harbor Dental", "Main Office", "1"}, {ws.Cells(3).Value, ws.Cells(4).Value, ws.Cells(8).Value})
            Assert.IsAssignableFrom(Of Image)(ws.Cells(1).Value)
            Assert.IsAssignableFrom(Of Image)(ws.Cells(5).Value)
            Assert.Equal({Color.Green, Color.Green, Color.Red, Color.Red}, {ws.Cells(6).Style.ForeColor, ws.Cells(7).Style.ForeColor, srv.Cells(6).Style.ForeColor, srv.Cells(7).Style.ForeColor})
        End Using
    End Sub

    ''' <summary>
    ''' Both rows are selected, so Scan and Uninstall each queue the maintenance script once per
    ''' computer. The parameters are CMD=SCANHOST| and CMD=REMOVEAV|, ordered by computer and then
    ''' parameter for a stable comparison. Console items open the client and computer screens,
    ''' identified by their titles.
    ''' </summary>
    <Fact>
    Public Sub DeviceMenuQueuesScansAndUninstallsAndOpensScreens()
        Using h As New Harness()
            Harness.AddAgent(1, "d1", "ACTIVE", "SAFE", "21.4", "261214")
            Harness.AddAgent(2, "d2", "ACTIVE", "SAFE", "21.4", "261214")
            Dim main As Form = h.OpenMainWindow()
            Harness.Find(Of Button)(main, "btn_Devices").PerformClick()
            Dim grid As DataGridView = Harness.Find(Of DataGridView)(main, "dgv_Velraren")
            Dim ws As Integer = Harness.RowOf(grid, 2, "HD-WS01")
            Dim both As Integer() = {ws, Harness.RowOf(grid, 2, "HD-SRV01")}
            Harness.ClickDeviceMenu(grid, "AgentMenuItem_Scan", both)
            Harness.ClickDeviceMenu(grid, "AgentMenuItem_Uninstall", both)
            Dim scriptID As String = Harness.Scalar("SELECT ScriptId FROM lt_scripts WHERE ScriptName = 'Velraren Business Maintenance'")
            Assert.Equal({"1 CMD=REMOVEAV|", "1 CMD=SCANHOST|", "2 CMD=REMOVEAV|", "2 CMD=SCANHOST|"},
                         Harness.Rows("SELECT ComputerID, Parameters FROM scheduledscripts WHERE ScriptID = @p0 ORDER BY ComputerID, Parameters", scriptID).Cast(Of DataRow)().Select(Function(r) r(0) & " " & r(1)))

            Harness.ClickDeviceMenu(grid, "AgentMenuItem_ClientConsole", ws)
            Assert.Equal("Client Harbor Dental", Harness.OpenForm("ScreenForm").Text)
            Harness.ClickDeviceMenu(grid, "AgentMenuItem_Console", ws)
            Assert.Equal("HD-WS01 - Microsoft Windows 10 Pro x64", Harness.OpenForm("ScreenForm").Text)

            ' Opens closes the status dialog itself, so the test only records that it appeared.
            Assert.True(Harness.Opens("DeviceStatusForm", Sub() Harness.ClickDeviceMenu(grid, "AgentMenuItem_ViewStatus", ws)))
        End Using
    End Sub

    <Fact>
    Public Sub OnlinePortalOpensTheDashboardAddressInTheBrowser()
        Using h As New Harness()
            ' Debian's Mono runs no URL handler (xdg-open): shell-executing an address runs the program
            ' of that name on PATH, so the stand-in browser stands there under the expected address.
            Dim bin As String = Path.Combine(Path.GetTempPath(), "galbedex-browser")
            Dim opened As String = Path.Combine(bin, "opened.txt")
            Dim browser As String = bin & "/" & h.Api.Address & "/#dashboard/overview"
            Directory.CreateDirectory(Path.GetDirectoryName(browser))
            File.Delete(opened)
            File.WriteAllText(browser, "#!/bin/sh" & vbLf & "echo ""$0"" > """ & opened & """" & vbLf)
            Process.Start("chmod", "+x """ & browser & """").WaitForExit()
            Environment.SetEnvironmentVariable("PATH", bin & ":" & Environment.GetEnvironmentVariable("PATH"))
            Harness.Find(Of Button)(h.OpenMainWindow(), "btn_OnlinePortal").PerformClick()
            ' WaitFor is needed because the script runs as a separate process and may write the
            ' file after the click returns.
            Assert.True(Harness.WaitFor(Function() File.Exists(opened) AndAlso File.ReadAllText(opened).Trim() <> ""))
            Assert.Equal(bin & "/" & h.Api.Address & "/#dashboard/overview", File.ReadAllText(opened).Trim())
        End Using
    End Sub

    ''' <summary>
    ''' The clients window opens modally, so the timer counts its grid rows and closes it. The
    ''' sample database lists three clients for user 1.
    ''' </summary>
    <Fact>
    Public Sub EnableClientsOpensTheClientsWindow()
        Using h As New Harness()
            Dim clients As Integer = 0
            Harness.WhenShown("AV_AdminForm", Sub(f)
                                                  clients = Harness.Find(Of DataGridView)(f, "dgv_Clients").Rows.Count
                                                  f.Close()
                                              End Sub)
            Harness.Find(Of Button)(h.OpenMainWindow(), "btn_EnableClients").PerformClick()
            Assert.Equal(3, clients)
        End Using
    End Sub

End Class
