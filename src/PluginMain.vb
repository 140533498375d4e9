' Registers a LabTech plugin with the host. PluginMain reports fixed identity and version text and
' returns True for every compatibility, license, install and remove check. clsTabs supplies tab
' pages to the host's screens, and ServerScriptFunction_GetInstallerArgs exposes a script function
' that returns stored installer arguments. Both of these keep the IControlCenter passed to their
' Initialize and use it for every database query and log call, so Initialize must run before their
' other members. Among the tab hooks only ClientInit builds a page, and it attaches a
' ParentChanged handler that later turns the page's Tag icon into a tab image.
Imports LabTech.Interfaces

Public Class PluginMain
    Implements IPlugin

#Region "Interface Items"

    ''' <summary>
    ''' Filename and hMD5 only hold whatever the host assigns; nothing in this class reads them
    ''' back.
    ''' </summary>
    Private mMD5 As String
    Private mFilename As String

    ReadOnly Property Name() As String Implements IPlugin.Name
        Get
            Return PluginName
        End Get
    End Property

    ReadOnly Property About() As String Implements IPlugin.About
        Get
            ' Builds three lines joined with vbCrLf, taking the number from Version and the name
            ' from Author.
            Return "LabTech GalbeDex Plugin" & vbCrLf & _
                "       v" & Version.ToString & vbCrLf & _
                "Copyright 2013 " & Me.Author
        End Get
    End Property


    ReadOnly Property Author() As String Implements IPlugin.Author
        Get
            Return "Jane Doe - Example Software Inc."
        End Get
    End Property

    ReadOnly Property Version() As Integer Implements IPlugin.Version
        Get
            Return mVersion
        End Get
    End Property

    ''' <summary>
    ''' These host checks return True unconditionally, so compatibility, licensing, install and
    ''' removal never refuse.
    ''' </summary>
    Public Function IsCompatible(ByVal Objhost As IControlCenter) As Boolean Implements IPlugin.IsCompatible
        Return True
    End Function

    Public Function IsLicensed() As Boolean Implements IPlugin.IsLicensed
        Return True
    End Function

    Public Function IsLicensed(ByVal Objhost As IControlCenter) As Boolean Implements IPlugin.IsLicensed
        Return True
    End Function


    Public Function Remove(ByVal Objhost As IControlCenter) As Boolean Implements IPlugin.Remove
        Return True
    End Function


    Public Function Install(ByVal Objhost As IControlCenter) As Boolean Implements IPlugin.Install
        Return True
    End Function

    Property Filename() As String Implements IPlugin.Filename
        Get
            Return mFilename
        End Get
        Set(ByVal value As String)
            mFilename = value
        End Set
    End Property

    Property hMD5() As String Implements IPlugin.hMD5
        Get
            Return mMD5
        End Get
        Set(ByVal value As String)
            mMD5 = value
        End Set
    End Property
#End Region

End Class

#Region "GalbeDex Tabs"
Public Class clsTabs
    Implements ITabs

#Region "Variables"
    ''' <summary>
    ''' Set by Initialize and cleared by Decommision. ClientInit reads it before its Try, so a call
    ''' outside that window throws straight to the host.
    ''' </summary>
    Dim objHost As IControlCenter
#End Region

    Public Sub Initialize(ByVal Host As IControlCenter) Implements ITabs.Initialize
        objHost = Host
    End Sub

    Public Sub Decommision() Implements ITabs.Decommision
        objHost = Nothing
    End Sub

    ReadOnly Property Name() As String Implements ITabs.Name
        Get
            Return "GalbeDex Config v" & mVersion
        End Get
    End Property

    Public Function ConfigInit() As System.Windows.Forms.TabPage Implements ITabs.ConfigInit
        Try
            Dim eRoot As TabPage = Nothing
            Return eRoot
        Catch ex As Exception
            ' ex.TargetSite names the method that threw, so the log line records where the failure
            ' happened.
            objHost.LogMessage("PluginVelraren Antivirus v" & mVersion & " commited an error in " & ex.TargetSite.Name & " " & ex.Message)
            Return Nothing
        End Try
    End Function

    Public Sub ConfigClose() Implements ITabs.ConfigClose
    End Sub

