' Stand-in for the host's main window: the plug-in's menu items and the clients the user may see.
Public Class MainWindow
    Inherits Form

    Private ReadOnly mHost As Host
    Private ReadOnly clientList As New ListBox With {.Name = "lst_Clients", .Dock = DockStyle.Fill, .DisplayMember = "Name", .ValueMember = "ClientID"}

    Public Sub New(ByVal host As Host)
        mHost = host
        Text = "Control Center"
        Size = New Size(480, 360)
        Dim mainMenu As New MenuItem("Main")
        Dim viewMenu As New MenuItem("View")
        Dim toolsMenu As New MenuItem("Tools")
        For Each m As IMenu In host.Menus
            AddItems(mainMenu, m.CreateMainMenu())
            AddItems(viewMenu, m.CreateViewMenu())
            AddItems(toolsMenu, m.CreateToolsMenu())
        Next
        Menu = New MainMenu({mainMenu, viewMenu, toolsMenu})
        clientList.DataSource = host.GetClients()
        AddHandler clientList.DoubleClick, Sub() If clientList.SelectedValue IsNot Nothing Then mHost.OpenClientScreen(CInt(clientList.SelectedValue))
        Controls.Add(clientList)
        AddHandler FormClosed, Sub() mHost.Unload()
    End Sub

    Private Shared Sub AddItems(ByVal parent As MenuItem, ByVal items As MenuItem())
        If items IsNot Nothing Then parent.MenuItems.AddRange(items)
    End Sub
End Class
