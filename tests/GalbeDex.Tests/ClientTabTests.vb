' Jobs 19 to 21: the client tab (ClientConsole) on the host's client screen.
Imports ControlCenter

''' <summary>
''' Each test works inside its own Using block of Harness, so the harness is disposed at the end of
''' that test even when an assertion fails. The console is reached through the host's client screen
''' rather than being built directly.
''' </summary>
Public Class ClientTabTests

    ''' <summary>Opens the client's screen and gives the console on its Velraren Business tab.</summary>
    Private Shared Function OpenTab(ByVal h As Harness, ByVal clientID As Integer) As Control
        h.Host.OpenClientScreen(clientID)
        ' ScreenForm adds one page for each tab class whose ClientInit gave a page, skipping
        ' Nothing, in the order of the host's Tabs list. Page 0 is therefore the first such page,
        ' and its first control is taken as the console. Another tab class giving a client page
        ' ahead of it would break this.
        Return CType(Harness.OpenForm("ScreenForm"), ScreenForm).TabControl.TabPages(0).Controls(0)
    End Function

    Private Shared Function Queued(ByVal command As String) As String()
        ' Gives, as text, the IDs of the computers with a scheduledscripts row whose Parameters
        ' equal the command exactly. That is why the tests compare the result with string arrays
        ' such as {"1", "3"}.
        Return Harness.Rows("SELECT ComputerID FROM scheduledscripts WHERE Parameters = @p0 ORDER BY ComputerID", command).Cast(Of DataRow)().Select(Function(r) r(0).ToString()).ToArray()
    End Function

    <Fact>
    Public Sub DashboardAndDevicesShowThisClientAlone()
        Using h As New Harness()
            h.Enable(1, "Harbor Dental")
            h.Enable(2, "Birch Legal")
            Harness.AddAgent(1, "d1", "ACTIVE", "SAFE", "21.4", "261214")
            Harness.AddAgent(2, "d2", "INACTIVE", "SEVERE", "21.3", "261214")
            Harness.AddAgent(5, "d5", "ACTIVE", "SAFE", "21.4", "261201")
            ' d5 gets larger counts than d1, so any leak from computer 5 would turn the expected 2
            ' and 1 into higher numbers.
            Harness.Exec("INSERT INTO plugin_velraren_av_counts (DeviceID, Threat_TotalCount, Chest_TotalCount) VALUES ('d1', 2, 1), ('d5', 3, 4)")
            Dim console As Control = OpenTab(h, 1)
            ' Traced, the 2 viruses and 1 quarantined come from d1 alone, since d2 has no counts
            ' row and d5's 3 and 4 must stay out. d2's version 21.3 against 21.4 makes the one
            ' out-of-date agent. d1 and d2 share definitions 261214, so the out-of-date
            ' definitions read 0 only while d5's 261201 is left out.
            Assert.Equal({"2", "1", "1", "0"}, {"lbl_VirusesDetected", "lbl_VirusesQuarntined", "lbl_OutOfDateAgents", "lbl_OutOfDateDefs"}.Select(Function(n) Harness.Find(Of Label)(console, n).Text))
            Harness.Find(Of Button)(console, "btn_Devices").PerformClick()
            Dim grid As DataGridView = Harness.Find(Of DataGridView)(console, "dgv_Velraren")
            ' The names are sorted so that the grid's own row order does not matter. Exactly three
            ' rows means computer 5 is not listed.
            Assert.Equal({"HD-MAC01", "HD-SRV01", "HD-WS01"}, grid.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Cells(2).Value)).OrderBy(Function(n) n))
            Dim mac As DataGridViewRow = grid.Rows(Harness.RowOf(grid, 2, "HD-MAC01"))
            Dim srv As DataGridViewRow = grid.Rows(Harness.RowOf(grid, 2, "HD-SRV01"))
            ' HD-MAC01 was given no agent, so its status and health cells read NONE.
            Assert.Equal({"Clinic", "NONE", "NONE"}, {mac.Cells(3).Value, mac.Cells(5).Value, mac.Cells(6).Value})
            Assert.Equal({"INACTIVE", "SEVERE"}, {srv.Cells(5).Value, srv.Cells(6).Value})
            ' ACTIVE status on HD-WS01 is expected in green, and SEVERE health on HD-SRV01 in red.
            Assert.Equal(Color.Green, grid.Rows(Harness.RowOf(grid, 2, "HD-WS01")).Cells(5).Style.ForeColor)
            Assert.Equal(Color.Red, srv.Cells(6).Style.ForeColor)
        End Using
    End Sub

    <Fact>
    Public Sub SettingsShowAndSaveTheAutoDeployFlags()
        Using h As New Harness()
            h.Enable(1, "Harbor Dental")
            ' Only the workstation flag is cleared, so the settings page must show the two flags
            ' apart: servers checked and workstations unchecked.
            Harness.Exec("UPDATE plugin_velraren_clients SET AutoInstallWorkstation = 0")
            Dim console As Control = OpenTab(h, 1)
            Harness.Find(Of Button)(console, "btn_Settings").PerformClick()
            Dim servers As CheckBox = Harness.Find(Of CheckBox)(console, "cbox_AutoDeployServers")
            Dim workstations As CheckBox = Harness.Find(Of CheckBox)(console, "cbox_AutoDeployWorkstations")
            Assert.True(servers.Checked)
            Assert.False(workstations.Checked)
            servers.Checked = False
            workstations.Checked = True
            Harness.Find(Of Button)(console, "btn_SaveConfig").PerformClick()
            ' concat puts the servers flag first, so "0 1" shows that both changed values were
            ' written.
            Assert.Equal("0 1", Harness.Scalar("SELECT concat(AutoInstallServers, ' ', AutoInstallWorkstation) FROM plugin_velraren_clients WHERE ClientID = 1"))
        End Using
    End Sub

    <Fact>
    Public Sub DeviceMenuOpensAndQueuesAndInstallsOnlyWithAWindowsInstaller()
        Using h As New Harness()
            Harness.AddAgent(1, "d1", "ACTIVE", "SAFE", "21.4", "261214")
            h.Enable(1, "Harbor Dental")
            Dim console As Control = OpenTab(h, 1)
            Harness.Find(Of Button)(console, "btn_Devices").PerformClick()
            Dim grid As DataGridView = Harness.Find(Of DataGridView)(console, "dgv_Velraren")
            Dim ws As Integer = Harness.RowOf(grid, 2, "HD-WS01")
            Dim mac As Integer = Harness.RowOf(grid, 2, "HD-MAC01")

            Harness.ClickDeviceMenu(grid, "AgentMenuItem_Console", mac)
            ' The title comes from OpenComputerScreen as the name, " - " and the OS, so this shows
            ' the console item opened computer 3's screen.
            Assert.Equal("HD-MAC01 - Darwin 22.1.0 (macOS 13.0)", Harness.OpenForm("ScreenForm").Text)
            Harness.ClickDeviceMenu(grid, "AgentMenuItem_Scan", ws, mac)
            Harness.ClickDeviceMenu(grid, "AgentMenuItem_Uninstall", mac)
            ' Scan is queued for both selected rows, computer 1 and HD-MAC01's computer 3, even
            ' though HD-MAC01 has no agent.
            Assert.Equal({"1", "3"}, Queued("CMD=SCANHOST|"))
            Assert.Equal({"3"}, Queued("CMD=REMOVEAV|"))

            ' Without a WinInstallerURL the install click is expected to show a message box and to
            ' queue nothing. This handler closes the box as soon as it appears.
            Harness.WhenShown("MessageBoxForm", Sub(box) box.Close())
            Harness.ClickDeviceMenu(grid, "AgentMenuItem_Install", ws)
            Assert.Empty(Queued("CMD=INSTALL|"))
            ' Setting the URL is the only change before the second click, so the INSTALL row for
            ' computer 1 depends on the Windows installer URL being present.
            Harness.Exec("UPDATE plugin_velraren_clients SET WinInstallerURL = 'http://w' WHERE ClientID = 1")
            Harness.ClickDeviceMenu(grid, "AgentMenuItem_Install", ws)
            Assert.Equal({"1"}, Queued("CMD=INSTALL|"))

            Assert.True(Harness.Opens("DeviceStatusForm", Sub() Harness.ClickDeviceMenu(grid, "AgentMenuItem_ViewStatus", ws)))
        End Using
    End Sub

End Class
