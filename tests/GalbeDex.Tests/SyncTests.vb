' Jobs 6 and 7: the command service cycle and the auto-update, started by the host's synchronisation.
Imports System.Text.RegularExpressions

Public Class SyncTests

    ''' <summary>
    ''' Returns the first column of every row as text, in the query's order, so the asserts can
    ''' compare whole arrays.
    ''' </summary>
    Private Shared Function Column(ByVal sql As String) As String()
        Return Harness.Rows(sql).Cast(Of DataRow)().Select(Function(r) r(0).ToString()).ToArray()
    End Function

    <Fact>
    Public Sub FastCycleAddsAgentsInstallsAndFetchesDevicesThreatsAndQuarantine()
        Using h As New Harness()
            Dim company As String = h.Enable(1, "Harbor Dental")
            Harness.SetProperty("CMDSPEED", "1")
            Harness.Exec("UPDATE computers SET LastContact = NOW() - INTERVAL 1 HOUR WHERE ComputerID = 3")
            h.Host.Synchronize()
            ' A call while the cycle runs lets it finish.
            Dim sync As LabTech.Interfaces.ISync2 = h.Host.Syncs2.Single()
            sync.Syncronize()
            ' The host's synchronisation also starts the auto-update, which ends by storing PluginVersion.
            Assert.True(Harness.WaitFor(Function() Harness.Scalar("SELECT count(Chest_TotalCount) FROM plugin_velraren_av_counts") = "3" AndAlso
                                            Harness.Scalar("SELECT count(*) FROM plugin_velraren_properties WHERE Name = 'PluginVersion'") = "1", 60))

            Assert.Equal({"1", "2", "3"}, Column("SELECT ComputerID FROM plugin_velraren_agents ORDER BY ComputerID"))
            Dim urls As DataRow = Harness.Rows("SELECT WinInstallerURL, WinSvrInstallerURL, MacInstallerURL FROM plugin_velraren_clients").Cast(Of DataRow)().Single()
            ' Builds the expected URL for each column in order, where only the Mac installer ends
            ' in .pkg and the others end in .exe.
            Assert.Equal({"win", "win_server", "mac"}.Select(Function(p) $"{h.Api.Address}/download/{company}/{p}/installer.{If(p = "mac", "pkg", "exe")}"), urls.ItemArray.Select(Function(v) v.ToString()))
            Assert.Equal({"1", "2"}, Column("SELECT ComputerID FROM scheduledscripts WHERE Parameters = 'CMD=INSTALL|' ORDER BY ComputerID"))
            Assert.Equal("WARNING 21.4.2449 WINDOWS", Harness.Scalar("SELECT concat(Health, ' ', AV_Version_Program, ' ', Platform) FROM plugin_velraren_agents WHERE ComputerID = 1"))
            Assert.Equal({"FIREWALL_DISABLED"}, Column("SELECT r.Type FROM plugin_velraren_risk_checks r JOIN plugin_velraren_agents a ON a.DeviceID = r.DeviceID"))
            Assert.Equal("2 1 0", Harness.Scalar("SELECT concat(Device_Safe, ' ', Device_Warn, ' ', Device_Severe) FROM plugin_velraren_clients"))
            ' Ordered by threat count, so the two devices with no threats come first as "0 0".
            Assert.Equal({"0 0", "0 0", "2 1"}, Column("SELECT concat(Threat_TotalCount, ' ', Chest_TotalCount) FROM plugin_velraren_av_counts ORDER BY Threat_TotalCount"))
            Assert.Equal("2", Harness.Scalar("SELECT count(*) FROM plugin_velraren_av_threats"))
            Assert.Equal("1", Harness.Scalar("SELECT count(*) FROM plugin_velraren_av_chest"))
            Assert.DoesNotContain("Command_Manager failed", h.Log)

            ' The device's risk check is resolved; unloading during the next cycle lets it finish first.
            h.Api.State("companies")(0)("devices")(0)("riskChecks") = New Newtonsoft.Json.Linq.JArray
            sync.Decommission()
            sync.Initialize(h.Host)
            ' Each cycle logs "getting Chest Counts" once, so the count here is the baseline for
            ' exactly one more cycle.
            Dim cycles As Integer = Regex.Matches(h.Log, "getting Chest Counts").Count
            sync.Syncronize()
            sync.Decommission()
            Assert.Equal(cycles + 1, Regex.Matches(h.Log, "getting Chest Counts").Count)
            Assert.Equal("0", Harness.Scalar("SELECT count(*) FROM plugin_velraren_risk_checks"))
        End Using
    End Sub

    <Fact>
    Public Sub SlowCycleRunsOnceBetweenMinutes30And36()
        Using h As New Harness()
            h.Enable(1, "Harbor Dental")
            Dim sync As LabTech.Interfaces.ISync2 = h.Host.Syncs2.Single()
            Dim minute As Integer = Date.Now.Minute
            ' Two calls with a reload between them must still give at most one slow cycle, because
            ' the service keeps its own state across reloads.
            For i As Integer = 1 To 2
                sync.Syncronize()
                ' Unloading waits for the cycle; loading again keeps the service's own state.
                sync.Decommission()
                sync.Initialize(h.Host)
            Next
            ' If the minute changed during the loop, the expected count is unclear, so the test
            ' ends without asserting.
            If minute <> Date.Now.Minute Then Return
            ' Inside minutes 30 to 36 inclusive, one run is expected, for example at minute 33; at
            ' minute 40 none is expected.
            Assert.Equal(If(minute >= 30 AndAlso minute <= 36, 1, 0), Regex.Matches(h.Log, "getting Company data").Count)
        End Using
    End Sub

    <Fact>
    Public Sub AutoUpdateRunsTheServersSqlOnlyForANewerVersionAndWhenSwitchedOn()
        Using h As New Harness()
            Dim updater As LabTech.Interfaces.ISync = h.Host.Syncs.Single()
            updater.Syncronize()
            ' Unloading waits for the running update.
            updater.Decommision()
            updater.Initialize(h.Host)
            Assert.Equal("1.0.0.4", Harness.Scalar("SELECT Value FROM plugin_velraren_properties WHERE Name = 'PluginVersion'"))
            Assert.Contains("Velraren now updating to version 1.0.0.4", h.Log)

            ' Versions compare part by part as numbers.
            h.Api.State("update")("version") = "1.0.0.10"
            ' Compared as numbers, 10 is newer than 4, although as text "10" would sort before
            ' "4"; the update must still run.
            updater.Syncronize()
            Assert.True(Harness.WaitFor(Function() h.Log.Contains("Velraren now updating to version 1.0.0.10")))

            Harness.Exec("DELETE FROM plugin_velraren_properties WHERE Name = 'PluginVersion'")
            h.Api.State("update")("version") = "1.0.0.3"
            updater.Syncronize()
            Assert.True(Harness.WaitFor(Function() h.Log.Contains("Velraren is currently up to date")))
            ' An older server version logs that the plugin is up to date and stores nothing, so
            ' the query for the deleted row gives "".
            Assert.Equal("", Harness.Scalar("SELECT Value FROM plugin_velraren_properties WHERE Name = 'PluginVersion'"))

            ' An update server that can't be reached is logged, and the host goes on.
            Harness.SetProperty("UpdateServer", "http://127.0.0.1:1")
            updater.Syncronize()
            Assert.True(Harness.WaitFor(Function() h.Log.Contains("Velraren auto upgrade failed")))

            Harness.SetProperty("AutoUpdate", "0")
            updater.Syncronize()
            ' Checked straight after the call without waiting, so the switched-off case must be
            ' logged before Syncronize returns.
            Assert.Contains("Velraren auto upgrade is turned off", h.Log)
        End Using
    End Sub

End Class
