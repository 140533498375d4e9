' Stand-in for the host program's start: loads the plug-in and shows the main window, or with
' "function <FunctionName> p1 p2 p3 p4" runs one of the plug-in's script functions and prints its answer.
Imports System.Configuration
Imports System.IO

Public Module Program

    <STAThread>
    Public Function Main(ByVal args As String()) As Integer
        Dim settings = ConfigurationManager.AppSettings
        Dim baseDir As String = AppDomain.CurrentDomain.BaseDirectory
        Dim host As New Host(settings("ConnectionString"), CInt(settings("UserID")), Path.Combine(baseDir, settings("LogFile")))
        host.LoadPlugin(Path.Combine(baseDir, settings("PluginFile")))
        If args.Length > 0 AndAlso args(0) = "function" Then
            Dim p = args.Skip(1).Concat(Enumerable.Repeat("", 5)).ToArray()
            Console.WriteLine(host.RunFunction(p(0), p(1), p(2), p(3), p(4)))
            host.Unload()
            Return 0
        End If
        host.StartSync(CInt(settings("SyncSeconds")))
        ' As the host does on Windows: an exception from a window's handler is shown, and the program goes on.
        AddHandler Application.ThreadException, Sub(sender, e) MessageBox.Show(e.Exception.Message, "Control Center")
        Application.Run(New MainWindow(host))
        Return 0
    End Function

End Module
