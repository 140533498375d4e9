' Stand-in for the antivirus cloud API and update server: serves ApiServer until it is stopped.
Imports System.Configuration
Imports System.IO

Public Module Program

    Public Sub Main()
        Dim settings = ConfigurationManager.AppSettings
        Dim server As New ApiServer(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, settings("StateFile")), CInt(settings("Port")))
        server.Start()
        Console.WriteLine("Velraren API stand-in listening on " & server.Address)
        Threading.Thread.Sleep(Threading.Timeout.Infinite)
    End Sub

End Module
