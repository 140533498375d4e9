' Stand-in for the host program: what the Control Center gives a plug-in (its database, log, user and
' screens), and the loading, synchronising and unloading of the plug-in's classes.
Imports System.IO
Imports System.Reflection
Imports MySqlConnector

Public Class Host
    Implements IControlCenter4

    Private ReadOnly mConnectionString As String
    Private ReadOnly mUserID As Integer
    Private ReadOnly mLogFile As String
    Private ReadOnly logLock As New Object
    Private syncTimer As Threading.Timer

    Public Property Plugin As IPlugin
    Public ReadOnly Property Permissions As New List(Of IPermissions)
    Public ReadOnly Property Menus As New List(Of IMenu)
    Public ReadOnly Property Tabs As New List(Of ITabs)
    Public ReadOnly Property Syncs As New List(Of ISync)
    Public ReadOnly Property Syncs2 As New List(Of ISync2)
    Public ReadOnly Property Functions As New List(Of IFunction)

    Public Sub New(ByVal connectionString As String, ByVal userID As Integer, ByVal logFile As String)
        mConnectionString = connectionString
        mUserID = userID
        mLogFile = logFile
    End Sub

#Region "Plug-in"
    ''' <summary>
    ''' Creates the plug-in's classes from its file, when its PluginMain is compatible and licensed,
    ''' and initializes them: the permissions class first, as it makes the plug-in's tables.
    ''' </summary>
    Public Function LoadPlugin(ByVal file As String) As Boolean
        Dim types As List(Of Type) = Assembly.LoadFrom(file).GetExportedTypes().Where(Function(t) t.IsClass AndAlso Not t.IsAbstract).ToList()
        Dim main As IPlugin = Create(Of IPlugin)(types).FirstOrDefault()
        If main Is Nothing OrElse Not (main.IsCompatible(Me) AndAlso main.IsLicensed() AndAlso main.IsLicensed(Me)) Then
            LogMessage("Plug-in " & Path.GetFileName(file) & " is not compatible or not licensed and was not loaded")
            Return False
        End If
        Plugin = main
        Plugin.Filename = file
        LogMessage(Plugin.About)
        Permissions.AddRange(Create(Of IPermissions)(types))
        Menus.AddRange(Create(Of IMenu)(types))
        Tabs.AddRange(Create(Of ITabs)(types))
        Syncs.AddRange(Create(Of ISync)(types))
        Syncs2.AddRange(Create(Of ISync2)(types))
        Functions.AddRange(Create(Of IFunction)(types))
        Permissions.ForEach(Sub(x) x.Initialize(Me))
        Menus.ForEach(Sub(x) x.Initialize(Me))
        Tabs.ForEach(Sub(x) x.Initialize(Me))
        Syncs.ForEach(Sub(x) x.Initialize(Me))
        Syncs2.ForEach(Sub(x) x.Initialize(Me))
        Functions.ForEach(Sub(x) x.Initialize(Me))
        LogPermissionSets()
        Return True
    End Function

    ''' <summary>
    ''' Asks each permissions class for the rights of the host's user, as the host does when a user signs
    ''' in, and logs them a line each; the stand-in's database account has them all, so nothing is granted.
    ''' </summary>
    Private Sub LogPermissionSets()
        Dim isSuperAdmin As Boolean = Query("SELECT m.ClassID FROM userclassmembers m JOIN userclasses c ON c.ClassID = m.ClassID WHERE m.UserID = @p0 AND c.Name = 'Super Admin'", mUserID).Tables(0).Rows.Count > 0
        For Each p As IPermissions In Permissions
            For Each entry As DictionaryEntry In p.GetPermissionSet(mUserID, isSuperAdmin, UserClasses)
                LogMessage("Permission of user " & mUserID & ": " & CStr(entry.Key) & " " & CStr(entry.Value))
            Next
        Next
    End Sub

    Private Shared Function Create(Of T)(ByVal types As List(Of Type)) As List(Of T)
        Return types.Where(Function(x) GetType(T).IsAssignableFrom(x)).Select(Function(x) CType(Activator.CreateInstance(x), T)).ToList()
    End Function

    Public Sub Unload()
        If syncTimer IsNot Nothing Then syncTimer.Dispose()
        Permissions.ForEach(Sub(x) x.Decommision())
        Menus.ForEach(Sub(x) x.Decommision())
        Tabs.ForEach(Sub(x) x.Decommision())
        Syncs.ForEach(Sub(x) x.Decommision())
        Syncs2.ForEach(Sub(x) x.Decommission())
        Functions.ForEach(Sub(x) x.Decommision())
    End Sub

    ''' <summary>Calls Syncronize on every ISync and ISync2 each time the given seconds pass.</summary>
    Public Sub StartSync(ByVal seconds As Integer)
        syncTimer = New Threading.Timer(Sub(state) Synchronize(), Nothing, seconds * 1000, seconds * 1000)
    End Sub

    Public Sub Synchronize()
        For Each s As ISync In Syncs
            Try
                s.Syncronize()
            Catch ex As Exception
                LogMessage(s.Name & " failed: " & ex.Message)
            End Try
        Next
        For Each s As ISync2 In Syncs2
            Try
                s.Syncronize()
            Catch ex As Exception
                LogMessage(s.Name & " failed: " & ex.Message)
            End Try
        Next
    End Sub

    ''' <summary>The host's script engine in short: runs the named function and gives its answer.</summary>
    Public Function RunFunction(ByVal functionName As String, ByVal p1 As String, ByVal p2 As String, ByVal p3 As String, ByVal p4 As String) As String
        Dim f As IFunction = Functions.FirstOrDefault(Function(x) x.FunctionName = functionName)
        If f Is Nothing Then Return "No function named " & functionName
        ' Each call gets two new, empty variable tables, so nothing a function writes to them is
        ' kept for a later call; in the real host's script engine those tables hold the script's
        ' variables.
        Return f.Execute(p1, p2, p3, p4, New Hashtable, New Hashtable)
    End Function
