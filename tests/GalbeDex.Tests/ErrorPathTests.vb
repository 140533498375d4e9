' The error paths the jobs rest on: a refused token, an answer that is not JSON, an empty DataCenterAddress.

Public Class ErrorPathTests

    ''' <summary>
    ''' The wrong secret makes the token request fail. Syncronize is called directly on the one
    ''' CommandService, and WaitFor pumps messages until the refusal reaches the log, because the
    ''' cycle finishes after the call returns.
    ''' </summary>
    <Fact>
    Public Sub ACycleWithARefusedTokenStoresNothingAndLogsTheRefusal()
        Using h As New Harness()
            h.Enable(1, "Harbor Dental")
            Harness.AddAgent(1, "d1", "ACTIVE", "SAFE", "21.4", "261214")
            Harness.SetProperty("ClientSecret", "wrong")
            Harness.SetProperty("CMDSPEED", "1")
            h.Host.Syncs2.Single().Syncronize()
            Assert.True(Harness.WaitFor(Function() h.Log.Contains("Velraren Get Chest Counts Failed with Status Code : Unauthorized")))
            Assert.Contains("Velraren GetWINInstaller Failed with Status Code : Unauthorized", h.Log)
            ' Scalar turns NULL, or no row at all, into "" through Convert.ToString. So "" here
            ' means nothing was written, whether the column is empty or null.
            Assert.Equal("", Harness.Scalar("SELECT WinInstallerURL FROM plugin_velraren_clients"))
            Assert.Equal("", Harness.Scalar("SELECT Device_Safe FROM plugin_velraren_clients"))
            Assert.Equal("0", Harness.Scalar("SELECT count(*) FROM plugin_velraren_av_counts"))
        End Using
    End Sub

    ''' <summary>
    ''' GetMSP on the TestAPI form must report a failure in its terminal box and leave MSPName
    ''' unset. An absent row also reads as "" through Scalar.
    ''' </summary>
    <Fact>
    Public Sub AnAccountAnswerThatIsNotJsonFailsAndStoresNothing()
        Using h As New Harness()
            h.SaveKey()
            ' The version check answers plain text; the fragment drops the path the plug-in appends.
            Harness.SetProperty("CompanyListServer", h.Api.Address & "/api/Velraren-versioncheck.php?product=Velraren#")
            Dim form As New GalbeDex.TestAPI(h.Host)
            form.Show()
            Harness.Find(Of Button)(form, "btn_GetMSP").PerformClick()
            Assert.StartsWith("Failed ", Harness.Find(Of RichTextBox)(form, "tbox_Terminal").Text)
            Assert.Equal("", Harness.Scalar("SELECT Value FROM plugin_velraren_properties WHERE Name = 'MSPName'"))
        End Using
    End Sub

    <Fact>
    Public Sub EnablingWithAnEmptyDataCenterAddressCreatesNoCompany()
        Using h As New Harness()
            h.SaveKey()
            Harness.SetProperty("DataCenterAddress", "")
            Dim form As New GalbeDex.AV_AdminForm(h.Host)
            form.Show()
            Dim grid As DataGridView = Harness.Find(Of DataGridView)(form, "dgv_Clients")
            grid.Rows(Harness.RowOf(grid, 3, "Harbor Dental")).Cells(1).Value = True
            Harness.WhenShown("AutoInstallForm", Sub(f) Harness.Find(Of Button)(f, "btn_OK").PerformClick())
            Harness.Find(Of Button)(form, "btn_EnableClients").PerformClick()
            Assert.Empty(h.Api.State("companies"))
            Assert.Equal("0", Harness.Scalar("SELECT count(*) FROM plugin_velraren_clients"))
        End Using
    End Sub

End Class
