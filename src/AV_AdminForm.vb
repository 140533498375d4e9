' A Windows Forms admin window for the LabTech control center lists the current user's clients and
' lets the user enable or disable each one with the Velraren service. On load it reads the token
' settings and a debug flag from plugin_velraren_properties, fills the grid through LoadClients
' and prepares the spinner image. The enable and disable handlers walk the checked grid rows and
' request an access token for each client they act on through VelrarenAPIFunctions. They then call
' the create or delete method and reload the grid from the database. The grid's column positions
' are shared between LoadClients and both handlers.
#Region "Imports"

Imports LabTech.Interfaces

#End Region

Public Class AV_AdminForm

    ''' <summary>
    ''' myICC and myICC2 hold the same object; myICC2 is used only to read UserID for the client
    ''' query.
    ''' </summary>
    Dim myICC As IControlCenter
    Dim myICC2 As IControlCenter2
    Dim Response As String = ""
    ''' <summary>
    ''' One API helper is created with the form and used for every token, create and delete call.
    ''' </summary>
    Dim myAPI As New VelrarenAPIFunctions
    ''' <summary>
    ''' These settings stay Nothing until Load runs; both handlers pass them unchanged to
    ''' PostNewAccessToken.
    ''' </summary>
    Dim Grant_Type As String = Nothing
    Dim Scope As String = Nothing
    Dim Client_ID As String = Nothing
    Dim MSPID As String = Nothing
    Dim ClientSecret As String = Nothing
    Dim AuthorizationServer As String = Nothing
    Dim DEBUG As Integer = 0
    Dim timercount As Integer = 0

    Public Sub New(ByVal objClient As IControlCenter)

        InitializeComponent()
        myICC = objClient
        myICC2 = objClient

    End Sub

    Private Sub AV_AdminForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' DEBUG holds a row count, so the debug message boxes appear only when exactly one DEBUG row
        ' has the value '1'; two such rows give 2 and keep them hidden.
        DEBUG = myICC.GetSQL("SELECT Count(Value) FROM plugin_velraren_properties WHERE `Name` = 'DEBUG' and `Value` = '1';")
        ' Each setting is read from the row with its own Name, so renaming a property row leaves
        ' the matching setting unset.
        Grant_Type = myICC.GetSQL("SELECT `Value` FROM plugin_velraren_properties WHERE `Name` = 'Grant_Type'")
        Scope = myICC.GetSQL("SELECT `Value` FROM plugin_velraren_properties WHERE `Name` = 'Scope'")
        Client_ID = myICC.GetSQL("SELECT `Value` FROM plugin_velraren_properties WHERE `Name` = 'ClientID'")
        ClientSecret = myICC.GetSQL("SELECT `Value` FROM plugin_velraren_properties WHERE `Name` = 'ClientSecret'")
        MSPID = myICC.GetSQL("SELECT `Value` FROM plugin_velraren_properties WHERE `Name` = 'MSPID'")
        AuthorizationServer = myICC.GetSQL("SELECT `Value` FROM plugin_velraren_properties WHERE `Name` = 'AuthorizationServer'")
        ' LoadClients runs before setGears, so the spinner gets its image and is hidden only after
        ' the grid is filled.
        LoadClients()
        setGears()
    End Sub

    Private Sub LoadClients()
        Try
            ' The Company_ID subquery must find at most one plugin_velraren_clients row per
            ' ClientID. The joins limit the list to clients where the current user has a usersec
            ' entry with computerid = 0.
            Dim dgv_Clients_ReLoad_SQL_Query As String = $"SELECT C.ClientID, C.Name as CompanyName, (Select Company_ID from plugin_velraren_clients where ClientID = C.ClientID) As Company_ID, (Select count(LocationID) from locations where ClientID = C.ClientID) As Locations, (Select count(ComputerID) from computers where ClientID = C.ClientID and OS LIKE '%Windows%') As WinAgents, (Select count(ComputerID) from computers where ClientID = C.ClientID and OS LIKE '%darwin%') As MacAgents FROM clients C JOIN usersec ON usersec.clientid = C.clientid JOIN users ON users.userid = usersec.userid AND usersec.computerid = 0 WHERE users.UserID = '{myICC2.UserID}';"
            Dim dgv_Clients_ds As DataSet = myICC.GetDataSet(dgv_Clients_ReLoad_SQL_Query)
            ' The grid is cleared first, so zero rows leave it empty.
            dgv_Clients.Rows.Clear()
            ' Rows are added in the order ClientID, checkbox, icon, name, locations, Windows
            ' agents, Mac agents, Company_ID. Both handlers read cells 0, 1, 3 and 7 by index, so
            ' this order must match the grid's columns.
            If dgv_Clients_ds.Tables(0).Rows.Count > 0 Then
                For i = 0 To dgv_Clients_ds.Tables(0).Rows.Count - 1
                    ' Appending "" turns DBNull into an empty string, so a client with no
                    ' plugin_velraren_clients row ends up with Company_ID "".
                    Dim clientID1 As String = dgv_Clients_ds.Tables(0).Rows(i).Item("ClientID") & ""
                    Dim CompanyName1 As String = dgv_Clients_ds.Tables(0).Rows(i).Item("CompanyName") & ""
                    Dim Locations1 As String = dgv_Clients_ds.Tables(0).Rows(i).Item("Locations") & ""
                    Dim WinAgents1 As String = dgv_Clients_ds.Tables(0).Rows(i).Item("WinAgents") & ""
                    Dim MacAgents1 As String = dgv_Clients_ds.Tables(0).Rows(i).Item("MacAgents") & ""
                    Dim Company_ID_Velraren As String = dgv_Clients_ds.Tables(0).Rows(i).Item("Company_ID") & ""
                    ' The down arrow marks a client with no stored Velraren ID. The up arrow
                    ' replaces it when Company_ID is non-empty.
                    Dim imageIcon As Image = My.Resources.down_arrow

                    If Not Company_ID_Velraren = "" Then
                        imageIcon = My.Resources.up_arrow
                    End If

                    ' Every row starts unchecked, which is why a reload clears the selection.
                    dgv_Clients.Rows.Add({clientID1, False, imageIcon, CompanyName1, Locations1, WinAgents1, MacAgents1, Company_ID_Velraren})
                Next
            End If
        Catch ex As Exception
            ' An error here is only shown. The grid keeps whatever rows were added before the
            ' failure.
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    Private Sub Btn_EnableClients_Click(sender As Object, e As EventArgs) Handles btn_EnableClients.Click
        'Enable Clients
        pbox_Gears.Visible = True
        ' The handler runs its API calls synchronously on the UI thread. Refresh forces the
        ' spinner and button text to paint before those blocking calls start.
        pbox_Gears.Refresh()
        btn_EnableClients.Text = "Enabling..."
        btn_EnableClients.Refresh()
        Dim AutoInstallforServers As Integer = 0
        Dim AutoInstallforWorkstations As Integer = 0
        ' The dialog's two checkboxes become 1 or 0 flags that are passed to every company created
        ' in this run. Cancelling skips the rows and only resets the UI.
        Dim AutoInstallForm1 As New AutoInstallForm
        If AutoInstallForm1.ShowDialog = DialogResult.OK Then
            If AutoInstallForm1.cbox_AutoInstallServers.Checked = True Then
                AutoInstallforServers = 1
            End If
            If AutoInstallForm1.cbox_AutoInstallWorkstation.Checked = True Then
                AutoInstallforWorkstations = 1
            End If
            Try
                ' EndEdit commits a checkbox edit still in progress, so the last box clicked is
                ' counted.
                dgv_Clients.EndEdit()
                For Each row1 As DataGridViewRow In dgv_Clients.Rows
                    ' Cell 0 holds the console ClientID; the Velraren company ID is in cell 7.
                    Dim clientID1 As String = row1.Cells.Item(0).Value.ToString()
                    Dim CompanyName1 As String = row1.Cells.Item(3).Value.ToString()
                    ' The checkbox value is read as text and parsed, so it must be "True" or
                    ' "False".
                    Dim CheckBoxCheck As Boolean = Boolean.Parse(row1.Cells.Item(1).Value.ToString())
                    Dim VelrarenCompanyID As String = row1.Cells.Item(7).Value.ToString()
                    If CheckBoxCheck = True Then
                        ' Only clients without a Velraren ID are created; enabled ones are
                        ' skipped.
                        If VelrarenCompanyID = "" Then
                            ' A new token is requested for every checked client that has no ID.
                            ' For example, three such clients cause three token requests and three
                            ' PostNewCompany calls.
                            Dim AccessToken As String = myAPI.PostNewAccessToken(Client_ID, ClientSecret, AuthorizationServer, Grant_Type, Scope)
                            ' A failed token request is shown, and no company is posted with it.
                            If AccessToken.StartsWith("Failed") Then
                                MessageBox.Show(AccessToken)
                            Else
                                Dim results As String = myAPI.PostNewCompany(myICC, clientID1, CompanyName1, AccessToken, AutoInstallforServers, AutoInstallforWorkstations)
                                ' Failure text is shown only when DEBUG is 1 and the result lacks
                                ' "Success". Otherwise a failed create is silent, and the row
                                ' simply keeps its down arrow after the reload.
                                If Not results.Contains("Success") And DEBUG = 1 Then
                                    MessageBox.Show(results)
                                End If
                            End If
                        Else
                            If DEBUG = 1 Then
                                MessageBox.Show($"Company has ID = {VelrarenCompanyID} - Skipping Company Setup.")
                            End If
                        End If
                    End If
                Next
                ' Reloading shows the new IDs and clears every checkbox.
                LoadClients()
                btn_EnableClients.Text = "Enable Client(s)"
                btn_EnableClients.Refresh()
                ' The spinner is hidden and the button text restored on all three exits: success,
                ' exception and dialog cancel.
                pbox_Gears.Visible = False
                pbox_Gears.Refresh()
            Catch ex As Exception
                pbox_Gears.Visible = False
                pbox_Gears.Refresh()
                btn_EnableClients.Text = "Enable Client(s)"
                btn_EnableClients.Refresh()
                ' The companies made before the failure are shown with their new state.
                LoadClients()
                MessageBox.Show(ex.Message)
            End Try
        Else
            pbox_Gears.Visible = False
            pbox_Gears.Refresh()
            btn_EnableClients.Text = "Enable Client(s)"
            btn_EnableClients.Refresh()
        End If
    End Sub

    ''' <summary>
    ''' Disabling follows the enable flow with no options dialog. Checked rows without an ID are
    ''' skipped silently, even when DEBUG is 1.
    ''' </summary>
    Private Sub btn_DisableClients_Click(sender As Object, e As EventArgs) Handles btn_DisableClients.Click
        pbox_Gears.Visible = True
        pbox_Gears.Refresh()
        btn_DisableClients.Text = "Disabling..."
        btn_DisableClients.Refresh()
        Try
            dgv_Clients.EndEdit()
            For Each row1 As DataGridViewRow In dgv_Clients.Rows
                Dim clientID1 As String = row1.Cells.Item(0).Value.ToString()
                Dim CheckBoxCheck As Boolean = Boolean.Parse(row1.Cells.Item(1).Value.ToString())
                Dim VelrarenCompanyID As String = row1.Cells.Item(7).Value.ToString()
                If CheckBoxCheck = True Then
                    ' Only clients that already have a Velraren ID are deleted.
                    If Not VelrarenCompanyID = "" Then
                        ' As with enabling, a separate token is requested for each client that is
                        ' deleted.
                        Dim AccessToken As String = myAPI.PostNewAccessToken(Client_ID, ClientSecret, AuthorizationServer, Grant_Type, Scope)
                        ' A failed token request is shown, and no delete is sent with it.
                        If AccessToken.StartsWith("Failed") Then
                            MessageBox.Show(AccessToken)
                        Else
                            ' DeleteAccount receives the console ClientID and the stored Velraren
                            ' ID. The reload afterwards shows whatever Company_ID is stored once
                            ' it returns.
                            Dim results As String = myAPI.DeleteAccount(myICC, clientID1, VelrarenCompanyID, AccessToken)
                            ' With DEBUG other than 1, a failed delete shows nothing, and the row
                            ' keeps its up arrow after the reload.
                            If Not results.Contains("Success") And DEBUG = 1 Then
                                MessageBox.Show(results)
                            End If
                        End If
                    End If
                End If
            Next
            ' Reloading runs only after every checked row has been processed, so the grid is read
            ' once per click.
            LoadClients()
            btn_DisableClients.Text = "Disable Client(s)"
            btn_DisableClients.Refresh()
            pbox_Gears.Visible = False
            pbox_Gears.Refresh()
        Catch ex As Exception
            btn_DisableClients.Text = "Disable Client(s)"
            btn_DisableClients.Refresh()
            pbox_Gears.Visible = False
            pbox_Gears.Refresh()
            ' The companies deleted before the failure are shown with their new state.
            LoadClients()
            MessageBox.Show(ex.Message)
        End Try
    End Sub

#Region "Loading Label Spinners"
    'https://www.codeproject.com/Articles/489739/Loading-gif-and-to-show-progress-bar-at-the-time-a
    Private Sub setGears()
        ' The animated image is set once here. The handlers only toggle Visible, so a missing
        ' loader resource would leave the spinner blank.
        pbox_Gears.Image = My.Resources.loader
        pbox_Gears.Visible = False
    End Sub
#End Region


End Class