#Region "Client Functions"
    Public Function ClientInit(ByVal ID As Integer) As System.Windows.Forms.TabPage Implements ITabs.ClientInit
        ' The count is converted to Integer implicitly. For ID 42 the query ends "Where ClientId =
        ' 42". Only exactly one matching row yields a tab; zero or duplicate rows both return
        ' Nothing.
        Dim TotalCount As Integer = objHost.GetSQL(String.Format("Select count(*) from plugin_velraren_clients Where ClientId = {0}", ID))
        If TotalCount = 1 Then
            Try
                Dim eRoot As New TabPage("Velraren Business")
                Dim tabConsole As ClientConsole = New ClientConsole(ID, objHost)
                eRoot.Controls.Add(tabConsole)
                tabConsole.Dock = DockStyle.Fill
                tabConsole.BringToFront()
                tabConsole.Text = "Velraren Business"
                ' The icon rides in Tag until the page gets a parent, because the TabControl whose
                ' ImageList holds tab icons isn't known before then; OnTabLoad picks it up.
                eRoot.Tag = My.Resources.icon
                AddHandler eRoot.ParentChanged, AddressOf OnTabLoad
                Return eRoot
            Catch ex As Exception
                objHost.LogMessage("PluginVelraren Antivirus v" & mVersion & " commited an error in " & ex.TargetSite.Name & " " & ex.Message)
                Return Nothing
            End Try
        Else
            Return Nothing
        End If
    End Function

    Public Sub ClientClose(ByVal ID As Integer) Implements ITabs.ClientClose
    End Sub
#End Region

#Region "Location/Site Functions"
    Public Function LocationInit(ByVal ID As Integer) As System.Windows.Forms.TabPage Implements ITabs.LocationInit
        Try
            Dim eRoot As TabPage = Nothing
            Return eRoot
        Catch ex As Exception
            objHost.LogMessage("PluginVelraren Antivirus v" & mVersion & " commited an error in " & ex.TargetSite.Name & " " & ex.Message)
            Return Nothing
        End Try
    End Function
    Public Sub LocationClose(ByVal ID As Integer) Implements ITabs.LocationClose
    End Sub
#End Region

#Region "Computer Functions"
    Public Function ComputerInit(ByVal ID As Integer) As System.Windows.Forms.TabPage Implements ITabs.ComputerInit
        Try
            Dim eRoot As TabPage = Nothing
            Return eRoot
        Catch ex As Exception
            objHost.LogMessage("PluginVelraren Antivirus v" & mVersion & " commited an error in " & ex.TargetSite.Name & " " & ex.Message)
            Return Nothing
        End Try
    End Function
    Public Sub ComputerClose(ByVal ID As Integer) Implements ITabs.ComputerClose
    End Sub
#End Region

#Region "Device Funtions"
    Public Function DeviceInit(ByVal ID As Integer) As System.Windows.Forms.TabPage Implements ITabs.DeviceInit
        Return Nothing
    End Function
    Public Sub DeviceClose(ByVal ID As Integer) Implements ITabs.DeviceClose
    End Sub
#End Region

#Region "Group Functions"
    Public Function GroupInit(ByVal ID As Integer) As System.Windows.Forms.TabPage Implements ITabs.GroupInit
        Return Nothing
    End Function
    Public Sub GroupClose(ByVal ID As Integer) Implements ITabs.GroupClose
    End Sub
#End Region

#Region "Ticket Functions"
    Public Function TicketInit(ByVal ID As Integer) As System.Windows.Forms.TabPage Implements ITabs.TicketInit
        Return Nothing
    End Function
    Public Sub TicketClose(ByVal ID As Integer) Implements ITabs.TicketClose
    End Sub
#End Region

#Region "Monitor Functions"

    Public Function SearchInit() As System.Windows.Forms.TabPage Implements ITabs.SearchInit
        Return Nothing
    End Function
    Public Sub SearchClose() Implements ITabs.SearchClose
    End Sub

    Public Function AlertsInit() As System.Windows.Forms.TabPage Implements ITabs.AlertsInit
        Return Nothing
    End Function
    Public Sub AlertsClose() Implements ITabs.AlertsClose
    End Sub

    Public Function MonitorsInit() As System.Windows.Forms.TabPage Implements ITabs.MonitorsInit
        Return Nothing
    End Function
    Public Sub MonitorsClose() Implements ITabs.MonitorsClose
    End Sub

