' Runs as a host plug-in that keeps the host's database and a remote API in step on a background
' thread. The host calls Initialize once, then calls Syncronize on its own timer. Syncronize
' starts runCycle on a new thread only after the previous one has ended, and Decommision waits for
' a running cycle before it drops the host reference. Each cycle reads the DEBUG and CMDSPEED
' flags from plugin_velraren_properties, then runs seven steps in a fixed order: register new
' agents, request installers, schedule installs, then refresh device, company, virus and chest
' data. Each step catches its own exceptions, so a failing step does not stop the ones after it.
' All steps share the host reference, the two flags and one API helper.
Imports LabTech.Interfaces
Imports System.Threading

Public Class CommandService
    Implements LabTech.Interfaces.ISync2


    ''' <summary>
    ''' Host handle set by Initialize and set to Nothing by Decommision. The cycle thread and every
    ''' step call through it, so it has to be set before the first Syncronize call.
    ''' </summary>
    Private myICC As IControlCenter
    Private g_Name As String = "Velraren_Command_Manager"
    ''' <summary>
    ''' Reloaded at the start of each cycle as a row count. Only the value 1 turns on the extra
    ''' progress lines and the logging of exceptions caught inside the steps.
    ''' </summary>
    Dim DEBUG As Integer = 0
    ''' <summary>
    ''' Also reloaded each cycle. A value of 0 selects the mode gated by the clock minute, and any
    ''' other count runs every step on each cycle.
    ''' </summary>
    Dim CMDSPEED As Integer = 0

    ''' <summary>
    ''' Holds the current cycle thread. Syncronize replaces it with a fresh thread only once the old
    ''' one has stopped.
    ''' </summary>
    Private trd_LT As Thread
    ' 1 once the slow mode's cycle has run in this hour's window; 0 again outside the window.
    Private commandCount As Integer = 0
    ''' <summary>
    ''' A single API helper, reused by every step in every cycle.
    ''' </summary>
    Private myAPI As New VelrarenAPIFunctions


#Region " Begin ISync interface "


    ''' <summary>
    ''' The plug-in is being loaded and this is its one and only chance to define its
    ''' name which will appear in the left column of the Plug-ins dialog box and its
    ''' supporting thread.  The thread name is set by adding "_ISync" to the end
    ''' of the g_Name value.  This thread is where you would do some long-term asynchronous
    ''' task such as watching a monitored folder or communicating with a device.
    ''' </summary>
    Public Sub Initialize(Host As LabTech.Interfaces.IControlCenter) Implements LabTech.Interfaces.ISync2.Initialize

        myICC = Host
        ' The thread is created here but not started. An unstarted thread reports IsAlive as
        ' False, so the first Syncronize replaces it, and a Decommision that comes before any
        ' cycle returns at once.
        trd_LT = New Thread(AddressOf runCycle)
    End Sub

    ''' <summary>
    ''' Called when the host unloads the plug-in. It blocks until a running cycle ends, which can
    ''' take as long as the slowest API call in that cycle.
    ''' </summary>
    Public Sub Decommision() Implements LabTech.Interfaces.ISync2.Decommission
        ' A running cycle still uses the host, so it is let finish before the host is cleared.
        If trd_LT.IsAlive Then trd_LT.Join()
        myICC = Nothing
    End Sub

    ''' <summary>
    ''' This property is accessed in several different ways.  The LabTech service gets
    ''' the name as it loads all of the plug-ins and threads.  The thread name is used
    ''' to "subscribe" to the processing of that thread when "Syncronize" is called and when
    ''' the subscribing methods have returned Syncronized = true.
    ''' </summary>
    Public ReadOnly Property Name() As String Implements LabTech.Interfaces.ISync2.Name
        Get
            ' The service subscribes to the thread by this name, so it reads
            ' "Velraren_Command_Manager_ISync".
            Return g_Name & "_ISync"
        End Get
    End Property

    ''' <summary>
    ''' Specific to the ISync interface, Syncronize is called every two seconds or Every 6 sec depending on check interval of Maintenance.
    ''' The ISync2 interface establishes priorities of which thread
    ''' to process based on a time-rotation basis.  When in development, call
    ''' the plug-in's thread to process here.  Plug-in thread processing is
    ''' subscribed here by checking that the thread has either never been run
    ''' or that it is not still running from the previous processing cycle.
    ''' </summary>
    Public Sub Syncronize() Implements LabTech.Interfaces.ISync2.Syncronize

        ' If creating or starting the thread throws, the message is logged through the host and
        ' the next Syncronize call tries again.
        Try
            ' A cycle still running from an earlier call is let finish, and no new one starts, so
            ' at most one runCycle thread exists at a time.
            If Not trd_LT.IsAlive Then
                trd_LT = New Thread(AddressOf runCycle)
                ' A background thread does not keep the process alive when the host shuts down.
                trd_LT.IsBackground = True
                trd_LT.Start()
            End If
        Catch ex As Exception
            myICC.LogMessage(String.Format("Velraren Command_Manager thread crashed - {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Body of the worker thread. All steps run one after another on this thread, so the DEBUG and
    ''' CMDSPEED values read at the top hold for the whole cycle.
    ''' </summary>
    Private Sub runCycle()

        Try

            ' Each query counts the rows whose Name matches and whose Value is exactly '1'. A
            ' missing property or any other value gives 0, and CInt turns the returned text into
            ' that count.
            DEBUG = CInt(myICC.GetSQL("SELECT Count(Value) as DEBUG FROM plugin_velraren_properties WHERE `Name` = 'DEBUG' and `Value` = '1';"))
            CMDSPEED = CInt(myICC.GetSQL("SELECT Count(Value) AS CMDSPEED FROM plugin_velraren_properties WHERE `Name` = 'CMDSPEED' and `Value` = '1';"))

            ' The minute is read once, so both window tests below see the same value.
            Dim minutecheck As Integer = Date.Now.Minute

            If CMDSPEED = 0 Then ' Set in Properties table by user:  True = 6 Minutes | False = 1 hour
                ' This gates on the clock minute, 30 through 36 inclusive. Only the first
                ' Syncronize call that lands in that window runs the full step list; commandCount
                ' keeps the later ones out until the window has passed.
                If (minutecheck > 29 AndAlso minutecheck < 37) AndAlso commandCount = 0 Then
                    ' The flag is set before the steps run, so the window counts as used even if a
                    ' step fails. Each step catches its own errors in any case.
                    commandCount = 1
                    If DEBUG = 1 Then myICC.LogMessage("Velraren Command_Manager running once per hour. ")
                    ' CheckForNewAgents runs first, so agents it registers are already in
                    ' plugin_velraren_agents when the later steps query that table. GetInstallers
                    ' runs before CheckForInstalls, which only picks agents whose company row has
                    ' a WinInstallerURL.
                    CheckForNewAgents()
                    GetInstallers()
                    CheckForInstalls()
                    GetCompanyDevices()
                    GetCompanies()
                    GetVirusCounts()
                    GetChestCounts()
                ElseIf minutecheck < 30 OrElse minutecheck > 36 Then
                    commandCount = 0
                End If
            Else
                ' This branch has no clock gate and does not check commandCount, so every cycle
                ' that reaches it runs the full step list and leaves commandCount as it is.
                If DEBUG = 1 Then myICC.LogMessage("Velraren Command_Manager running once per 6 minutes. ")
                CheckForNewAgents()
                GetInstallers()
                CheckForInstalls()
                GetCompanyDevices()
                GetCompanies()
                GetVirusCounts()
                GetChestCounts()
            End If
        Catch ex As Exception
            ' Mostly reached when reading or converting the two flags fails, because each step
            ' handles its own exceptions.
            myICC.LogMessage("Velraren Command_Manager failed. " + ex.Message)
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Queues a one-time run of the maintenance script, with the install parameter, for each
    ''' registered agent that has no InstallDate, belongs to a company that has a WinInstallerURL,
    ''' and has contacted the host within the last five minutes.
    ''' </summary>
    Private Sub CheckForInstalls()

        Try

            '--- get maintenance script id
            Dim scriptID As Integer = Integer.Parse(myICC.GetSQL("SELECT ScriptId FROM lt_scripts WHERE ScriptName = 'Velraren Business Maintenance'"))

            ' The WHERE tests on b and c drop any rows that the LEFT JOINs pad with nulls. Only
            ' agents that have both a matching computer and a matching client row come back.
            Dim CommandString As String = String.Format("SELECT a.ComputerID FROM plugin_velraren_agents a Left JOIN computers c ON a.ComputerID = c.ComputerID " & _
                                                        "LEFT JOIN plugin_velraren_clients b ON b.Company_ID = a.CompanyID WHERE b.WinInstallerURL IS NOT NULL and a.InstallDate IS NULL and c.LastContact > DATE_ADD(NOW(),INTERVAL -5 MINUTE);")

            Dim ds As DataSet = myICC.GetDataSet(CommandString)

            If ds.Tables(0).Rows.Count > 0 Then
                myICC.LogMessage("Velraren AV Installer Started. ")

                ' Each computer gets its own insert. If SetSQL throws partway through, the catch
                ' is reached and the remaining computers wait for the next cycle.
                For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
                    Dim ComputerID = Integer.Parse(CStr(ds.Tables(0).Rows(i).Item("ComputerID")))
                    Dim RunAsUser = False
                    ' With RunAsUser False the priority is 8. For example, ComputerID 42 and
                    ' scriptID 7 give Values(42,7,NOW(),0,false,8,'CMD=INSTALL|',1,CURDATE()), a
                    ' single run due now with no repeat. This method never sets InstallDate, so a
                    ' computer that still matches on the next cycle gets queued again.
                    Dim sqlCmd As String = String.Format("Insert Into scheduledscripts (`ComputerID`,`ScriptID`,`NextRun`,`Interval`,`Repeat`,`Priority`,`Parameters`,`ScheduleType`,`EffectiveStartDate`) Values({0},{1},NOW(),0,false,{2},'CMD=INSTALL|',{3},{4})", ComputerID, scriptID, If(RunAsUser, "10", "8"), "1", "CURDATE()")
                    myICC.SetSQL(sqlCmd)
                    If DEBUG = 1 Then myICC.LogMessage(String.Format("Velraren AV Installer sent to agent -> [{0}].", ComputerID))
                Next i
                myICC.LogMessage(String.Format("Velraren AV Installer scripted for [{0}] agents.", ds.Tables(0).Rows.Count))
            End If


        Catch ex As Exception
            If DEBUG = 1 Then myICC.LogMessage(String.Format("Velraren Installer Failed with {0} ", ex.Message))
        End Try

    End Sub

    ''' <summary>
    ''' Registers computers from clients flagged for auto install as rows in plugin_velraren_agents,
    ''' and removes rows whose computer no longer exists. It makes two independent passes,
    ''' workstations first and then servers. Each pass has its own Try, so a failure in the
    ''' workstation pass does not skip the server pass.
    ''' </summary>
    Private Sub CheckForNewAgents()

        Try
            '--- Set new Agents on Auto Install list
            Dim sql As String = "Select C.ComputerID, C.Name , C.CLientID, (SELECT Company_ID from plugin_velraren_clients WHERE ClientID = C.ClientID) As Company_ID " & _
                                    "FROM computers C WHERE C.ClientID IN (SELECT ClientID FROM plugin_velraren_clients WHERE `AutoInstallWorkstation` = '1') and " & _
                                    "(C.OS LIKE '%Windows%' or C.OS LIKE '%Darwin%') and C.OS NOT LIKE '%Server%' and C.ComputerID NOT IN (SELECT ComputerID FROM plugin_velraren_agents);"

            Dim ds As DataSet = myICC.GetDataSet(sql)

            If ds.Tables(0).Rows.Count > 0 Then


                ' All rows go into one multi-row statement that is sent with a single SetSQL call.
                ' INSERT IGNORE skips any row that would collide with a unique key instead of
                ' failing the whole batch.
                Dim sqlCmd As String = "INSERT IGNORE INTO plugin_velraren_agents (ComputerID,Name,CompanyID,ClientID) VALUES "
                myICC.LogMessage("Velraren Maintenace New Agent Check Started. ")
                For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
                    ' Concatenating with "" turns a null column into an empty string, so SqlEscape
                    ' and String.Format always receive a string.
                    Dim ComputerID As String = ds.Tables(0).Rows(i).Item("ComputerID") & ""
                    Dim Name As String = ds.Tables(0).Rows(i).Item("Name") & ""
                    Dim CompanyID As String = ds.Tables(0).Rows(i).Item("Company_ID") & ""
                    Dim ClientID As String = ds.Tables(0).Rows(i).Item("ClientID") & ""
                    ' Only the first tuple leaves out the leading comma. Two rows give VALUES
                    ' ('12','PC1','5','3'),('13','PC2','5','3').
                    If i = 0 Then
                        sqlCmd = sqlCmd & String.Format("('{0}','{1}','{2}','{3}')", SqlEscape(ComputerID), SqlEscape(Name), SqlEscape(CompanyID), SqlEscape(ClientID))
                    Else
                        sqlCmd = sqlCmd & String.Format(",('{0}','{1}','{2}','{3}')", SqlEscape(ComputerID), SqlEscape(Name), SqlEscape(CompanyID), SqlEscape(ClientID))
                    End If

                    If DEBUG = 1 Then myICC.LogMessage(String.Format("Velraren added new workstation agent agent -> [{0} - {1}].", ComputerID, Name))
                Next i
                myICC.SetSQL(sqlCmd)
                myICC.LogMessage(String.Format("Velraren AV Installer scripted for [{0}] agents.", ds.Tables(0).Rows.Count))

            End If
            '--- Delete agents not in labtech database
            Dim deleteOrphans As String = "DELETE FROM plugin_velraren_agents WHERE ComputerID NOT IN (SELECT ComputerID from computers);"
            ' This runs on every call, even when no new computers were found, and removes agent
            ' rows whose ComputerID is no longer in computers.
            myICC.SetSQL(deleteOrphans)

        Catch ex As Exception
            If DEBUG = 1 Then myICC.LogMessage(String.Format("Velraren Installer Failed with {0} ", ex.Message))
        End Try
        Try
            '--- Set new Agents on Auto Install list
            Dim sql As String = "Select C.ComputerID, C.Name , C.CLientID, (SELECT Company_ID from plugin_velraren_clients WHERE ClientID = C.ClientID) As Company_ID " & _
                                    "FROM computers C WHERE C.ClientID IN (SELECT ClientID FROM plugin_velraren_clients WHERE `AutoInstallServers` = '1') and " & _
                                    "C.OS LIKE '%Windows%Server%'  and C.ComputerID NOT IN (SELECT ComputerID FROM plugin_velraren_agents);"

            Dim ds As DataSet = myICC.GetDataSet(sql)

            If ds.Tables(0).Rows.Count > 0 Then


                Dim sqlCmd As String = "INSERT IGNORE INTO plugin_velraren_agents (ComputerID,Name,CompanyID,ClientID) VALUES "
                myICC.LogMessage("Velraren Maintenace New Agent Check Started. ")
                For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
                    Dim ComputerID As String = ds.Tables(0).Rows(i).Item("ComputerID") & ""
                    Dim Name As String = ds.Tables(0).Rows(i).Item("Name") & ""
                    Dim CompanyID As String = ds.Tables(0).Rows(i).Item("Company_ID") & ""
                    Dim ClientID As String = ds.Tables(0).Rows(i).Item("ClientID") & ""
                    If i = 0 Then
                        sqlCmd = sqlCmd & String.Format("('{0}','{1}','{2}','{3}')", SqlEscape(ComputerID), SqlEscape(Name), SqlEscape(CompanyID), SqlEscape(ClientID))
                    Else
                        sqlCmd = sqlCmd & String.Format(",('{0}','{1}','{2}','{3}')", SqlEscape(ComputerID), SqlEscape(Name), SqlEscape(CompanyID), SqlEscape(ClientID))
                    End If

                    If DEBUG = 1 Then myICC.LogMessage(String.Format("Velraren added new server agent agent -> [{0} - {1}].", ComputerID, Name))
                Next i
                myICC.SetSQL(sqlCmd)
                myICC.LogMessage(String.Format("Velraren AV Installer scripted for [{0}] agents.", ds.Tables(0).Rows.Count))

            End If
            '--- Delete agents not in labtech database
            Dim deleteOrphans As String = "DELETE FROM plugin_velraren_agents WHERE ComputerID NOT IN (SELECT ComputerID from computers);"
            myICC.SetSQL(deleteOrphans)

        Catch ex As Exception
            If DEBUG = 1 Then myICC.LogMessage(String.Format("Velraren Installer Failed with {0} ", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Requests Windows, Windows server and Mac installers for a single company that has no
    ''' WinInstallerURL yet, using one access token.
    ''' </summary>
    Private Sub GetInstallers()

        Try
            ' If GetSQL returns Nothing for a missing property, & "" makes it an empty string,
            ' which the checks below treat as missing. Only ClientID and AuthorizationServer are
            ' checked. The other three values are passed on as read, even when they are empty.
            Dim Access_Type As String = myICC.GetSQL("SELECT `Value` FROM plugin_velraren_properties WHERE `Name` = 'Grant_Type'") & ""
            Dim Scope As String = myICC.GetSQL("SELECT `Value` FROM plugin_velraren_properties WHERE `Name` = 'Scope'") & ""
            Dim Client_Id As String = myICC.GetSQL("SELECT `Value` FROM plugin_velraren_properties WHERE `Name` = 'ClientID'") & ""
            Dim Secret_Key As String = myICC.GetSQL("SELECT `Value` FROM plugin_velraren_properties WHERE `Name` = 'ClientSecret'") & ""
            Dim Auth_Server As String = myICC.GetSQL("SELECT `Value` FROM plugin_velraren_properties WHERE `Name` = 'AuthorizationServer'") & ""

            ' The query allows three rows, but only row 0 is read below, so one company is handled
            ' per cycle.
            Dim SQL As String = "SELECT Company_ID, Company_Name FROM plugin_velraren_clients Where WinInstallerURL IS NULL LIMIT 3;"

            ' Missing settings are logged whether or not DEBUG is on, and the method returns
            ' before any query or API call is made.
            If Client_Id = "" Then
                myICC.LogMessage("Failed - Missing Client_ID property")
                Exit Sub
            End If
            If Auth_Server = "" Then
                myICC.LogMessage("Failed - Missing AuthorizationServer property")
                Exit Sub
            End If

            Dim ds As DataSet = myICC.GetDataSet(SQL)

            If ds.Tables(0).Rows.Count > 0 Then
                Dim CompanyID As String = ds.Tables(0).Rows(0).Item("Company_ID") & ""
                Dim CompanyName As String = ds.Tables(0).Rows(0).Item("Company_Name") & ""
                myICC.LogMessage(String.Format("Velraren Maintenance getting Installers for [ {0} ]", CompanyName))
                ' This one token serves all three installer requests for the company.
                Dim AccessToken As String = myAPI.PostNewAccessToken(Client_Id, Secret_Key, Auth_Server, Access_Type, Scope)
                Dim WinInstallerReply As String = myAPI.PostAVInstaller(myICC, CompanyID, "WIN", AccessToken)
                Dim WinSvrInstallerReply As String = myAPI.PostAVInstaller(myICC, CompanyID, "WIN_SERVER", AccessToken)
                Dim MACInstallerReply As String = myAPI.PostAVInstaller(myICC, CompanyID, "MAC", AccessToken)
                ' A reply counts as a success if it contains "Success" anywhere. Each failure is
                ' logged separately, and one platform failing does not stop the requests for the
                ' others.
                If Not WinInstallerReply.Contains("Success") Then
                    myICC.LogMessage(String.Format("Velraren GetWINInstaller Failed with {0} ", WinInstallerReply))
                End If
                If Not WinSvrInstallerReply.Contains("Success") Then
                    myICC.LogMessage(String.Format("Velraren GetWINSvrInstaller Failed with {0} ", WinSvrInstallerReply))
                End If
                If Not MACInstallerReply.Contains("Success") Then
                    myICC.LogMessage(String.Format("Velraren GetMACInstaller Failed with {0} ", MACInstallerReply))
                End If
            End If

        Catch ex As Exception
            ' Exceptions are logged only when DEBUG is 1, including a token request that throws.
            ' Otherwise the step fails silently and the cycle moves on to the next step.
            If DEBUG = 1 Then myICC.LogMessage(String.Format("Velraren Get Installers Failed with {0} ", ex.Message))

        End Try

    End Sub

    ''' <summary>
    ''' Refreshes device status for the three companies with the oldest LastUpdate, requesting a
    ''' fresh access token for each company.
    ''' </summary>
    Private Sub GetCompanyDevices()

        Try

            Dim Access_Type As String = myICC.GetSQL("SELECT `Value` FROM plugin_velraren_properties WHERE `Name` = 'Grant_Type'") & ""
            Dim Scope As String = myICC.GetSQL("SELECT `Value` FROM plugin_velraren_properties WHERE `Name` = 'Scope'") & ""
            Dim Client_Id As String = myICC.GetSQL("SELECT `Value` FROM plugin_velraren_properties WHERE `Name` = 'ClientID'") & ""
            Dim Secret_Key As String = myICC.GetSQL("SELECT `Value` FROM plugin_velraren_properties WHERE `Name` = 'ClientSecret'") & ""
            Dim Auth_Server As String = myICC.GetSQL("SELECT `Value` FROM plugin_velraren_properties WHERE `Name` = 'AuthorizationServer'") & ""

            ' MySQL sorts null LastUpdate values first in ascending order, so companies that were
            ' never updated come first. This method does not write LastUpdate, so the three
            ' companies picked only change when that column is advanced.
            Dim SQL As String = "SELECT ClientID, Company_ID, Company_Name FROM plugin_velraren_clients ORDER BY LastUpdate ASC LIMIT 3;"

            If Client_Id = "" Then
                myICC.LogMessage("Failed - Missing Client_ID property")
                Exit Sub
            End If
            If Auth_Server = "" Then
                myICC.LogMessage("Failed - Missing AuthorizationServer property")
                Exit Sub
            End If

            Dim ds As DataSet = myICC.GetDataSet(SQL)

            If ds.Tables(0).Rows.Count > 0 Then
                For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
                    Dim CompanyID As String = ds.Tables(0).Rows(i).Item("Company_ID") & ""
                    Dim ClientID As String = ds.Tables(0).Rows(i).Item("ClientID") & ""
                    Dim CompanyName As String = ds.Tables(0).Rows(i).Item("Company_Name") & ""
                    myICC.LogMessage(String.Format("Velraren Maintenance getting Device data for [ {0} ]", CompanyName))
                    ' The token is requested inside the loop, so three companies mean three token
                    ' requests in a single cycle.
                    Dim AccessToken As String = myAPI.PostNewAccessToken(Client_Id, Secret_Key, Auth_Server, Access_Type, Scope)
                    Dim DevicesReply As String = myAPI.PostDeviceStatus(myICC, ClientID, CompanyID, AccessToken)
                    ' A failed reply is logged and the loop goes on to the next company. An
                    ' exception ends the loop through the catch.
                    If Not DevicesReply.Contains("Success") Then
                        myICC.LogMessage(String.Format("Velraren GetWINDevices Failed with {0} ", DevicesReply))
                    End If
                Next i
            End If

        Catch ex As Exception
            If DEBUG = 1 Then myICC.LogMessage(String.Format("Velraren Get Company Devices Failed with {0} ", ex.Message))

        End Try

    End Sub

    ''' <summary>
    ''' Fetches the company overview with one token and one API call. It reads no rows from the
    ''' database before making the call.
    ''' </summary>
    Private Sub GetCompanies()

        Try

            Dim Access_Type As String = myICC.GetSQL("SELECT `Value` FROM plugin_velraren_properties WHERE `Name` = 'Grant_Type'") & ""
            Dim Scope As String = myICC.GetSQL("SELECT `Value` FROM plugin_velraren_properties WHERE `Name` = 'Scope'") & ""
            Dim Client_Id As String = myICC.GetSQL("SELECT `Value` FROM plugin_velraren_properties WHERE `Name` = 'ClientID'") & ""
            Dim Secret_Key As String = myICC.GetSQL("SELECT `Value` FROM plugin_velraren_properties WHERE `Name` = 'ClientSecret'") & ""
            Dim Auth_Server As String = myICC.GetSQL("SELECT `Value` FROM plugin_velraren_properties WHERE `Name` = 'AuthorizationServer'") & ""

            If Client_Id = "" Then
                myICC.LogMessage("Failed - Missing Client_ID property")
                Exit Sub
            End If
            If Auth_Server = "" Then
                myICC.LogMessage("Failed - Missing AuthorizationServer property")
                Exit Sub
            End If

            myICC.LogMessage("Velraren Maintenance getting Company data")
            Dim AccessToken As String = myAPI.PostNewAccessToken(Client_Id, Secret_Key, Auth_Server, Access_Type, Scope)
            Dim CompanyReply As String = myAPI.GetCompanyOverview(myICC, AccessToken)
            If Not CompanyReply.Contains("Success") Then
                myICC.LogMessage(String.Format("Velraren Get Company Failed with {0} ", CompanyReply))
            End If

        Catch ex As Exception
            If DEBUG = 1 Then myICC.LogMessage(String.Format("Velraren Get Company Failed with {0} ", ex.Message))

        End Try

    End Sub

    ''' <summary>
    ''' Posts one virus-count request for each registered device that has a DeviceID, reusing a
    ''' single token for the whole loop.
    ''' </summary>
    Private Sub GetVirusCounts()

        Try

            Dim Access_Type As String = myICC.GetSQL("SELECT `Value` FROM plugin_velraren_properties WHERE `Name` = 'Grant_Type'") & ""
            Dim Scope As String = myICC.GetSQL("SELECT `Value` FROM plugin_velraren_properties WHERE `Name` = 'Scope'") & ""
            Dim Client_Id As String = myICC.GetSQL("SELECT `Value` FROM plugin_velraren_properties WHERE `Name` = 'ClientID'") & ""
            Dim Secret_Key As String = myICC.GetSQL("SELECT `Value` FROM plugin_velraren_properties WHERE `Name` = 'ClientSecret'") & ""
            Dim Auth_Server As String = myICC.GetSQL("SELECT `Value` FROM plugin_velraren_properties WHERE `Name` = 'AuthorizationServer'") & ""

            If Client_Id = "" Then
                myICC.LogMessage("Failed - Missing Client_ID property")
                Exit Sub
            End If
            If Auth_Server = "" Then
                myICC.LogMessage("Failed - Missing AuthorizationServer property")
                Exit Sub
            End If

            myICC.LogMessage("Velraren Maintenance getting Virus Counts")
            ' The token is obtained once, before the query, and shared by every device.
            ' GetCompanyDevices, by contrast, gets one token per company.
            Dim AccessToken As String = myAPI.PostNewAccessToken(Client_Id, Secret_Key, Auth_Server, Access_Type, Scope)

            ' The DeviceID NOT NULL filter means the LEFT JOIN keeps only companies that have at
            ' least one agent with a DeviceID, and returns one row for each such device. Agents
            ' without a DeviceID are left out.
            Dim SQL As String = "SELECT C.ClientID,c.Company_ID, c.Company_Name, a.DeviceID, health FROM plugin_velraren_clients c LEFT JOIN plugin_velraren_agents a ON a.CompanyID = c.Company_ID WHERE a.DeviceID is NOT NULL;"
            Dim ds As DataSet = myICC.GetDataSet(SQL)

            If ds.Tables(0).Rows.Count > 0 Then
                For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
                    Dim CompanyID As String = ds.Tables(0).Rows(i).Item("Company_ID") & ""
                    Dim ClientID As String = ds.Tables(0).Rows(i).Item("ClientID") & ""
                    Dim DeviceID As String = ds.Tables(0).Rows(i).Item("DeviceID") & ""
                    ' One request is made per device per cycle, so ten devices mean ten calls. An
                    ' exception from any call skips the devices after it until the next cycle.
                    Dim VirusCountReply As String = myAPI.PostDeviceThreats(myICC, ClientID, CompanyID, DeviceID, AccessToken)
                    If Not VirusCountReply.Contains("Success") Then
                        myICC.LogMessage(String.Format("Velraren Get Virus Counts Failed with {0} ", VirusCountReply))
                    End If
                Next i
            End If

        Catch ex As Exception
            If DEBUG = 1 Then myICC.LogMessage(String.Format("Velraren Get Virus Counts Failed with {0} ", ex.Message))

        End Try

    End Sub

    ''' <summary>
    ''' Works like GetVirusCounts but calls PostDeviceChest for each device. It requests its own
    ''' token instead of sharing the one from the earlier step.
    ''' </summary>
    Private Sub GetChestCounts()

        Try

            Dim Access_Type As String = myICC.GetSQL("SELECT `Value` FROM plugin_velraren_properties WHERE `Name` = 'Grant_Type'") & ""
            Dim Scope As String = myICC.GetSQL("SELECT `Value` FROM plugin_velraren_properties WHERE `Name` = 'Scope'") & ""
            Dim Client_Id As String = myICC.GetSQL("SELECT `Value` FROM plugin_velraren_properties WHERE `Name` = 'ClientID'") & ""
            Dim Secret_Key As String = myICC.GetSQL("SELECT `Value` FROM plugin_velraren_properties WHERE `Name` = 'ClientSecret'") & ""
            Dim Auth_Server As String = myICC.GetSQL("SELECT `Value` FROM plugin_velraren_properties WHERE `Name` = 'AuthorizationServer'") & ""

            If Client_Id = "" Then
                myICC.LogMessage("Failed - Missing Client_ID property")
                Exit Sub
            End If
            If Auth_Server = "" Then
                myICC.LogMessage("Failed - Missing AuthorizationServer property")
                Exit Sub
            End If

            myICC.LogMessage("Velraren Maintenance getting Chest Counts")
            Dim AccessToken As String = myAPI.PostNewAccessToken(Client_Id, Secret_Key, Auth_Server, Access_Type, Scope)

            ' This is the same query as in GetVirusCounts, so both steps cover the same devices on
            ' each cycle.
            Dim SQL As String = "SELECT C.ClientID,c.Company_ID, c.Company_Name, a.DeviceID, health FROM plugin_velraren_clients c LEFT JOIN plugin_velraren_agents a ON a.CompanyID = c.Company_ID WHERE a.DeviceID is NOT NULL;"
            Dim ds As DataSet = myICC.GetDataSet(SQL)

            If ds.Tables(0).Rows.Count > 0 Then
                For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
                    Dim CompanyID As String = ds.Tables(0).Rows(i).Item("Company_ID") & ""
                    Dim ClientID As String = ds.Tables(0).Rows(i).Item("ClientID") & ""
                    Dim DeviceID As String = ds.Tables(0).Rows(i).Item("DeviceID") & ""
                    Dim ChestCountReply As String = myAPI.PostDeviceChest(myICC, ClientID, CompanyID, DeviceID, AccessToken)
                    If Not ChestCountReply.Contains("Success") Then
                        myICC.LogMessage(String.Format("Velraren Get Chest Counts Failed with {0} ", ChestCountReply))
                    End If
                Next i
            End If

        Catch ex As Exception
            If DEBUG = 1 Then myICC.LogMessage(String.Format("Velraren Get Chest Counts Failed with {0} ", ex.Message))

        End Try

    End Sub

    ''' <summary>
    ''' Prepares a value for a single-quoted SQL literal by doubling each backslash and each single
    ''' quote, and returns "" for Nothing. For example, a'b\c becomes a''b\\c.
    ''' </summary>
    Private Shared Function SqlEscape(value As String) As String
        If value Is Nothing Then Return ""
        Return value.Replace("\", "\\").Replace("'", "''")
    End Function

End Class
