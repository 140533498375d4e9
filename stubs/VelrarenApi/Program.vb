' Stand-in for the antivirus cloud API and update server: serves ApiServer until it is stopped, from the
' state file named on the command line, else the StateFile setting.
Imports System.Configuration
Imports System.IO

Public Module Program

    Public Sub Main(ByVal args As String())
        Dim settings = ConfigurationManager.AppSettings
        Dim stateFile As String = If(args.Length > 0, args(0), Path.Combine(AppDomain.CurrentDomain.BaseDirectory, settings("StateFile")))
        Dim server As New ApiServer(stateFile, CInt(settings("Port")))
        server.Start()
        Console.WriteLine("Velraren API stand-in listening on " & server.Address)
        Threading.Thread.Sleep(Threading.Timeout.Infinite)
    End Sub

End Module
