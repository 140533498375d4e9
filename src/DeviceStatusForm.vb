Imports LabTech.Interfaces
Imports System.Threading

''' <summary>
''' Device window: loads the plugin settings, then fills the labels and text box with the device's
''' portal status, threats and quarantine on a worker thread.
''' </summary>
Public Class DeviceStatusForm

#Region "Variables"
    Dim myICC As IControlCenter
    Private Response As String = ""
    Private myAPI As VelrarenAPIFunctions = New VelrarenAPIFunctions()
    Private Grant_Type As String = Nothing
    Private Scope As String = Nothing
    Private Client_ID As String = Nothing
    Private MSPID As String = Nothing
    Private ClientSecret As String = Nothing
    Private AuthorizationServer As String = Nothing
    Private Access_Token As String = ""
    Private DEBUG As Integer = 0
    Private mDeviceID As String = ""
#End Region

    Public Sub New(ByVal objClient As IControlCenter, DeviceID As String)
        InitializeComponent()
        myICC = objClient
        mDeviceID = DeviceID
    End Sub
    Private Sub DeviceStatusForm_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown

        Dim StatusThread As Thread
        ' Counts matching rows, so DEBUG is 1 only when a DEBUG row with Value '1' exists, and 0
        ' otherwise.
        DEBUG = myICC.GetSQL("SELECT Count(Value) FROM plugin_velraren_properties WHERE `Name` = 'DEBUG' and `Value` = '1';")
        Grant_Type = myICC.GetSQL("SELECT `Value` FROM plugin_velraren_properties WHERE `Name` = 'Grant_Type'")
        Scope = myICC.GetSQL("SELECT `Value` FROM plugin_velraren_properties WHERE `Name` = 'Scope'")
        Client_ID = myICC.GetSQL("SELECT `Value` FROM plugin_velraren_properties WHERE `Name` = 'ClientID'")
        ClientSecret = myICC.GetSQL("SELECT `Value` FROM plugin_velraren_properties WHERE `Name` = 'ClientSecret'")
        MSPID = myICC.GetSQL("SELECT `Value` FROM plugin_velraren_properties WHERE `Name` = 'MSPID'")
        AuthorizationServer = myICC.GetSQL("SELECT `Value` FROM plugin_velraren_properties WHERE `Name` = 'AuthorizationServer'")

        ' The portal calls block, so they run on their own thread once the form is shown. Under Mono,
        ' Load comes before the form knows its own thread, and an Invoke from there may run off it.
        ' IsBackground lets the process exit without waiting for the thread.
        StatusThread = New Thread(AddressOf GetDeviceStatus)
        StatusThread.IsBackground = True
        StatusThread.Start()

    End Sub
    Private Sub GetDeviceStatus()
        Try
            ' The device ID is escaped because it is placed inside a quoted SQL literal.
            Dim DeviceQuery As String = String.Format("SELECT C.ClientID,c.Company_ID, c.Company_Name, a.health, a.Status, a.Name FROM plugin_velraren_clients c LEFT JOIN plugin_velraren_agents a ON a.CompanyID = c.Company_ID WHERE a.DeviceID = '{0}';", SqlEscape(mDeviceID))
            Dim Data As DataSet = myICC.GetDataSet(DeviceQuery)
            ' With no matching row the window stays blank, and no error is shown.
            If (Data.Tables(0).Rows.Count > 0) Then
                ' Appending "" turns a DBNull column into an empty string instead of failing the
                ' assignment.
                Dim CompanyID As String = Data.Tables(0).Rows(0).Item("Company_ID") & ""
                Dim ClientID As String = Data.Tables(0).Rows(0).Item("ClientID") & ""
                ' This runs on a worker thread, so the controls are changed on the form's own thread
                ' through Invoke.
                Invoke(New MethodInvoker(Sub()
                                             lbl_Health.Text = Data.Tables(0).Rows(0).Item("Health") & ""
                                             lbl_Status.Text = Data.Tables(0).Rows(0).Item("Status") & ""
                                             lbl_AgentName.Text = Data.Tables(0).Rows(0).Item("Name") & ""
                                             lbl_ClientName.Text = myICC.GetClient(ClientID).Name & ""
                                         End Sub))

                ' A fresh token is requested on every load and shared by the three portal calls
                ' below.
                Access_Token = myAPI.PostNewAccessToken(Client_ID, ClientSecret, AuthorizationServer, Grant_Type, Scope)
                ' Each reply is fetched on this thread and shown through Invoke, so the form paints
                ' the progress line before the next blocking call.
                Invoke(New MethodInvoker(Sub() tbox_Terminal.Text = "Retrieving Device Informaion from Velraren portal... "))
                Dim Reply As String = myAPI.PostDeviceStatusByID(myICC, ClientID, CompanyID, mDeviceID, Access_Token)
                Invoke(New MethodInvoker(Sub() tbox_Terminal.Text &= Reply & vbCrLf & "Retrieving AV Threats from Velraren portal... "))
                Reply = myAPI.PostDeviceThreats(myICC, ClientID, CompanyID, mDeviceID, Access_Token)
                Invoke(New MethodInvoker(Sub() tbox_Terminal.Text &= Reply & vbCrLf & "Retrieving AV Chest from Velraren portal... "))
                Reply = myAPI.PostDeviceChest(myICC, ClientID, CompanyID, mDeviceID, Access_Token)
                Invoke(New MethodInvoker(Sub() tbox_Terminal.Text &= Reply))
            End If
        Catch ex As Exception
            ' Any failure, including the token request, is appended after whatever text is already
            ' shown. A window closed meanwhile can't show it, and nothing may escape this thread.
            Try
                Invoke(New MethodInvoker(Sub() tbox_Terminal.Text += ex.Message))
            Catch exClosed As Exception
            End Try
        End Try
    End Sub

    ''' <summary>
    ''' Doubling backslashes and single quotes keeps the value inside a single-quoted literal.
    ''' Nothing becomes "".
    ''' </summary>
    Private Shared Function SqlEscape(ByVal value As String) As String
        If value Is Nothing Then Return ""
        Return value.Replace("\", "\\").Replace("'", "''")
    End Function
End Class
