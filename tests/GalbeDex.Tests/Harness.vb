' Test helpers: a host database made from stubs/labtech.sql, the host stand-in with the plug-in
' loaded, the API stand-in with its server rows pointed at it, and the driving of forms.
Imports System.IO
Imports System.Reflection
Imports ControlCenter
Imports MySqlConnector
Imports VelrarenApi

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class Harness
    Implements IDisposable

    Public Shared ReadOnly Folder As String = AppDomain.CurrentDomain.BaseDirectory
    Public Const Server As String = "Server=127.0.0.1;Port=3306;User ID=labtech;Password=labtech;ConvertZeroDateTime=True"
    Public Const Database As String = Server & ";Database=galbedex_test"
    Public Const ClientKey As String = "sample-client-id"
    Public Const ClientSecret As String = "sample-client-secret"

    Public ReadOnly Property Host As Host
    Public ReadOnly Property Api As ApiServer
    Public ReadOnly Property LogFile As String = Path.Combine(Folder, "test.log")

    ''' <summary>A new database, the plug-in loaded by the host for this user, and the API stand-in.</summary>
    Public Sub New(Optional ByVal userID As Integer = 1)
        Using conn As New MySqlConnection(Server)
            conn.Open()
            Using cmd As New MySqlCommand("DROP DATABASE IF EXISTS galbedex_test; CREATE DATABASE galbedex_test; USE galbedex_test; " & File.ReadAllText(Path.Combine(Folder, "labtech.sql")), conn)
                cmd.ExecuteNonQuery()
            End Using
        End Using
        File.WriteAllText(LogFile, "")
        Dim port As Integer
        Dim probe As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        probe.Start()
        port = CType(probe.LocalEndpoint, Net.IPEndPoint).Port
        probe.Stop()
        ' The stand-in writes its state back, so each test gets its own copy of the sample.
        Dim state As String = Path.Combine(Folder, "velraren-api.test.json")
        File.Copy(Path.Combine(Folder, "velraren-api.json"), state, True)
        Api = New ApiServer(state, port)
        Api.Start()
        Host = New Host(Database, userID, LogFile)
        Host.LoadPlugin(Path.Combine(Folder, "GalbeDex.dll"))
        For Each name As String In {"AuthorizationServer", "CompanyListServer", "WebPortalURL", "UpdateServer"}
            Exec("REPLACE INTO plugin_velraren_properties (Name, Value) VALUES (@p0, @p1)", name, Api.Address)
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
            f.Close()
            f.Dispose()
        Next
        Host.Unload()
        Api.Stop()
        Control.CheckForIllegalCrossThreadCalls = False
    End Sub

#Region "Database"
    Private Shared Function Command(ByVal conn As MySqlConnection, ByVal sql As String, ByVal values() As Object) As MySqlCommand
        Dim cmd As New MySqlCommand(sql, conn)
        For i As Integer = 0 To values.Length - 1
            cmd.Parameters.AddWithValue("@p" & i, values(i))
        Next
        Return cmd
    End Function

    Public Shared Sub Exec(ByVal sql As String, ByVal ParamArray values() As Object)
        Using conn As New MySqlConnection(Database)
            conn.Open()
            Command(conn, sql, values).ExecuteNonQuery()
        End Using
    End Sub

    Public Shared Function Scalar(ByVal sql As String, ByVal ParamArray values() As Object) As String
        Using conn As New MySqlConnection(Database)
            conn.Open()
            Return Convert.ToString(Command(conn, sql, values).ExecuteScalar())
        End Using
    End Function

    Public Shared Function Rows(ByVal sql As String, ByVal ParamArray values() As Object) As DataRowCollection
        Dim table As New DataTable
        Using conn As New MySqlConnection(Database)
            conn.Open()
            table.Load(Command(conn, sql, values).ExecuteReader())
        End Using
        Return table.Rows
    End Function

    Public Shared Sub SetProperty(ByVal name As String, ByVal value As String)
        Exec("REPLACE INTO plugin_velraren_properties (Name, Value) VALUES (@p0, @p1)", name, value)
    End Sub

    ''' <summary>The sample key and the account, as Save Settings stores them.</summary>
    Public Sub SaveKey()
        SetProperty("ClientID", ClientKey)
        SetProperty("ClientSecret", ClientSecret)
        SetProperty("MSPID", Api.State("msp").Value(Of String)("companyId"))
        SetProperty("DataCenterAddress", Api.Address)
    End Sub

    ''' <summary>Maps a client to a company of the API stand-in, as enabling it does.</summary>
    Public Function Enable(ByVal clientID As Integer, ByVal clientName As String) As String
        SaveKey()
        Dim calls As New GalbeDex.VelrarenAPIFunctions
        Dim token As String = calls.PostNewAccessToken(ClientKey, ClientSecret, Api.Address, "client_credentials", "cwa")
        Assert.Equal("Success", calls.PostNewCompany(Host, clientID.ToString(), clientName, token, 1, 1))
        Return Scalar("SELECT Company_ID FROM plugin_velraren_clients WHERE ClientID = @p0", clientID)
    End Function

    ''' <summary>An agent row for a computer, as a synchronisation leaves it.</summary>
    Public Shared Sub AddAgent(ByVal computerID As Integer, ByVal deviceID As String, ByVal status As String, ByVal health As String, ByVal program As String, ByVal vps As String)
        Exec("INSERT INTO plugin_velraren_agents (ComputerID, ClientID, Name, CompanyID, DeviceID, Status, Health, AV_Version_Program, AV_Version_VPS) " &
             "SELECT c.ComputerID, c.ClientID, c.Name, p.Company_ID, @p1, @p2, @p3, @p4, @p5 FROM computers c LEFT JOIN plugin_velraren_clients p ON p.ClientID = c.ClientID WHERE c.ComputerID = @p0",
             computerID, deviceID, status, health, program, vps)
    End Sub

    Public ReadOnly Property Log As String
        Get
            Return File.ReadAllText(LogFile)
        End Get
    End Property
