' Jobs 22 and 23: the device status window and the Test API window.

Public Class OtherWindowTests

    ''' <summary>The cloud's id of the sample device with that name.</summary>
    Private Shared Function DeviceID(ByVal h As Harness, ByVal name As String) As String
        ' Flattens the device lists of every company in the fake cloud's state and returns the id
        ' of the first device with that name; First throws if no device matches, so a misspelt
        ' name fails the test at once.
        Return h.Api.State("devicesByCompanyName").SelectMany(Function(p) CType(p, Newtonsoft.Json.Linq.JProperty).Value).First(Function(d) d.Value(Of String)("name") = name).Value(Of String)("id")
    End Function

    <Fact>
    Public Sub DeviceStatusShowsTheAgentAndTheCloudsAnswersAndStoresThreatsAndQuarantine()
        Using h As New Harness()
            h.Enable(1, "Harbor Dental")
            Dim device As String = DeviceID(h, "HD-WS01")
            ' Gives computer 1 an agent row tied to the device, and the status and health labels
            ' checked below must show the "ACTIVE" and "WARNING" given here.
            Harness.AddAgent(1, device, "ACTIVE", "WARNING", "21.4", "261214")
            ' The cloud is asked on a worker thread: Mono then refuses any control change made from it.
            Control.CheckForIllegalCrossThreadCalls = True
            Dim form As New GalbeDex.DeviceStatusForm(h.Host, device)
            form.Show()
            Dim terminal As RichTextBox = Harness.Find(Of RichTextBox)(form, "tbox_Terminal")
            ' The cloud's answers arrive in turn, ending with the quarantine chest, so waiting for
            ' both texts means every later assert reads a terminal that is already complete.
            Assert.True(Harness.WaitFor(Function() terminal.Text.Contains("Retrieving AV Chest") AndAlso terminal.Text.Contains("QUARANTINED")))
            ' Expected label texts in the same order as the control names: the device name, the
            ' company from Enable, then the status and health from AddAgent.
            Assert.Equal({"HD-WS01", "Harbor Dental", "ACTIVE", "WARNING"}, {"lbl_AgentName", "lbl_ClientName", "lbl_Status", "lbl_Health"}.Select(Function(n) Harness.Find(Of Label)(form, n).Text))
            Assert.Contains("Success -> ", terminal.Text)
            Assert.Contains("Name = [HD-WS01]", terminal.Text)
            Assert.Contains("FIREWALL_DISABLED", terminal.Text)
            Assert.Contains("ThreatName = [JS:Downloader-A]", terminal.Text)
            ' The same answers are also stored: two threats, one quarantined file, and a counts
            ' row of "2 1" that agrees with them.
            Assert.Equal("2", Harness.Scalar("SELECT count(*) FROM plugin_velraren_av_threats WHERE DeviceID = @p0", device))
            Assert.Equal("invoice.exe QUARANTINED", Harness.Scalar("SELECT concat(FileName, ' ', Status) FROM plugin_velraren_av_chest WHERE DeviceID = @p0", device))
            Assert.Equal("2 1", Harness.Scalar("SELECT concat(Threat_TotalCount, ' ', Chest_TotalCount) FROM plugin_velraren_av_counts WHERE DeviceID = @p0", device))

            ' Closed before the cloud has answered, the window's worker ends without taking the host down.
            Dim closed As New GalbeDex.DeviceStatusForm(h.Host, device)
            closed.Show()
            closed.Close()
            ' The pause keeps the harness alive while the abandoned worker runs to its end, so a
            ' failure it causes shows up inside this test.
            Threading.Thread.Sleep(1000)
        End Using
    End Sub

    <Fact>
    Public Sub EachTestApiButtonShowsItsResultAndStoresWhatItsCallStores()
        Using h As New Harness()
            Dim company As String = h.Enable(1, "Harbor Dental")
            Harness.Exec("DELETE FROM plugin_velraren_properties WHERE Name IN ('MSPName', 'DataCenterAddress')")
            Harness.SetProperty("DataCenterAddress", h.Api.Address)
            Harness.AddAgent(1, Nothing, Nothing, Nothing, Nothing, Nothing)
            Dim form As New GalbeDex.TestAPI(h.Host)
            form.Show()
            Dim terminal As RichTextBox = Harness.Find(Of RichTextBox)(form, "tbox_Terminal")
            ' PerformClick runs the handler on the test thread, and each result is the whole
            ' terminal text, so asserts such as Equal("Success") rely on each button replacing the
            ' earlier output.
            Dim click = Function(button As String)
                            Harness.Find(Of Button)(form, button).PerformClick()
                            Return terminal.Text
                        End Function
            ' Anchored at both ends, so the terminal holds only the prefix and a 32-character
            ' lowercase hex token.
            Assert.Matches("^Got token -> [0-9a-f]{32}$", click("btn_GetToken"))
            Assert.Equal("Success", click("btn_GetMSP"))
            Assert.Equal("Sample MSP", Harness.Scalar("SELECT Value FROM plugin_velraren_properties WHERE Name = 'MSPName'"))
            ' Three successes in a row, one for each installer URL the clients table holds; only
            ' the Mac URL is checked here.
            Assert.EndsWith("SuccessSuccessSuccess", click("btn_GetInstaller"))
            Assert.Equal($"{h.Api.Address}/download/{company}/mac/installer.pkg", Harness.Scalar("SELECT MacInstallerURL FROM plugin_velraren_clients"))
            Assert.Contains("Parsing Device Data for ID = [", click("btn_GetDevices"))
            Dim device As String = DeviceID(h, "HD-WS01")
            Assert.Equal(device, Harness.Scalar("SELECT DeviceID FROM plugin_velraren_agents WHERE ComputerID = 1"))
            Assert.StartsWith("Success -> " & vbCrLf & "Company ID = " & company, click("btn_GetCompanies"))
            ' Safe, warning and severe device counts for the company.
            Assert.Equal("2 1 0", Harness.Scalar("SELECT concat(Device_Safe, ' ', Device_Warn, ' ', Device_Severe) FROM plugin_velraren_clients"))
            Assert.Contains("ThreatName = [Win32:Trojan-gen]", click("btn_AVThreat"))
            Assert.Contains("Status = [QUARANTINED]", click("btn_AVChest"))
            Assert.Equal("2 1", Harness.Scalar("SELECT concat(Threat_TotalCount, ' ', Chest_TotalCount) FROM plugin_velraren_av_counts WHERE DeviceID = @p0", device))
        End Using
    End Sub

End Class
