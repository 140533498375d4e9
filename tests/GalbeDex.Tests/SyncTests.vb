' Jobs 6 and 7: the command service cycle and the auto-update, started by the host's synchronisation.

Public Class SyncTests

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
            ' The host's synchronisation also starts the auto-update, which ends by storing PluginVersion.
            Assert.True(Harness.WaitFor(Function() Harness.Scalar("SELECT count(Chest_TotalCount) FROM plugin_velraren_av_counts") = "3" AndAlso
                                            Harness.Scalar("SELECT count(*) FROM plugin_velraren_properties WHERE Name = 'PluginVersion'") = "1", 60))

            Assert.Equal({"1", "2", "3"}, Column("SELECT ComputerID FROM plugin_velraren_agents ORDER BY ComputerID"))
            Dim urls As DataRow = Harness.Rows("SELECT WinInstallerURL, WinSvrInstallerURL, MacInstallerURL FROM plugin_velraren_clients").Cast(Of DataRow)().Single()
            Assert.Equal({"win", "win_server", "mac"}.Select(Function(p) $"{h.Api.Address}/download/{company}/{p}/installer.{If(p = "mac", "pkg", "exe")}"), urls.ItemArray.Select(Function(v) v.ToString()))
            Assert.Equal({"1", "2"}, Column("SELECT ComputerID FROM scheduledscripts WHERE Parameters = 'CMD=INSTALL|' ORDER BY ComputerID"))
            Assert.Equal("WARNING 21.4.2449 WINDOWS", Harness.Scalar("SELECT concat(Health, ' ', AV_Version_Program, ' ', Platform) FROM plugin_velraren_agents WHERE ComputerID = 1"))
            Assert.Equal({"FIREWALL_DISABLED"}, Column("SELECT r.Type FROM plugin_velraren_risk_checks r JOIN plugin_velraren_agents a ON a.DeviceID = r.DeviceID"))
            Assert.Equal("2 1 0", Harness.Scalar("SELECT concat(Device_Safe, ' ', Device_Warn, ' ', Device_Severe) FROM plugin_velraren_clients"))
            Assert.Equal({"0 0", "0 0", "2 1"}, Column("SELECT concat(Threat_TotalCount, ' ', Chest_TotalCount) FROM plugin_velraren_av_counts ORDER BY Threat_TotalCount"))
            Assert.Equal("2", Harness.Scalar("SELECT count(*) FROM plugin_velraren_av_threats"))
            Assert.Equal("1", Harness.Scalar("SELECT count(*) FROM plugin_velraren_av_chest"))
        End Using
    End Sub

    <Fact>
    Public Sub AutoUpdateRunsTheServersSqlOnlyForANewerVersionAndWhenSwitchedOn()
        Using h As New Harness()
            Dim updater As LabTech.Interfaces.ISync = h.Host.Syncs.Single()
            updater.Syncronize()
            Assert.True(Harness.WaitFor(Function() Harness.Scalar("SELECT Value FROM plugin_velraren_properties WHERE Name = 'PluginVersion'") = "1.0.0.4"))
            Assert.Contains("Velraren now updating to version 1.0.0.4", h.Log)

            Harness.Exec("DELETE FROM plugin_velraren_properties WHERE Name = 'PluginVersion'")
            h.Api.State("update")("version") = "1.0.0.3"
            updater.Syncronize()
            Assert.True(Harness.WaitFor(Function() h.Log.Contains("Velraren is currently up to date")))
            Assert.Equal("", Harness.Scalar("SELECT Value FROM plugin_velraren_properties WHERE Name = 'PluginVersion'"))

            Harness.SetProperty("AutoUpdate", "0")
            updater.Syncronize()
            Assert.Contains("Velraren auto upgrade is turned off", h.Log)
        End Using
    End Sub

End Class
