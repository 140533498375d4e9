' This test form loads connection settings from the plugin's properties table and lets a user fire
' each remote API call from a button, showing the outcome in a terminal text box. Most handlers
' request a fresh access token with the stored credentials and then pass it, with the control
' center, to one method of the API helper. The loaded settings and the latest token sit in fields
' shared by all handlers. The constructor must supply the control center before Load runs, because
' Load queries through it.
Imports LabTech.Interfaces

Partial Public Class TestAPI
    Private myICC As IControlCenter
    Private Response As String = ""
    Private myAPI As New VelrarenAPIFunctions
    Dim Grant_Type As String = Nothing
    Dim Scope As String = Nothing
    Dim Client_ID As String = Nothing
    Dim MSPID As String = Nothing
    Dim ClientSecret As String = Nothing
    Dim AuthorizationServer As String = Nothing
    Private Access_Token As String = ""
    ''' <summary>
    ''' Assigned a row count: 0 when the DEBUG setting is absent or not '1', otherwise the number of
    ''' matching rows.
    ''' </summary>
    Dim DEBUG As Integer = 0
    ''' <summary>
    ''' Settings are read once, when the form loads. Editing plugin_velraren_properties while the form
    ''' is open has no effect until it is reopened.
    ''' </summary>
    Private Sub TestAPI_Load(sender As System.Object, e As System.EventArgs) Handles Me.Load
        DEBUG = myICC.GetSQL("SELECT Count(Value) FROM plugin_velraren_properties WHERE `Name` = 'DEBUG' and `Value` = '1';")
        Grant_Type = myICC.GetSQL("SELECT `Value` FROM plugin_velraren_properties WHERE `Name` = 'Grant_Type'")
        Scope = myICC.GetSQL("SELECT `Value` FROM plugin_velraren_properties WHERE `Name` = 'Scope'")
        ' The setting is stored under the name 'ClientID' but kept in Client_ID, the credential
        ' used for tokens. It is separate from the per-client IDs read from the clients table.
        Client_ID = myICC.GetSQL("SELECT `Value` FROM plugin_velraren_properties WHERE `Name` = 'ClientID'")
        ClientSecret = myICC.GetSQL("SELECT `Value` FROM plugin_velraren_properties WHERE `Name` = 'ClientSecret'")
        MSPID = myICC.GetSQL("SELECT `Value` FROM plugin_velraren_properties WHERE `Name` = 'MSPID'")
        AuthorizationServer = myICC.GetSQL("SELECT `Value` FROM plugin_velraren_properties WHERE `Name` = 'AuthorizationServer'")
    End Sub

    Public Sub New(ByVal objClient As IControlCenter)
        InitializeComponent()
        myICC = objClient
    End Sub

    Private Sub btn_GetToken_Click(sender As System.Object, e As System.EventArgs) Handles btn_GetToken.Click
        tbox_Terminal.Text = "Starting..." & vbCrLf
        ' Repainting now lets "Starting..." show while the handler waits for the token call to
        ' return.
        tbox_Terminal.Refresh()
        Dim Token = myAPI.PostNewAccessToken(Client_ID, ClientSecret, AuthorizationServer, Grant_Type, Scope)
        ' The helper signals failure with a return value beginning with "Failed". Anything else is
        ' treated as the token.
        If Token.StartsWith("Failed") Then
            tbox_Terminal.Text = "Failed to get token -> " & Token
        Else
            tbox_Terminal.Text = "Got token -> " & Token
        End If
    End Sub

    Private Sub btn_GetMSP_Click(sender As System.Object, e As System.EventArgs) Handles btn_GetMSP.Click
        tbox_Terminal.Text = "Starting..." & vbCrLf
        tbox_Terminal.Refresh()
        Access_Token = myAPI.PostNewAccessToken(Client_ID, ClientSecret, AuthorizationServer, Grant_Type, Scope)
        ' A failed token request is shown as it is, not sent on as the token.
        If Access_Token.StartsWith("Failed") Then
            tbox_Terminal.Text = "Failed to get token -> " & Access_Token
        Else
            tbox_Terminal.Text = myAPI.GetMSPAccount(myICC, Access_Token)
        End If
    End Sub

    Private Sub btn_GetDevices_Click(sender As System.Object, e As System.EventArgs) Handles btn_GetDevices.Click
        tbox_Terminal.Text = "Starting..." & vbCrLf
        tbox_Terminal.Refresh()
        ' Only one client is handled per click: the one with the oldest LastUpdate.
        Dim strSQL As String = "SELECT ClientID, Company_ID, Company_Name FROM plugin_velraren_clients ORDER BY LastUpdate ASC LIMIT 1;"
        ' Both checks return before any database or network work. Here the message replaces the
        ' terminal text, whereas the installer handler appends it.
        If Client_ID = "" Then
            tbox_Terminal.Text = "Failed - Missing Client_ID property"
            Return
        End If
        If AuthorizationServer = "" Then
            tbox_Terminal.Text = "Failed - Missing AuthorizationServer property"
            Return
        End If

        Dim strCompany_ID As String = ""
        Dim strClientID As String = ""
        Dim strCompany_Name As String = ""

        Dim dtData As DataSet = myICC.GetDataSet(strSQL)

        ' With no client rows, nothing further runs and the terminal keeps only "Starting...".
        If dtData.Tables(0).Rows.Count > 0 Then
            ' Appending "" turns a DBNull cell into an empty string instead of throwing.
            strCompany_ID = dtData.Tables(0).Rows(0).Item("Company_ID") & ""
            strClientID = dtData.Tables(0).Rows(0).Item("ClientID") & ""
            strCompany_Name = dtData.Tables(0).Rows(0).Item("Company_Name") & ""
            myICC.LogMessage(String.Format("Velraren Maintenance getting Device data for [ {0} ]", strCompany_Name))
            'Get new token
            Access_Token = myAPI.PostNewAccessToken(Client_ID, ClientSecret, AuthorizationServer, Grant_Type, Scope)
            tbox_Terminal.Text &= myAPI.PostDeviceStatus(myICC, strClientID, strCompany_ID, Access_Token)
        End If
    End Sub
    Private Sub btn_GetInstaller_Click(sender As Object, e As EventArgs) Handles btn_GetInstaller.Click
        tbox_Terminal.Text = "Starting..." & vbCrLf
        tbox_Terminal.Refresh()
        ' Without ORDER BY, the database decides which client row comes back first.
        Dim strSQL As String = "SELECT Company_ID, Company_Name FROM plugin_velraren_clients LIMIT 1;"
        If Client_ID = "" Then
            tbox_Terminal.Text += "Failed - Missing Client_ID property"
            Return
        End If
        If AuthorizationServer = "" Then
            tbox_Terminal.Text += "Failed - Missing AuthorizationServer property"
            Return
        End If

        Dim dtData As DataSet = myICC.GetDataSet(strSQL)
        If dtData.Tables(0).Rows.Count > 0 Then
            Dim strCompany_ID As String = dtData.Tables(0).Rows(0).Item("Company_ID") & ""
            Dim strCompany_Name As String = dtData.Tables(0).Rows(0).Item("Company_Name") & ""
            ' Unlike the device handler, progress is written to the terminal rather than to the
            ' host log.
            tbox_Terminal.Text += String.Format("Velraren Maintenance getting Installers for [ {0} ]", strCompany_Name)
            'Get new token
            Access_Token = myAPI.PostNewAccessToken(Client_ID, ClientSecret, AuthorizationServer, Grant_Type, Scope)
            ' One token serves three requests, one per platform key. Results are appended in the
            ' order WIN, WIN_SERVER, MAC.
            tbox_Terminal.Text &= myAPI.PostAVInstaller(myICC, strCompany_ID, "WIN", Access_Token)
            tbox_Terminal.Text &= myAPI.PostAVInstaller(myICC, strCompany_ID, "WIN_SERVER", Access_Token)
            tbox_Terminal.Text &= myAPI.PostAVInstaller(myICC, strCompany_ID, "MAC", Access_Token)
        End If

    End Sub
    Private Sub btn_GetCompanies_Click(sender As Object, e As EventArgs) Handles btn_GetCompanies.Click
        tbox_Terminal.Text = "Starting..." & vbCrLf
        tbox_Terminal.Refresh()
        Access_Token = myAPI.PostNewAccessToken(Client_ID, ClientSecret, AuthorizationServer, Grant_Type, Scope)
        ' The overview overwrites the terminal, so "Starting..." does not remain.
        tbox_Terminal.Text = myAPI.GetCompanyOverview(myICC, Access_Token)
    End Sub
    Private Sub btn_AVThreat_Click(sender As Object, e As EventArgs) Handles btn_AVThreat.Click
        tbox_Terminal.Text = "Starting..." & vbCrLf

        ' Because of the non-null DeviceID filter, the LEFT JOIN keeps only clients with at least
        ' one agent row. Only the first returned row is used, so one device is sent per click.
        Dim strSQL As String = "SELECT C.ClientID,c.Company_ID, c.Company_Name, a.DeviceID, health FROM plugin_velraren_clients c LEFT JOIN plugin_velraren_agents a ON a.CompanyID = c.Company_ID WHERE a.DeviceID is NOT NULL;"
        Dim strClientID As String = ""
        Dim strCompany_ID As String = ""
        Dim strDeviceID As String = ""
        Dim dtData As DataSet = myICC.GetDataSet(strSQL)
        If dtData.Tables(0).Rows.Count > 0 Then
            strCompany_ID = dtData.Tables(0).Rows(0).Item("Company_ID") & ""
            strClientID = dtData.Tables(0).Rows(0).Item("ClientID") & ""
            strDeviceID = dtData.Tables(0).Rows(0).Item("DeviceID") & ""

            ' The repaint comes after the query, so "Starting..." appears only once rows are
            ' found.
            tbox_Terminal.Refresh()

            'Get new token
            Access_Token = myAPI.PostNewAccessToken(Client_ID, ClientSecret, AuthorizationServer, Grant_Type, Scope)
            tbox_Terminal.Text &= myAPI.PostDeviceThreats(myICC, strClientID, strCompany_ID, strDeviceID, Access_Token)
        End If


    End Sub
    ''' <summary>
    ''' This follows the threat handler step for step and differs only in the API method called for
    ''' the chosen device.
    ''' </summary>
    Private Sub btn_AVChest_Click(sender As Object, e As EventArgs) Handles btn_AVChest.Click
        tbox_Terminal.Text = "Starting..." & vbCrLf

        Dim strSQL As String = "SELECT C.ClientID,c.Company_ID, c.Company_Name, a.DeviceID, health FROM plugin_velraren_clients c LEFT JOIN plugin_velraren_agents a ON a.CompanyID = c.Company_ID WHERE a.DeviceID is NOT NULL;"
        Dim strClientID As String = ""
        Dim strCompany_ID As String = ""
        Dim strDeviceID As String = ""
        Dim dtData As DataSet = myICC.GetDataSet(strSQL)
        If dtData.Tables(0).Rows.Count > 0 Then
            strCompany_ID = dtData.Tables(0).Rows(0).Item("Company_ID") & ""
            strClientID = dtData.Tables(0).Rows(0).Item("ClientID") & ""
            strDeviceID = dtData.Tables(0).Rows(0).Item("DeviceID") & ""

            tbox_Terminal.Refresh()

            'Get new token
            Access_Token = myAPI.PostNewAccessToken(Client_ID, ClientSecret, AuthorizationServer, Grant_Type, Scope)
            tbox_Terminal.Text &= myAPI.PostDeviceChest(myICC, strClientID, strCompany_ID, strDeviceID, Access_Token)
        End If

    End Sub
End Class
