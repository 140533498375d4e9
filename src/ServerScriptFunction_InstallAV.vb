' Given a client ID and a computer ID, this script function returns the installer URL stored for
' that client and the computer's platform. The host calls Initialize first to hand over the
' control center. getInstallerURL then uses it both to read the computer's OS and to run the SQL
' lookup, and Execute only forwards its first two parameters. Errors come back as text rather than
' as exceptions, so callers must inspect the returned string.
Imports LabTech.Interfaces

Public Class ServerScriptFunction_InstallAV
    Implements LabTech.Interfaces.IFunction

    Protected myICC As IControlCenter

    Public Sub Decommision() Implements IFunction.Decommision
    End Sub

    ''' <summary>
    ''' Parameters three and four and both hashtables are ignored. The result is either a URL, a
    ''' message starting with "Failed", or an error message built from a caught exception.
    ''' </summary>
    Public Function Execute(parameter1 As String, parameter2 As String, parameter3 As String, parameter4 As String, ByRef userVariables As Hashtable, ByRef internalVariables As Hashtable) As String Implements IFunction.Execute
        Return getInstallerURL(parameter1, parameter2)
    End Function

    ReadOnly Property FunctionGUID As String Implements IFunction.FunctionGUID
        Get
            Return "13985621-ca98-11ea-88b8-0efa58d4571c"
        End Get
    End Property

    ReadOnly Property FunctionName As String Implements IFunction.FunctionName
        Get
            Return "Velraren Business - Get Installer URL"
        End Get
    End Property

    Public Function GetParameterDescriptions() As String() Implements IFunction.GetParameterDescriptions
        Return {"ClientID", "ComputerID", "Not Used", "Not Used"}
    End Function

    Public Function GetParameterNames() As String() Implements IFunction.GetParameterNames
        Return {"ClientID", "ComputerID", "Not Used", "Not Used"}
    End Function

    Public Sub Initialize(host As IControlCenter) Implements IFunction.Initialize
        myICC = host
    End Sub

    ReadOnly Property Name As String Implements IFunction.Name
        Get
            Return "Velraren Business - Get Installer URL"
        End Get
    End Property

    Private Function getInstallerURL(ByVal mClientID As String, ByVal mComputerID As String)
        Try
            Dim mtype As String = ""
            Dim minstallerURL As String = ""
            ' Backslashes are doubled before single quotes, so the ID fits inside the quoted SQL
            ' literal. A Nothing ID becomes an empty string through the concatenation.
            Dim mSafeClientID As String = Replace(Replace(mClientID & "", "\", "\\"), "'", "''")
            ' Order matters. A Windows OS string without "Server" counts as a workstation, one
            ' with "Server" counts as a server, and only after both is "Darwin" tried. Any other
            ' OS leaves the URL empty. CInt throws on a non-numeric computer ID, which lands in
            ' the Catch.
            If (myICC.GetComputer(CInt(mComputerID))).OS.Contains("Windows") AndAlso Not (myICC.GetComputer(CInt(mComputerID))).OS.Contains("Server") Then
                mtype = "workstation"
                minstallerURL = myICC.GetSQL(String.Format("Select WinInstallerURL FROM plugin_velraren_clients WHERE `ClientID` = '{0}'", mSafeClientID)) & ""
            ElseIf (myICC.GetComputer(CInt(mComputerID))).OS.Contains("Windows") AndAlso (myICC.GetComputer(CInt(mComputerID))).OS.Contains("Server") Then
                mtype = "server"
                minstallerURL = myICC.GetSQL(String.Format("Select WinSvrInstallerURL FROM plugin_velraren_clients WHERE `ClientID` = '{0}'", mSafeClientID)) & ""
            ElseIf (myICC.GetComputer(CInt(mComputerID))).OS.Contains("Darwin") Then
                mtype = "mac"
                minstallerURL = myICC.GetSQL(String.Format("Select MacInstallerURL FROM plugin_velraren_clients WHERE `ClientID` = '{0}'", mSafeClientID)) & ""
            End If

            ' An empty URL covers an unmatched OS, a missing client row and an empty column alike.
            ' Because the message is only built when the URL is empty, the bracketed part is
            ' always empty.
            If minstallerURL = "" Then
                Return String.Format("Failed - Missing Installer URL [{0}] ", minstallerURL)
            Else
                Return minstallerURL
            End If
        Catch ex As Exception
            Return "Velraren Get Installer URL Failed with -> " & ex.Message
        End Try
    End Function

End Class
