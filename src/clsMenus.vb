' Supplies menus to the host control center, adding only a View entry that opens one window.
' Initialize stores the host, and ShowMainForm passes it to the window. The form field holds that
' single window, so repeated clicks focus it instead of opening another, and Decommision closes
' the window and releases the host.
Imports LabTech.Interfaces
Public Class clsMenus
    Implements IMenu
    Private objHost As IControlCenter
    Private F As Form

    ''' <summary>
    ''' Returning Nothing adds no entries to this menu; the same holds for the Tools menu.
    ''' </summary>
    Public Function CreateMainMenu() As MenuItem() Implements IMenu.CreateMainMenu
        Return Nothing
    End Function

    Public Function CreateToolsMenu() As MenuItem() Implements IMenu.CreateToolsMenu
        Return Nothing
    End Function

    Public Sub ShowMainForm(sender As Object, e As EventArgs)
        ' A form opened with Show is disposed when the user closes it, so this test lets a fresh
        ' window be built after that.
        If F IsNot Nothing AndAlso Not F.IsDisposed Then
            F.BringToFront()
            Return
        End If

        F = New VelrarenMainForm(objHost)
        F.Text = "Velraren Anitvirus"
        F.Show()

    End Sub

    Public Function CreateViewMenu() As MenuItem() Implements IMenu.CreateViewMenu
        ' Clicking this entry opens or focuses the window through ShowMainForm.
        Return New MenuItem() {New MenuItem("Velraren Anitvirus", AddressOf ShowMainForm)}
    End Function

    Public Sub Decommision() Implements IMenu.Decommision
        If F IsNot Nothing AndAlso Not F.IsDisposed Then
            F.Close()
            F.Dispose()
        End If
        objHost = Nothing
    End Sub

    Public Sub Initialize(Host As IControlCenter) Implements IMenu.Initialize
        objHost = Host
    End Sub

    Public ReadOnly Property Name() As String Implements IMenu.Name
        Get
            Return "GalbeDex Menu v" & mVersion.ToString
        End Get
    End Property
End Class