#End Region

    ''' <summary>
    ''' Runs on every parent change of a client page. A page with no Tag is left alone. A Boolean
    ''' Tag takes its own branch, and an Image Tag is added as the tab's icon.
    ''' </summary>
    Private Sub OnTabLoad(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Dim page As TabPage = CType(sender, TabPage)
            If page.Tag Is Nothing Then Exit Sub

            ' A parent that isn't a TabControl makes CType throw, and a Nothing parent fails on
            ' ImageList. Both land in the empty Catch, and the tab simply shows no icon.
            Dim tab As TabControl = CType(page.Parent, TabControl)
            If TypeOf page.Tag Is Boolean Then
                If CType(page.Tag, Boolean) Then
                End If
            ElseIf TypeOf page.Tag Is Image OrElse TypeOf page.Tag Is Bitmap Then
                If tab.ImageList Is Nothing Then tab.ImageList = New ImageList()
                tab.ImageList.Images.Add(CType(page.Tag, Image))
                ' The image was just appended, so its index is the count minus one; with a freshly
                ' created ImageList that gives 0.
                page.ImageIndex = tab.ImageList.Images.Count - 1
            End If
        Catch ex As Exception
        End Try
    End Sub
End Class


#End Region


Public Class ServerScriptFunction_GetInstallerArgs
    Implements LabTech.Interfaces.IFunction

#Region "Variables"

    Protected myICC As IControlCenter

#End Region

    Public Sub Decommision() Implements LabTech.Interfaces.IFunction.Decommision
    End Sub

    Public Function Execute(ByVal parameter1 As String, ByVal parameter2 As String, ByVal parameter3 As String, ByVal parameter4 As String, ByRef userVariables As System.Collections.Hashtable, ByRef internalVariables As System.Collections.Hashtable) As String Implements LabTech.Interfaces.IFunction.Execute
        ' Parameters arrive in the order given by GetParameterNames: the first is the client, the
        ' second the computer, and the third and fourth are ignored.
        Dim mClientID As String = parameter1
        Dim mComputerID As String = parameter2
        Return getInstallerArgs(mClientID, mComputerID)
    End Function

    ReadOnly Property FunctionGUID() As String Implements LabTech.Interfaces.IFunction.FunctionGUID
        Get
            Return "bb2dfb58-cb9c-11ea-88b8-0efa58d4571c"
        End Get
    End Property

    ReadOnly Property FunctionName() As String Implements LabTech.Interfaces.IFunction.FunctionName
        Get
            Return "Velraren Business - Get Installer Arguments"
        End Get
    End Property

    Public Function GetParameterDescriptions() As String() Implements LabTech.Interfaces.IFunction.GetParameterDescriptions
        Return New String() {"ClientID", "ComputerID", "Not Used", "Not Used"}
    End Function

    Public Function GetParameterNames() As String() Implements LabTech.Interfaces.IFunction.GetParameterNames
        Return New String() {"ClientID", "ComputerID", "Not Used", "Not Used"}
    End Function

    Public Sub Initialize(ByVal host As LabTech.Interfaces.IControlCenter) Implements LabTech.Interfaces.IFunction.Initialize
        myICC = host
    End Sub

    ReadOnly Property Name() As String Implements LabTech.Interfaces.IFunction.Name
        Get
            Return "Velraren Business - Get Installer Arguments"
        End Get
    End Property

#Region "Functions"
    Private Function getInstallerArgs(ByVal mClientID As String, ByVal mComputerID As String)
        Try
            Dim InstallArgs As String = ""
            ' The computer's OS text picks the column. "Windows" without "Server" reads
            ' WinInstallerArguments, and "Windows" with "Server" reads WinSvrInstallerArguments.
            ' "Darwin" reads MacInstallerArguments. For example, "Microsoft Windows Server 2019"
            ' takes the second branch. Any other OS text matches no branch and leaves InstallArgs
            ' empty. A non-numeric ComputerID makes CInt throw, which the Catch turns into text.
            If ((myICC.GetComputer(CInt(mComputerID)).OS.Contains("Windows")) AndAlso (myICC.GetComputer(CInt(mComputerID)).OS.Contains("Server") = False)) Then
                ' Appending "" turns a Nothing or DBNull result into an empty string, so a missing
                ' value reaches the emptiness test below as "".
                InstallArgs = myICC.GetSQL(String.Format("Select WinInstallerArguments FROM plugin_velraren_clients WHERE `ClientID` = '{0}'", SqlEscape(mClientID))) & ""
            ElseIf ((myICC.GetComputer(CInt(mComputerID)).OS.Contains("Windows")) AndAlso (myICC.GetComputer(CInt(mComputerID)).OS.Contains("Server"))) Then
                InstallArgs = myICC.GetSQL(String.Format("Select WinSvrInstallerArguments FROM plugin_velraren_clients WHERE `ClientID` = '{0}'", SqlEscape(mClientID))) & ""
            ElseIf ((myICC.GetComputer(CInt(mComputerID)).OS.Contains("Darwin"))) Then
                InstallArgs = myICC.GetSQL(String.Format("Select MacInstallerArguments FROM plugin_velraren_clients WHERE `ClientID` = '{0}'", SqlEscape(mClientID))) & ""
            End If

            If InstallArgs = "" Then
                ' Only reached when InstallArgs is "", so the brackets always come out empty:
                ' "Failed - Missing  Arguments []".
                Return String.Format("Failed - Missing  Arguments [{0}]", InstallArgs)
            End If

            Return InstallArgs

        Catch ex As Exception
            ' Errors are returned as text, not thrown. Callers can only tell a failure from real
            ' arguments by the "Failed" or "Velraren Get Installer Arguments Failed" prefix.
            Return "Velraren Get Installer Arguments Failed with -> " & ex.Message
        End Try
    End Function

    ''' <summary>
    ''' Doubles each backslash and single quote so the value stays inside the single-quoted literal
    ''' it is placed in. For example, O'Neil becomes O''Neil and a\b becomes a\\b. Nothing yields
    ''' "", which then matches no client.
    ''' </summary>
    Private Shared Function SqlEscape(ByVal value As String) As String
        If value Is Nothing Then Return ""
        Return value.Replace("\", "\\").Replace("'", "''")
    End Function
#End Region

End Class