#End Region

#Region "Database"
    Private Function Query(ByVal sql As String, ByVal ParamArray values() As Object) As DataSet
        Dim ds As New DataSet
        Try
            Using conn As New MySqlConnection(mConnectionString)
                conn.Open()
                Using cmd As New MySqlCommand(sql, conn)
                    For i As Integer = 0 To values.Length - 1
                        cmd.Parameters.AddWithValue("@p" & i, values(i))
                    Next
                    Using adapter As New MySqlDataAdapter(cmd)
                        adapter.Fill(ds)
                    End Using
                End Using
            End Using
        Catch ex As MySqlException
            LogMessage("SQL error: " & ex.Message & " in: " & sql)
            Throw
        End Try
        If ds.Tables.Count = 0 Then ds.Tables.Add()
        Return ds
    End Function

    ''' <summary>The first column of the first row as text, "-9999" when there is no row, Nothing for NULL.</summary>
    Public Function GetSQL(ByVal sql As String) As String Implements IControlCenter.GetSQL
        Dim rows As DataRowCollection = Query(sql).Tables(0).Rows
        If rows.Count = 0 Then Return "-9999"
        If IsDBNull(rows(0)(0)) Then Return Nothing
        Return Convert.ToString(rows(0)(0))
    End Function

    Public Sub SetSQL(ByVal sql As String) Implements IControlCenter.SetSQL
        Try
            Using conn As New MySqlConnection(mConnectionString)
                conn.Open()
                Using cmd As New MySqlCommand(sql, conn)
                    cmd.ExecuteNonQuery()
                End Using
            End Using
        Catch ex As MySqlException
            LogMessage("SQL error: " & ex.Message & " in: " & sql)
            Throw
        End Try
    End Sub

    Public Function GetDataSet(ByVal sql As String) As DataSet Implements IControlCenter.GetDataSet
        Return Query(sql)
    End Function

    Public Function GetComputer(ByVal ID As Integer) As IComputer Implements IControlCenter.GetComputer
        Dim rows As DataRowCollection = Query("SELECT Name, OS FROM computers WHERE ComputerID = @p0", ID).Tables(0).Rows
        If rows.Count = 0 Then Return Nothing
        Return New Computer With {.Name = rows(0)("Name").ToString(), .OS = rows(0)("OS").ToString()}
    End Function

    Public Function GetClient(ByVal ID As Integer) As IClient Implements IControlCenter.GetClient
        Dim rows As DataRowCollection = Query("SELECT Name FROM clients WHERE ClientID = @p0", ID).Tables(0).Rows
        If rows.Count = 0 Then Return Nothing
        Return New Client With {.Name = rows(0)("Name").ToString()}
    End Function

    ''' <summary>The clients on which the user has a right on the whole client.</summary>
    Public Function GetClients() As DataTable
        Return Query("SELECT c.ClientID, c.Name FROM clients c JOIN usersec s ON s.ClientID = c.ClientID AND s.ComputerID = 0 WHERE s.UserID = @p0 ORDER BY c.Name", mUserID).Tables(0)
    End Function
#End Region

    Public Sub LogMessage(ByVal message As String) Implements IControlCenter.LogMessage
        Dim line As String = Date.Now.ToString("yyyy-MM-dd HH:mm:ss") & " " & message
        SyncLock logLock
            Console.WriteLine(line)
            If Not String.IsNullOrEmpty(mLogFile) Then File.AppendAllText(mLogFile, line & Environment.NewLine)
        End SyncLock
    End Sub

#Region "User"
    Public ReadOnly Property UserID As Integer Implements IControlCenter2.UserID
        Get
            Return mUserID
        End Get
    End Property

    Public ReadOnly Property UserClasses As String Implements IControlCenter2.UserClasses
        Get
            Dim ids = Query("SELECT ClassID FROM userclassmembers WHERE UserID = @p0 ORDER BY ClassID", mUserID).Tables(0).Rows.Cast(Of DataRow)().Select(Function(r) r(0).ToString())
            Return String.Join(",", ids)
        End Get
    End Property
#End Region

#Region "Screens"
    Public Sub OpenClientScreen(ByVal ID As Integer) Implements IControlCenter4.OpenClientScreen
        Dim client As IClient = GetClient(ID)
        ' The screen holds only the plug-in's tabs; the real host's client screen also shows its
        ' own tabs beside them.
        Dim screen As New ScreenForm("Client " & If(client Is Nothing, ID.ToString(), client.Name), Tabs.Select(Function(t) t.ClientInit(ID)))
        AddHandler screen.FormClosed, Sub() Tabs.ForEach(Sub(t) t.ClientClose(ID))
        screen.Show()
    End Sub

    Public Sub OpenComputerScreen(ByVal ID As Integer) Implements IControlCenter4.OpenComputerScreen
        Dim computer As Computer = GetComputer(ID)
        Dim title As String = If(computer Is Nothing, "Computer " & ID, computer.Name & " - " & computer.OS)
        Dim screen As New ScreenForm(title, Tabs.Select(Function(t) t.ComputerInit(ID)))
        AddHandler screen.FormClosed, Sub() Tabs.ForEach(Sub(t) t.ComputerClose(ID))
        screen.Show()
    End Sub
#End Region

End Class

Public Class Computer
    Implements IComputer
    Public Property Name As String
    Public Property OS As String Implements IComputer.OS
End Class

Public Class Client
    Implements IClient
    Public Property Name As String Implements IClient.Name
End Class
