' Jobs 1 to 5, 8 and 9: what the host calls in the plug-in.
Imports ControlCenter

Public Class HostTests

    ''' <summary>
    ''' The first line of About, cut at the carriage return, must also appear in the host log. Each
    ''' Single asserts the host registered exactly one object of that kind. Function names are
    ''' sorted before comparing, so registration order does not matter.
    ''' </summary>
    <Fact>
    Public Sub PluginLoadsItsClassesWhenLicensed()
        Using h As New Harness()
            Assert.Equal("GalbeDex", h.Host.Plugin.Name)
            Assert.Equal(1, h.Host.Plugin.Version)
            Assert.Contains("v1", h.Host.Plugin.About)
            Assert.Contains(h.Host.Plugin.About.Split(CChar(vbCr))(0), h.Log)
            Assert.Equal({"clsPermissions", "clsMenus", "clsTabs", "UpdatePlugin", "CommandService"},
                         New Object() {h.Host.Permissions.Single(), h.Host.Menus.Single(), h.Host.Tabs.Single(), h.Host.Syncs.Single(), h.Host.Syncs2.Single()}.Select(Function(x) x.GetType().Name))
            Assert.Equal({"Velraren Business - Get Installer Arguments", "Velraren Business - Get Installer URL"}, h.Host.Functions.Select(Function(f) f.FunctionName).OrderBy(Function(n) n))
        End Using
    End Sub

    <Fact>
    Public Sub DatabaseSetupMakesTablesDefaultsClassAndScriptOnce()
        Using h As New Harness()
            ' Seven plugin tables are created. The expected property count of 13 relies on the
            ' harness adding UpdateServer to the defaults.
            Assert.Equal(7, Harness.Rows("SHOW TABLES LIKE 'plugin_velraren%'").Count)
            ' The harness added UpdateServer beside the twelve defaults and pointed three of them at the stand-in.
            Assert.Equal("13", Harness.Scalar("SELECT count(*) FROM plugin_velraren_properties"))
            Assert.Equal("EDITION_3", Harness.Scalar("SELECT Value FROM plugin_velraren_properties WHERE Name = 'AVProduct'"))
            Assert.Equal("1", Harness.Scalar("SELECT count(*) FROM userclasses WHERE Name = 'VelrarenBusiness'"))
            Assert.Contains("1.0.0.2", Harness.Scalar("SELECT ScriptNotes FROM lt_scripts WHERE ScriptName = 'Velraren Business Maintenance'"))

            ' A second Initialize must keep existing data: the edited Scope value survives, the
            ' user class is not duplicated, and the script keeps its ScriptId.
            Harness.Exec("UPDATE plugin_velraren_properties SET Value = 'kept' WHERE Name = 'Scope'")
            Dim scriptID As String = Harness.Scalar("SELECT ScriptId FROM lt_scripts")
            h.Host.Permissions.Single().Initialize(h.Host)
            Assert.Equal("kept", Harness.Scalar("SELECT Value FROM plugin_velraren_properties WHERE Name = 'Scope'"))
            Assert.Equal("1", Harness.Scalar("SELECT count(*) FROM userclasses WHERE Name = 'VelrarenBusiness'"))
            Assert.Equal(scriptID, Harness.Scalar("SELECT ScriptId FROM lt_scripts"))

            ' Marking the stored script as an older version makes Initialize replace it.
            ' Afterwards there is still exactly one script, with the newer notes and a new
            ' ScriptId.
            Harness.Exec("UPDATE lt_scripts SET ScriptNotes = 'Version: 1.0.0.1'")
            h.Host.Permissions.Single().Initialize(h.Host)
            Assert.Equal("1", Harness.Scalar("SELECT count(*) FROM lt_scripts"))
            Assert.Contains("1.0.0.2", Harness.Scalar("SELECT ScriptNotes FROM lt_scripts"))
            Assert.NotEqual(scriptID, Harness.Scalar("SELECT ScriptId FROM lt_scripts"))
        End Using
    End Sub

    <Fact>
    Public Sub HostLogsThePermissionSetOfTheSevenTables()
        Using h As New Harness()
            For Each table As String In {"clients", "properties", "agents", "av_threats", "av_counts", "av_chest", "risk_checks"}
                ' The trailing newline makes the match exact, so a longer permission list on the
                ' same line would fail.
                Assert.Contains("Permission of user 1: plugin_velraren_" & table & " SELECT,INSERT,UPDATE,DELETE" & Environment.NewLine, h.Log)
            Next
        End Using
    End Sub

    ''' <summary>
    ''' The plug-in item is the only entry under the second top-level menu. A second click must not
    ''' open another main window. Decommision must dispose the window that is open.
    ''' </summary>
    <Fact>
    Public Sub ViewMenuOpensOneMainWindowAndDecommisionClosesIt()
        Using h As New Harness()
            Dim window As New MainWindow(h.Host)
            window.Show()
            Dim item As MenuItem = window.Menu.MenuItems(1).MenuItems.Cast(Of MenuItem)().Single()
            Assert.Equal("Velraren Anitvirus", item.Text)
            item.PerformClick()
            Dim main As Form = Harness.OpenForm("VelrarenMainForm")
            Assert.True(main.Visible)
            item.PerformClick()
            Assert.Equal(1, Application.OpenForms.Cast(Of Form)().Count(Function(f) f.GetType().Name = "VelrarenMainForm"))
            h.Host.Menus.Single().Decommision()
            Assert.True(main.IsDisposed)
        End Using
    End Sub

    ''' <summary>
    ''' Client 1 is enabled, so its screen gets one tab holding a ClientConsole, with its icon added
    ''' to the tab control's image list at index 0. Client 2 is not enabled and gets no tab.
    ''' </summary>
    <Fact>
    Public Sub ClientTabShowsForAnEnabledClientOnlyWithItsIconInTheTabControl()
        Using h As New Harness()
            h.Enable(1, "Harbor Dental")
            h.Host.OpenClientScreen(1)
            Dim tabs As TabControl = CType(Harness.OpenForm("ScreenForm"), ScreenForm).TabControl
            Dim page As TabPage = tabs.TabPages.Cast(Of TabPage)().Single()
            Assert.Equal("Velraren Business", page.Text)
            Assert.Equal("ClientConsole", page.Controls(0).GetType().Name)
            Assert.Equal(1, tabs.ImageList.Images.Count)
            Assert.Equal(0, page.ImageIndex)
            h.Host.OpenClientScreen(2)
            Assert.Empty(CType(Harness.OpenForm("ScreenForm"), ScreenForm).TabControl.TabPages)
        End Using
    End Sub

    ''' <summary>The function's answers for a Windows 10, Windows Server, Mac and Linux computer and a name.</summary>
    Private Shared Function AnswersByComputer(ByVal h As Harness, ByVal functionName As String) As String()
        ' Each operating system gets a distinct URL and argument string, so each answer shows
        ' which column the function picked. Computers are passed by ID 1 to 4, then once by name.
        Harness.Exec("INSERT INTO plugin_velraren_clients (ClientID, Company_ID, WinInstallerURL, WinInstallerArguments, WinSvrInstallerURL, WinSvrInstallerArguments, MacInstallerURL, MacInstallerArguments) " &
                     "VALUES (1, 'c1', 'http://w', '/w', 'http://s', '/s', 'http://m', '/m')")
        Return {"1", "2", "3", "4", "HD-WS01"}.Select(Function(computer) h.Host.RunFunction(functionName, "1", computer, "", "")).ToArray()
    End Function

    <Fact>
    Public Sub InstallerUrlFunctionAnswersByTheComputersOS()
        Using h As New Harness()
            Dim answers As String() = AnswersByComputer(h, "Velraren Business - Get Installer URL")
            ' Computer 1 (Windows 10) gets the Windows value, 2 (Windows Server) the server value,
            ' and 3 (Mac) the Mac value. Computer 4 (Linux) gets a failure text with empty
            ' brackets. Passing a name instead of an ID yields the exception message form.
            Assert.Equal({"http://w", "http://s", "http://m", "Failed - Missing Installer URL [] "}, answers.Take(4))
            Assert.StartsWith("Velraren Get Installer URL Failed with -> ", answers(4))
        End Using
    End Sub

    <Fact>
    Public Sub InstallerArgumentsFunctionAnswersByTheComputersOS()
        Using h As New Harness()
            Dim answers As String() = AnswersByComputer(h, "Velraren Business - Get Installer Arguments")
            ' The double space in the failure text is part of the function's answer and is matched
            ' verbatim.
            Assert.Equal({"/w", "/s", "/m", "Failed - Missing  Arguments []"}, answers.Take(4))
            Assert.StartsWith("Velraren Get Installer Arguments Failed with -> ", answers(4))
        End Using
    End Sub

End Class
