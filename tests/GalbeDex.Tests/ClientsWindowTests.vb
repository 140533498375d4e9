' Jobs 16 to 18: the clients window (AV_AdminForm).

Public Class ClientsWindowTests

    ''' <summary>
    ''' Builds the clients window on the harness host and shows it, so the window's load code fills
    ''' the grid before it is returned. Find throws unless exactly one control in the form has the
    ''' name "dgv_Clients".
    ''' </summary>
    Private Shared Function ShowClients(ByVal h As Harness) As DataGridView
        Dim form As New GalbeDex.AV_AdminForm(h.Host)
        form.Show()
        Return Harness.Find(Of DataGridView)(form, "dgv_Clients")
    End Function

    ''' <summary>
    ''' Ticks the checkbox in column 1 of the row whose column 3 holds the client name. The enable
    ''' and disable buttons in these tests act on the ticked rows. RowOf throws if no row carries
    ''' that name.
    ''' </summary>
    Private Shared Sub Check(ByVal grid As DataGridView, ByVal client As String)
        grid.Rows(Harness.RowOf(grid, 3, client)).Cells(1).Value = True
    End Sub

    Private Shared Function Companies(ByVal h As Harness) As IEnumerable(Of String)
        Return h.Api.State("companies").Select(Function(c) c.Value(Of String)("companyName"))
    End Function

    ''' <summary>
    ''' Deleting the usersec row for client 3 with ComputerID 0 is expected to drop that client from
    ''' user 1's list. The grid then holds exactly Birch Legal and Harbor Dental, compared after
    ''' sorting so row order does not matter.
    ''' </summary>
    <Fact>
    Public Sub ListsTheUsersClientsWithCountsAndWhichAreEnabled()
        Using h As New Harness()
            Dim companyID As String = h.Enable(1, "Harbor Dental")
            Harness.Exec("DELETE FROM usersec WHERE ClientID = 3 AND ComputerID = 0")
            Dim grid As DataGridView = ShowClients(h)
            Assert.Equal({"Birch Legal", "Harbor Dental"}, grid.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Cells(3).Value)).OrderBy(Function(n) n))
            Dim harbor As DataGridViewRow = grid.Rows(Harness.RowOf(grid, 3, "Harbor Dental"))
            ' Column 0 is the client ID and column 7 is the company ID that Enable stored. Columns
            ' 4 to 6 hold counts taken from the sample database. A client that was never enabled
            ' shows an empty column 7 rather than a missing value.
            Assert.Equal({"1", "2", "2", "1", companyID}, {harbor.Cells(0).Value, harbor.Cells(4).Value, harbor.Cells(5).Value, harbor.Cells(6).Value, harbor.Cells(7).Value})
            Assert.Equal("", grid.Rows(Harness.RowOf(grid, 3, "Birch Legal")).Cells(7).Value)
            Assert.IsAssignableFrom(Of Image)(harbor.Cells(2).Value)
        End Using
    End Sub

    ''' <summary>
    ''' The WhenShown timer must be armed before the click: the auto-install dialog is modal, so
    ''' PerformClick does not return until the dialog closes. Only the servers box is ticked before
    ''' OK.
    ''' </summary>
    <Fact>
    Public Sub EnableCreatesACompanyWithTheDialogsFlagsAndCancelChangesNothing()
        Using h As New Harness()
            h.SaveKey()
            Dim grid As DataGridView = ShowClients(h)
            Check(grid, "Birch Legal")
            Harness.WhenShown("AutoInstallForm", Sub(f)
                                                     Harness.Find(Of CheckBox)(f, "cbox_AutoInstallServers").Checked = True
                                                     Harness.Find(Of Button)(f, "btn_OK").PerformClick()
                                                 End Sub)
            Harness.Find(Of Button)(grid.FindForm(), "btn_EnableClients").PerformClick()
            Dim company As String = h.Api.State("companies").Single().Value(Of String)("id")
            Dim row As DataRow = Harness.Rows("SELECT * FROM plugin_velraren_clients").Cast(Of DataRow)().Single()
            ' The stored row mirrors the dialog: AutoInstallServers is 1 because its box was
            ' ticked, and AutoInstallWorkstation is 0 because its box was left alone.
            Assert.Equal({"2", company, "Birch Legal", "1", "0"}, {row("ClientID").ToString(), row("Company_ID"), row("Company_Name"), row("AutoInstallServers").ToString(), row("AutoInstallWorkstation").ToString()})
            Assert.Equal(company, grid.Rows(Harness.RowOf(grid, 3, "Birch Legal")).Cells(7).Value)

            ' Cancelling the dialog must neither create a company nor add a clients row, whatever
            ' rows are still ticked.
            Check(grid, "Maple Farms")
            Harness.WhenShown("AutoInstallForm", Sub(f) Harness.Find(Of Button)(f, "btn_Cancel").PerformClick())
            Harness.Find(Of Button)(grid.FindForm(), "btn_EnableClients").PerformClick()
            Assert.Equal({"Birch Legal"}, Companies(h))
            Assert.Equal("1", Harness.Scalar("SELECT count(*) FROM plugin_velraren_clients"))
        End Using
    End Sub

    <Fact>
    Public Sub DisableDeletesTheCompanyAndPurgesItsRowsAlsoWhenTheCloudNoLongerKnowsIt()
        Using h As New Harness()
            h.Enable(1, "Harbor Dental")
            Dim gone As String = h.Enable(2, "Birch Legal")
            h.Api.State("companies").Children().First(Function(c) c.Value(Of String)("id") = gone).Remove()
            Harness.AddAgent(1, "d1", "ACTIVE", "SAFE", "21.4", "261214")
            Harness.AddAgent(5, "d5", "ACTIVE", "SAFE", "21.4", "261214")
            For Each table As String In {"av_counts", "av_chest", "av_threats"}
                ' av_counts gets no ThreatID column, while the other two tables also get ThreatID
                ' 't'. For av_chest the statement reads: INSERT INTO plugin_velraren_av_chest
                ' (DeviceID, ThreatID) VALUES ('d1', 't'), ('d5', 't').
                Harness.Exec($"INSERT INTO plugin_velraren_{table} (DeviceID{If(table = "av_counts", "", ", ThreatID")}) VALUES ('d1'{If(table = "av_counts", "", ", 't'")}), ('d5'{If(table = "av_counts", "", ", 't'")})")
            Next
            Harness.Exec("INSERT INTO plugin_velraren_risk_checks (DeviceID, Type) VALUES ('d1', 'r'), ('d5', 'r')")
            Dim grid As DataGridView = ShowClients(h)
            Check(grid, "Harbor Dental")
            Check(grid, "Birch Legal")
            Harness.Find(Of Button)(grid.FindForm(), "btn_DisableClients").PerformClick()
            Assert.Empty(Companies(h))
            ' Every per-client and per-device table must be empty afterwards. This includes the
            ' rows of d5 as well as d1, and the risk_checks rows inserted above.
            For Each table As String In {"clients", "agents", "av_counts", "av_chest", "av_threats", "risk_checks"}
                Assert.Equal("0", Harness.Scalar($"SELECT count(*) FROM plugin_velraren_{table}"))
            Next
            ' The client stays listed in the grid; only its company cell is cleared.
            Assert.Equal("", grid.Rows(Harness.RowOf(grid, 3, "Harbor Dental")).Cells(7).Value)
        End Using
    End Sub

End Class
