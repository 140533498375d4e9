Public Class UpdatePlugin
    Implements LabTech.Interfaces.ISync

    Private m_Host As LabTech.Interfaces.IControlCenter
    Private g_Name As String = "Velraren_AutoUpdates"
    Dim mComputerID As Integer
    Private CHLicenseCount As Integer = 0
    Private CHLicenseUsed As Integer = 0
    Private CHLicenseFree As Integer = 0
    Private LicenseDate As String = ""
    Private IsLicensed As Integer = 1
    Private WeAreExpired As Boolean = False
    ' The last update thread started; an update still running keeps the next one from starting.
    Private newThread As New Threading.Thread(AddressOf autoUpdate)

    Public Sub Initialize(Host As LabTech.Interfaces.IControlCenter) Implements LabTech.Interfaces.ISync.Initialize
        m_Host = Host
    End Sub

    Public Sub Decommision() Implements LabTech.Interfaces.ISync.Decommision
        ' A running update still uses the host, so it is let finish before the host is cleared.
        If newThread.IsAlive Then newThread.Join()
        m_Host = Nothing
    End Sub

    Public ReadOnly Property Name() As String Implements LabTech.Interfaces.ISync.Name
        Get
            Return g_Name & "_ISync"
        End Get
    End Property

    Public Sub Syncronize() Implements LabTech.Interfaces.ISync.Syncronize

        If Not newThread.IsAlive Then
            ' Only begin the update if it's turned on in properties
            If CInt(m_Host.GetSQL("Select count(Value) from plugin_velraren_properties where Name = 'AutoUpdate' and Value = '1'")) = 1 Then
                m_Host.LogMessage("Velraren auto upgrade, checking for new versions")
                newThread = New Threading.Thread(AddressOf autoUpdate)
                newThread.IsBackground = True
                newThread.Start()
                m_Host.LogMessage("Velraren auto upgrade completed")
            Else
                m_Host.LogMessage("Velraren auto upgrade is turned off")
            End If
        End If
    End Sub

    Private Sub autoUpdate()
        Try
            ' The update server's address is a property like the other server addresses; without its row the vendor's server is asked.
            Dim UpdateServer As String = m_Host.GetSQL("SELECT `Value` FROM plugin_velraren_properties WHERE `Name` = 'UpdateServer'") & ""
            If UpdateServer = "-9999" Then UpdateServer = "https://lp.updates.example"
            Dim ServerVersion As String = ""
            Using response As Net.WebResponse = Net.WebRequest.Create(UpdateServer & "/api/Velraren-versioncheck.php?product=Velraren").GetResponse
                Dim dataStream As IO.Stream = response.GetResponseStream
                Dim reader As New IO.StreamReader(dataStream)
                ServerVersion = reader.ReadToEnd
                reader.Close()
                response.Close()
            End Using

            m_Host.LogMessage("Current Velraren plugin version is (" & curVersion & ") and the available version is (" & ServerVersion & ")")

            ' Compared part by part as numbers, so 1.0.0.10 is newer than 1.0.0.3.
            If New Version(ServerVersion) > New Version(curVersion) Then
                Using response2 As Net.WebResponse = Net.WebRequest.Create(UpdateServer & "/api/Velraren-versioncheck.php?product=Velraren&install").GetResponse
                    Dim dataStream As IO.Stream = response2.GetResponseStream
                    Dim reader2 As New IO.StreamReader(dataStream)
                    Dim SQLforUpdate As String = FromBase64(reader2.ReadToEnd)
                    reader2.Close()
                    response2.Close()

                    m_Host.LogMessage("Velraren now updating to version " & ServerVersion)
                    m_Host.SetSQL(SQLforUpdate)
                End Using

            Else
                m_Host.LogMessage("Velraren is currently up to date")
            End If
        Catch ex As Exception
            ' This runs on its own thread, where an uncaught exception would end the host.
            m_Host.LogMessage("Velraren auto upgrade failed - " & ex.Message)
        End Try
    End Sub

    Public Function ToBase64(ByVal stringToEncode As String) As String
        Return Convert.ToBase64String(System.Text.ASCIIEncoding.ASCII.GetBytes(stringToEncode))
    End Function

    Public Function FromBase64(ByVal stringToDecode As String) As String
        Dim enc As Byte()
        enc = Convert.FromBase64String(stringToDecode)
        Return System.Text.ASCIIEncoding.ASCII.GetString(enc)
    End Function

End Class
