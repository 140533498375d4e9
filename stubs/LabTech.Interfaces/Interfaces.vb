' Stand-in for the host's plug-in interfaces: only the members that GalbeDex implements or calls.
Imports System.Collections
Imports System.Data
Imports System.Windows.Forms

Namespace LabTech.Interfaces

    ''' <summary>A computer of the host, as the plug-in reads it.</summary>
    Public Interface IComputer
        ReadOnly Property OS As String
    End Interface

    ''' <summary>A client of the host, as the plug-in reads it.</summary>
    Public Interface IClient
        ReadOnly Property Name As String
    End Interface

    ''' <summary>The host's services: its database and its log.</summary>
    Public Interface IControlCenter
        Function GetSQL(ByVal sql As String) As String
        Sub SetSQL(ByVal sql As String)
        Function GetDataSet(ByVal sql As String) As DataSet
        Sub LogMessage(ByVal message As String)
        Function GetComputer(ByVal ID As Integer) As IComputer
        Function GetClient(ByVal ID As Integer) As IClient
    End Interface

    ''' <summary>The signed-in user.</summary>
    Public Interface IControlCenter2
        Inherits IControlCenter
        ReadOnly Property UserID As Integer
        ''' <summary>The ClassIDs of the user's classes, comma-separated.</summary>
        ReadOnly Property UserClasses As String
    End Interface

    ''' <summary>The host's screens.</summary>
    Public Interface IControlCenter4
        Inherits IControlCenter2
        Sub OpenClientScreen(ByVal ID As Integer)
        Sub OpenComputerScreen(ByVal ID As Integer)
    End Interface

    Public Interface IPlugin
        ReadOnly Property Name As String
        ReadOnly Property About As String
        ReadOnly Property Author As String
        ReadOnly Property Version As Integer
        Property Filename As String
        Property hMD5 As String
        Function IsCompatible(ByVal Objhost As IControlCenter) As Boolean
        Function IsLicensed() As Boolean
        Function IsLicensed(ByVal Objhost As IControlCenter) As Boolean
        Function Install(ByVal Objhost As IControlCenter) As Boolean
        Function Remove(ByVal Objhost As IControlCenter) As Boolean
    End Interface

    Public Interface IPermissions
        ReadOnly Property Name As String
        Sub Initialize(ByVal Host As IControlCenter)
        Sub Decommision()
        Function GetPermissionSet(ByVal UserID As Integer, ByVal IsSuperAdmin As Boolean, ByVal UserClasses As String) As Hashtable
    End Interface

    Public Interface IMenu
        ReadOnly Property Name As String
        Sub Initialize(ByVal Host As IControlCenter)
        Sub Decommision()
        Function CreateMainMenu() As MenuItem()
        Function CreateToolsMenu() As MenuItem()
        Function CreateViewMenu() As MenuItem()
    End Interface

    Public Interface ITabs
        ReadOnly Property Name As String
        Sub Initialize(ByVal Host As IControlCenter)
        Sub Decommision()
        Function ConfigInit() As TabPage
        Sub ConfigClose()
        Function ClientInit(ByVal ID As Integer) As TabPage
        Sub ClientClose(ByVal ID As Integer)
        Function LocationInit(ByVal ID As Integer) As TabPage
        Sub LocationClose(ByVal ID As Integer)
        Function ComputerInit(ByVal ID As Integer) As TabPage
        Sub ComputerClose(ByVal ID As Integer)
        Function DeviceInit(ByVal ID As Integer) As TabPage
        Sub DeviceClose(ByVal ID As Integer)
        Function GroupInit(ByVal ID As Integer) As TabPage
        Sub GroupClose(ByVal ID As Integer)
        Function TicketInit(ByVal ID As Integer) As TabPage
        Sub TicketClose(ByVal ID As Integer)
        Function SearchInit() As TabPage
        Sub SearchClose()
        Function AlertsInit() As TabPage
        Sub AlertsClose()
        Function MonitorsInit() As TabPage
        Sub MonitorsClose()
    End Interface

    Public Interface ISync
        ReadOnly Property Name As String
        Sub Initialize(ByVal Host As IControlCenter)
        Sub Decommision()
        Sub Syncronize()
    End Interface

    Public Interface ISync2
        ReadOnly Property Name As String
        Sub Initialize(ByVal Host As IControlCenter)
        Sub Decommission()
        Sub Syncronize()
    End Interface

    Public Interface IFunction
        ReadOnly Property Name As String
        ReadOnly Property FunctionName As String
        ReadOnly Property FunctionGUID As String
        Sub Initialize(ByVal host As IControlCenter)
        Sub Decommision()
        Function GetParameterNames() As String()
        Function GetParameterDescriptions() As String()
        Function Execute(ByVal parameter1 As String, ByVal parameter2 As String, ByVal parameter3 As String, ByVal parameter4 As String, ByRef userVariables As Hashtable, ByRef internalVariables As Hashtable) As String
    End Interface

End Namespace