#End Region

#Region "Forms"
    ''' <summary>Opens the plug-in's main window from its View menu item.</summary>
    Public Function OpenMainWindow() As Form
        Host.Menus.Single().CreateViewMenu()(0).PerformClick()
        Return OpenForm("VelrarenMainForm")
    End Function

    Public Shared Function Find(Of T As Control)(ByVal parent As Control, ByVal name As String) As T
        Return CType(parent.Controls.Find(name, True).Single(), T)
    End Function

    Public Shared Function OpenForm(ByVal typeName As String) As Form
        Return Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(f) f.GetType().Name = typeName AndAlso Not f.IsDisposed)
    End Function

    ''' <summary>Runs the message loop until the condition holds; False when the time runs out.</summary>
    Public Shared Function WaitFor(ByVal condition As Func(Of Boolean), Optional ByVal seconds As Integer = 20) As Boolean
        Dim until As Date = Date.Now.AddSeconds(seconds)
        While Date.Now < until
            Application.DoEvents()
            If condition() Then Return True
            Threading.Thread.Sleep(20)
        End While
        Return condition()
    End Function

    ''' <summary>Acts on a dialog of that type once it shows: the dialog is modal, so from a timer.</summary>
    Public Shared Sub WhenShown(ByVal typeName As String, ByVal action As Action(Of Form))
        Dim timer As New Timer With {.Interval = 50}
        AddHandler timer.Tick, Sub()
                                   Dim f As Form = OpenForm(typeName)
                                   If f Is Nothing OrElse Not f.Visible Then Return
                                   timer.Stop()
                                   action(f)
                               End Sub
        timer.Start()
    End Sub

    ''' <summary>Whether the action opens a dialog of that type; the dialog is closed again.</summary>
    Public Shared Function Opens(ByVal typeName As String, ByVal action As Action) As Boolean
        Dim shown As Boolean = False
        WhenShown(typeName, Sub(f)
                                shown = True
                                f.Close()
                            End Sub)
        action()
        Return shown
    End Function

    ''' <summary>Selects the rows and picks the item of the menu that a click on a cell attaches.</summary>
    Public Shared Sub ClickDeviceMenu(ByVal grid As DataGridView, ByVal item As String, ByVal ParamArray rows() As Integer)
        grid.CurrentCell = grid.Rows(rows(0)).Cells(2)
        grid.ClearSelection()
        For Each r As Integer In rows
            grid.Rows(r).Selected = True
        Next
        Dim cell As Rectangle = grid.GetCellDisplayRectangle(2, rows(0), False)
        Dim click As New MouseEventArgs(MouseButtons.Right, 1, cell.X + 2, cell.Y + 2, 0)
        GetType(Control).GetMethod("OnMouseClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(grid, {click})
        grid.ContextMenuStrip.Items(item).PerformClick()
    End Sub

    ''' <summary>The row of the grid whose cell in that column holds the text.</summary>
    Public Shared Function RowOf(ByVal grid As DataGridView, ByVal column As Integer, ByVal text As String) As Integer
        Return grid.Rows.Cast(Of DataGridViewRow)().First(Function(r) CStr(r.Cells(column).Value) = text).Index
    End Function
#End Region

End Class
