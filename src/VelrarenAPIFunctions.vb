' Wraps the cloud API calls the plugin makes and keeps the plugin's MySQL tables in step with the
' answers. Each method reads its settings rows and builds an HttpWebRequest with a bearer token
' and a fixed user agent. It then reads the whole body into a string, treats a body of exactly "0"
' as a login failure, walks the JSON with Newtonsoft.Json and writes what it finds through SetSQL.
' The token comes from PostNewAccessToken and the caller passes it into the other methods. Of
' these methods only GetMSPAccount writes DataCenterAddress and MSPID, which most of the others
' read. PostNewCompany creates the client rows that PostAVInstaller and GetCompanyOverview later
' update by Company_ID, and DeleteAccount removes a client's rows from every device table.
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports LabTech.Interfaces
Imports System
Imports System.Data
Imports System.Text
Imports System.Net
Imports System.IO
''' <summary>
''' Talks to the vendor cloud API for the plugin. Every public function returns a text result for
''' the caller to log: "Success", a "Failed ..." message or an HTTP status line. They do not throw,
''' except for the request block in PostDeviceStatus. Settings are read from
''' plugin_velraren_properties on every call, so edits there apply on the next call.
''' </summary>
Public Class VelrarenAPIFunctions

    ''' <summary>
    ''' Escapes a value for the single-quoted MySQL string literals built below; every call site in
    ''' this class puts the result between single quotes. Backslashes and single quotes are each
    ''' doubled. Example: O'Brien\Co becomes O''Brien\\Co, which MySQL's default escaping reads back
    ''' as O'Brien\Co. Nothing becomes empty text, so an unset value is stored as ''.
    ''' </summary>
    Private Shared Function SqlText(ByVal value As String) As String
        If value Is Nothing Then Return ""
        Return value.Replace("\", "\\").Replace("'", "''")
    End Function

#Region "Company Account Builder"

#Region "Post New Client Account to Velraren"
    'https://developer.velraren.com/docs/managed-workplace/api/public_post_multitenancy_company/
    Function PostNewCompany(myICC As LabTech.Interfaces.IControlCenter, ByRef ClientID As String, ByRef CompanyName As String, ByRef Access_Token As String, ByRef AutoInstallServer As Integer, ByRef AutoInstallWorkstation As Integer)
        ' Creates a tenant company under the stored MSP and records the id the API assigns against
        ' the local client. The function is declared without As, so its return type is Object, but
        ' every path returns a String. ClientID, CompanyName and the two auto-install flags are
        ' only read here, even though they are passed ByRef. Each failure, including a parse or
        ' SQL error, comes back as text rather than as an exception.
        Try
            ' Stays empty unless the response has a top-level id property, and it is only used to
            ' build the insert.
            Dim strNewID As String = ""
            ' Appending "" turns a Nothing from GetSQL into empty text, so the emptiness checks
            ' below can compare with "". Every settings read in this class uses the same pattern.
            Dim DataCenterAddress As String = myICC.GetSQL("SELECT `Value` FROM plugin_velraren_properties WHERE `Name` = 'DataCenterAddress'") & ""
            Dim CountryCode As String = myICC.GetSQL("SELECT `Value` FROM plugin_velraren_properties WHERE `Name` = 'CountryCode'") & ""
            Dim BusinessType As String = myICC.GetSQL("SELECT `Value` FROM plugin_velraren_properties WHERE `Name` = 'BusinessType'") & ""
            Dim Company_ID As String = myICC.GetSQL($"SELECT `Value` FROM plugin_velraren_properties WHERE `Name` = 'MSPID'") & ""
            ' CountryCode and BusinessType have defaults, but DataCenterAddress and MSPID have
            ' none, so a blank address or MSP id stops the call before any request is sent. For a
            ' company named Acme with neither optional property set, the body becomes
            ' {"companyName": "Acme","country": "en-US","businessType": "SMB"}.
            If (CountryCode = "") Then CountryCode = "en-US"
            If (BusinessType = "") Then BusinessType = "SMB"
            If (DataCenterAddress = "") Then Return "Failed - Missing DataCenterAddress property"
            If (Company_ID = "") Then Return "Failed - Missing Company_ID property"
            ' The company is created under the MSP id, so the URL is
            ' <DataCenterAddress>/msp/<MSPID>/company. GetCompanyOverview sends a GET to the same
            ' path to list these companies.
            Dim myRequest As HttpWebRequest = WebRequest.Create($"{DataCenterAddress}/msp/{Company_ID}/company")
            myRequest.Method = "POST"
            myRequest.UserAgent = "api-cwa-client"
            ' The token is sent exactly as given and is not checked or renewed here.
            myRequest.Headers.Add("Authorization", "Bearer " & Access_Token)
            ''' ADD JSON Body
            ' The name is written as a JSON string, so quotes and backslashes in it stay part of it.
            Dim postData As String = "{""companyName"": " & JsonConvert.ToString(CompanyName) & ",""country"": """ & CountryCode & """,""businessType"": """ & BusinessType & """}"
            myRequest.ContentType = "application/json"
            ' UTF-8 keeps a company name's accented letters as they are.
            Dim byteArray() As Byte = Encoding.UTF8.GetBytes(postData)
            ' ContentLength has to be set before GetRequestStream opens the body stream, because
            ' HttpWebRequest rejects a length change once writing has started.
            myRequest.ContentLength = byteArray.Length
            myRequest.GetRequestStream().Write(byteArray, 0, byteArray.Length)
            ''' Write Request
            Dim oResponse As HttpWebResponse = myRequest.GetResponse()
            Dim oWebStream As Stream = oResponse.GetResponseStream()
            Dim oWebStreamReader As New StreamReader(oWebStream)
            ' The whole body is read into a string before the response is closed, so everything
            ' after this point works on that text alone.
            Dim ServerResponse = oWebStreamReader.ReadToEnd
            oResponse.Close()
            ' Only an exact "0" counts as a rejected login. Any other body that lacks the text
            ' version is returned after Failed. The version test is a substring check on the raw
            ' text, not a JSON field lookup.
            If ServerResponse = "0" Then
                Return "Failed Login"
            ElseIf ServerResponse.Contains("version") = True Then
                ' Only top-level properties are walked, and only id is used. Each id found
                ' triggers one insert, which links the local ClientID to the company id the API
                ' assigned.
                Dim myResponseData As List(Of JToken) = JObject.Parse(ServerResponse).Children.ToList
                For Each myItem As JProperty In myResponseData
                    myItem.CreateReader()
                    Select Case myItem.Name
                        Case "id"
                            strNewID = myItem.Value.ToString
                            ' INSERT IGNORE drops the row without an error when it collides with
                            ' an existing unique key, so a duplicate does not turn into a Failed
                            ' result. The integer flags are written as quoted text; for example, 1
                            ' becomes '1'.
                            Dim strSQLInsert As String = $"INSERT IGNORE INTO plugin_velraren_clients (`ClientID`,`Company_Name`,`Company_ID`,`AutoInstallServers`, `AutoInstallWorkstation`) Values ('{SqlText(ClientID)}','{SqlText(CompanyName)}','{SqlText(strNewID)}','{AutoInstallServer}','{AutoInstallWorkstation}')"
                            myICC.SetSQL(strSQLInsert)
                    End Select
                Next
            Else
                Return $"Failed {ServerResponse}"
            End If
            oWebStreamReader.Close()
            oWebStream.Close()
            oResponse.Close()
            Return "Success"
        Catch tErr As WebException
            ' ProtocolError means the server answered with an error status, so Response is present
            ' and carries it. Other failures, such as name resolution or a timeout, have no
            ' response and return the exception message instead. Example: a 404 gives "Status Code
            ' : NotFound  > " followed by the server's description.
            If tErr.Status = Net.WebExceptionStatus.ProtocolError Then
                Return $"Status Code : {CType(tErr.Response, HttpWebResponse).StatusCode}  > {CType(tErr.Response, HttpWebResponse).StatusDescription}"
            Else
                Return $"Failed {tErr.Message}"
            End If
        Catch ex As Exception
            ' Anything else, such as a JSON parse error or a failing SetSQL, ends here, so the
            ' caller always gets text back.
            Return $"Failed {ex.Message}"
        End Try

    End Function
#End Region

#End Region

#Region "Get MSP Installer Packages from Velraren"

    ''' https://developer.velraren.com/docs/managed-workplace/api/public_download_get_company_installer_url/#responses
    Function PostAVInstaller(myICC As LabTech.Interfaces.IControlCenter, ByRef Company_ID As String, ByRef Platform As String, ByRef Access_Token As String)
        ' Asks the API for an installer for one tenant company and platform, then stores its
        ' download URL and arguments on the matching client row. Only WIN, WIN_SERVER and MAC have
        ' columns. Any other platform still sends the request but ends in a Failed result without
        ' writing. The company id comes from the caller, not from the properties table, and it
        ' must match a Company_ID stored by PostNewCompany for the update to find a row.
        Try
            ' MSPID is not read here, because the URL is built from the tenant company id passed
            ' in.
            Dim DataCenterAddress As String = myICC.GetSQL("SELECT `Value` FROM plugin_velraren_properties WHERE `Name` = 'DataCenterAddress'") & ""
            Dim AV_Product As String = myICC.GetSQL("SELECT `Value` FROM plugin_velraren_properties WHERE `Name` = 'AVProduct'") & ""
            ' An unset AVProduct falls back to EDITION_3, which is sent as the product of the
            ' single AV service in the body.
            If (AV_Product = "") Then AV_Product = "EDITION_3"
            If (DataCenterAddress = String.Empty) Then
                Return "Failed - Missing DataCenterAddress property"
            End If
            ' The URL is <DataCenterAddress>/company/<Company_ID>/installer. Company_ID is placed
            ' in the path as it is.
            Dim myRequest As HttpWebRequest = WebRequest.Create($"{DataCenterAddress}/company/{Company_ID}/installer")
            myRequest.Method = "POST"
            myRequest.UserAgent = "api-cwa-client"
            myRequest.Headers.Add("Authorization", "Bearer " & Access_Token)
            myRequest.ContentType = "application/json"
            Dim installerUrl As String = ""
            Dim allArguments As String = ""
            ' Platform is ByRef, so defaulting an empty value to WIN here also changes the
            ' caller's variable. The comparisons below are case-sensitive, so "win" is not treated
            ' as WIN.
            If Platform = String.Empty Then Platform = "WIN"
            Dim jsonBody As String = ""
            ' MAC bodies leave out packageType, and every other platform value asks for an EXE.
            ' For WIN with AVProduct unset, the body is {"installerType": "FULL","packageType":
            ' "EXE","productPlatform": "WIN","configurationType": "EXTERNAL","services": [{"type":
            ' "AV","product": "EDITION_3"}],"silent": "true"}. silent is sent as the string
            ' "true", not as a JSON boolean.
            If Platform = "MAC" Then
                jsonBody = "{""installerType"": ""FULL"",""productPlatform"": """ & Platform & """,""configurationType"": ""EXTERNAL"",""services"": [{""type"": ""AV"",""product"": """ & AV_Product & """}],""silent"": ""true""}"
            Else
                jsonBody = "{""installerType"": ""FULL"",""packageType"": ""EXE"",""productPlatform"": """ & Platform & """,""configurationType"": ""EXTERNAL"",""services"": [{""type"": ""AV"",""product"": """ & AV_Product & """}],""silent"": ""true""}"
            End If

            ' Encoding.ASCII writes each character outside ASCII as ?, so Platform and AV_Product
            ' reach the server as plain ASCII bytes.
            Dim byteArray() As Byte = Encoding.ASCII.GetBytes(jsonBody)
            myRequest.ContentLength = byteArray.Length
            myRequest.GetRequestStream().Write(byteArray, 0, byteArray.Length)
            ''' Write Request
            Dim oResponse As HttpWebResponse = myRequest.GetResponse()
            Dim oWebStream As Stream = oResponse.GetResponseStream()
            Dim oWebStreamReader As New StreamReader(oWebStream)
            Dim ServerResponse = oWebStreamReader.ReadToEnd
            oResponse.Close()
            ' A body of "0" means a rejected login. Otherwise the url substring test decides
            ' whether the body is parsed at all.
            If ServerResponse = "0" Then
                Return "Failed Login"
            ElseIf ServerResponse.Contains("url") = True Then
                ' Only the top-level url and arguments properties are read. Later duplicates of
                ' either one would overwrite earlier ones.
                Dim myInstallerData As List(Of JToken) = JObject.Parse(ServerResponse).Children.ToList()
                For Each myItem As JProperty In myInstallerData
                    myItem.CreateReader()
                    Select Case myItem.Name
                        Case "url"
                            installerUrl = myItem.Value.ToString
                        Case "arguments"
                            allArguments = myItem.Value.ToString
                    End Select
                Next
                Dim strSQL As String = ""
                ' Both values must be non-empty before anything is stored. A response with a URL
                ' but no arguments ends in the Failed -> Missing Installer URL or Args result.
                If (Not installerUrl = String.Empty) AndAlso (Not allArguments = String.Empty) Then
                    If Platform = "WIN" Then
                        ' The UPDATE matches on Company_ID. When no client row carries that id,
                        ' nothing changes and the method still returns Success.
                        strSQL = $"UPDATE plugin_velraren_clients SET `WinInstallerURL` = '{SqlText(installerUrl)}', `WinInstallerArguments` = '{SqlText(allArguments)}' WHERE `Company_ID` = '{SqlText(Company_ID)}';"
                        myICC.SetSQL(strSQL)
                        oWebStreamReader.Close()
                        oWebStream.Close()
                        oResponse.Close()
                        Return "Success"
                    ElseIf Platform = "WIN_SERVER" Then
                        strSQL = $"UPDATE plugin_velraren_clients SET `WinSvrInstallerURL` = '{SqlText(installerUrl)}', `WinSvrInstallerArguments` = '{SqlText(allArguments)}' WHERE `Company_ID` = '{SqlText(Company_ID)}';"
                        myICC.SetSQL(strSQL)
                        oWebStreamReader.Close()
                        oWebStream.Close()
                        oResponse.Close()
                        Return "Success"
                    ElseIf Platform = "MAC" Then
                        strSQL = $"UPDATE plugin_velraren_clients SET `MacInstallerURL` = '{SqlText(installerUrl)}', `MacInstallerArguments` = '{SqlText(allArguments)}' WHERE `Company_ID` = '{SqlText(Company_ID)}';"
                        myICC.SetSQL(strSQL)
                        oWebStreamReader.Close()
                        oWebStream.Close()
                        oResponse.Close()
                        Return "Success"
                    Else
                        ' Reached only for a platform other than the three that have columns. The
                        ' request has already been sent, and its body is echoed in the result.
                        Return $"Failed -> Missing Platform - {ServerResponse}"
                    End If
                Else
                    oWebStreamReader.Close()
                    oWebStream.Close()
                    oResponse.Close()
                    Return $"Failed -> Missing Installer URL or Args - {ServerResponse}"
                End If
            Else
                oWebStreamReader.Close()
                oWebStream.Close()
                oResponse.Close()
                Return $"Failed {ServerResponse}"
            End If
        Catch tErr As WebException
            If tErr.Status = Net.WebExceptionStatus.ProtocolError Then
                Return $"Status Code : {CType(tErr.Response, HttpWebResponse).StatusCode}  > {CType(tErr.Response, HttpWebResponse).StatusDescription}"
            Else
                Return $"Failed {tErr.Message}"
            End If
        Catch ex As Exception
            Return $"Failed {ex.Message}"
        End Try

    End Function

#End Region

#Region "Get MSP Account from Velraren"

    'https://developer.velraren.com/docs/managed-workplace/api/public_get_multitenancy_company_list/
    Function GetMSPAccount(myICC As LabTech.Interfaces.IControlCenter, ByRef Access_Token As String)
        ' Fetches the companies the token can see from the company-list server and copies each
        ' one's type, id, name, role and data-center address into plugin_velraren_properties. The
        ' other methods read DataCenterAddress and MSPID from those rows to build their URLs, and
        ' in this class this call is what writes them.
        Try
            ' These are declared once, outside the loop, so a field missing from a later list
            ' entry keeps the value from the entry before it.
            Dim CompanyType, MSPID, MSPName, Role, DataCenterAddress As String
            CompanyType = ""
            MSPID = ""
            MSPName = ""
            Role = ""
            DataCenterAddress = ""
            ' CompanyListServer is a separate setting from DataCenterAddress. This method writes
            ' DataCenterAddress but never reads it.
            Dim CompanyListServer As String = myICC.GetSQL("SELECT `Value` FROM plugin_velraren_properties WHERE `Name` = 'CompanyListServer'") & ""
            ' A stored MSPID must already exist for the call to go on, even though the request URL
            ' is built only from CompanyListServer.
            Dim Company_ID As String = myICC.GetSQL($"SELECT `Value` FROM plugin_velraren_properties WHERE `Name` = 'MSPID'") & ""
            If Company_ID = String.Empty Then
                Return "Failed - Missing Company_ID property"
            End If
            If CompanyListServer = String.Empty Then
                Return "Failed - Missing CompanyListServer property"
            End If
            ' The URL is <CompanyListServer>/info/company/list, sent as a GET with no body.
            Dim myRequest As HttpWebRequest = WebRequest.Create($"{CompanyListServer}/info/company/list")
            myRequest.Method = "GET"
            myRequest.UserAgent = "api-cwa-client"
            myRequest.Headers.Add("Authorization", "Bearer " & Access_Token)
            myRequest.ContentType = "text/plain"
            Dim oResponse As HttpWebResponse = myRequest.GetResponse()
            Dim oWebStream As Stream = oResponse.GetResponseStream()
            Dim oWebStreamReader As New StreamReader(oWebStream)
            Dim ServerResponse = oWebStreamReader.ReadToEnd
            oResponse.Close()
            If ServerResponse = "0" Then
                Return "Failed Login"
            End If
            ' The body must be a JSON array. An object or any other text makes JArray.Parse throw,
            ' and the method returns Failed with the parse message. An empty array writes nothing
            ' and still returns Success.
            Dim objects = JArray.Parse(ServerResponse)
            For Each obj As JObject In objects
                ' Each entry is walked for top-level properties only. Nested objects under other
                ' names are ignored.
                Dim myAccountData As List(Of JToken) = obj.Children.ToList()
                For Each myItem As JProperty In myAccountData
                    myItem.CreateReader()
                    Select Case myItem.Name
                        Case "companyType"
                            CompanyType = myItem.Value.ToString
                        Case "companyId"
                            MSPID = myItem.Value.ToString
                        Case "datacenterAddress"
                            DataCenterAddress = myItem.Value.ToString
                        Case "companyName"
                            MSPName = myItem.Value.ToString
                        Case "role"
                            Role = myItem.Value.ToString
                    End Select
                Next
                'When Datacenter Address is Blank Means SQL Database has not been correctly updated.
                If (Not DataCenterAddress = String.Empty) Then
                    ' The upsert writes five Name/Value rows in one statement, and ON DUPLICATE
                    ' KEY UPDATE replaces Value wherever the row's key already exists. With
                    ' several list entries, each entry overwrites the one before it, so the other
                    ' methods read the last entry's values. Example: entries with ids A then B
                    ' leave MSPID = B.
                    Dim strSQLInsert As String = $"INSERT INTO plugin_velraren_properties (`Name`,`Value`) Values ('CompanyType','{SqlText(CompanyType)}'),('DataCenterAddress','{SqlText(DataCenterAddress)}'),('MSPName','{SqlText(MSPName)}'),('Role','{SqlText(Role)}'),('MSPID','{SqlText(MSPID)}')  ON DUPLICATE KEY UPDATE `Value` = VALUES(Value); "
                    myICC.SetSQL(strSQLInsert)
                Else
                    ' A blank address stops the loop at that entry. Rows written for earlier
                    ' entries stay as they are.
                    Return "Failed - Missing DataCenterAddress"
                End If
            Next
            oWebStreamReader.Close()
            oWebStream.Close()
            oResponse.Close()
            Return "Success"
        Catch tErr As WebException
            If tErr.Status = Net.WebExceptionStatus.ProtocolError Then
                Return $"Status Code : {CType(tErr.Response, HttpWebResponse).StatusCode}  > {CType(tErr.Response, HttpWebResponse).StatusDescription}"
            Else
                Return $"Failed {tErr.Message}"
            End If
        Catch ex As Exception
            Return $"Failed {ex.Message}"
        End Try
    End Function
#End Region

#Region "Delete Velraren Account"

    'https://developer.velraren.com/docs/managed-workplace/api/public_delete_multitenancy_company/
    Function DeleteAccount(myICC As LabTech.Interfaces.IControlCenter, ByRef ClientID As String, ByRef CompanyID As String, ByRef Access_Token As String)
        ' strSQL is declared outside the Try so the WebException handler can build and run the
        ' same cleanup when the API reports the company as not found.
        Dim strSQL As String
        ' Deletes a tenant company in the API, then removes the client's rows from six local
        ' tables. The local rows are cleared both after a normal answer and after a 404, so a
        ' company that is already gone remotely can still be cleaned up locally.
        Try
            Dim DataCenterAddress As String = myICC.GetSQL("SELECT `Value` FROM plugin_velraren_properties WHERE `Name` = 'DataCenterAddress'") & ""
            ' MSPID must be stored for the call to go on, but the DELETE URL is built from the
            ' CompanyID argument alone.
            Dim MSPID As String = myICC.GetSQL($"SELECT `Value` FROM plugin_velraren_properties WHERE `Name` = 'MSPID'") & ""
            If DataCenterAddress = String.Empty Then
                Return "Failed - Missing DataCenterAddress property"
            ElseIf MSPID = String.Empty Then
                Return "Failed - Missing Company_ID property"
            End If
            ' The request goes to <DataCenterAddress>/company/<CompanyID>. ClientID is used only
            ' for the local SQL, so the two arguments must refer to the same company.
            Dim myRequest As HttpWebRequest = WebRequest.Create($"{DataCenterAddress}/company/{CompanyID}")
            myRequest.Method = "DELETE"
            myRequest.UserAgent = "api-cwa-client"
            myRequest.Headers.Add("Authorization", "Bearer " & Access_Token)
            myRequest.ContentType = "text/plain"
            Dim oResponse As HttpWebResponse = myRequest.GetResponse()
            Dim oWebStream As Stream = oResponse.GetResponseStream()
            Dim oWebStreamReader As New StreamReader(oWebStream)
            Dim ServerResponse = oWebStreamReader.ReadToEnd
            oResponse.Close()
            ' Apart from "0", the body is not examined, so any successful status leads to the
            ' local cleanup below.
            If ServerResponse = "0" Then
                Return "Failed Login"
            Else
                ' The device-level tables are cleared first because their subqueries read
                ' DeviceIDs from plugin_velraren_agents. If agents were deleted first, those
                ' subqueries would find nothing and the counts, chest, threat and risk-check rows
                ' would remain. All six statements are sent in one SetSQL call.
                strSQL = $"DELETE FROM plugin_velraren_av_counts WHERE DeviceID IN (SELECT DeviceID FROM `plugin_velraren_agents` WHERE ClientID = '{SqlText(ClientID)}'); DELETE FROM plugin_velraren_av_chest WHERE DeviceID IN (SELECT DeviceID FROM `plugin_velraren_agents` WHERE ClientID = '{SqlText(ClientID)}');DELETE FROM plugin_velraren_av_threats WHERE DeviceID IN (SELECT DeviceID FROM `plugin_velraren_agents` WHERE ClientID = '{SqlText(ClientID)}'); DELETE FROM plugin_velraren_risk_checks WHERE DeviceID IN (SELECT DeviceID FROM `plugin_velraren_agents` WHERE ClientID = '{SqlText(ClientID)}'); DELETE FROM plugin_velraren_clients WHERE ClientID = '{SqlText(ClientID)}'; DELETE FROM plugin_velraren_agents WHERE ClientID = '{SqlText(ClientID)}';"
                ' SetSQL receives all six statements as one string, so they go to the database in
                ' a single call.
                myICC.SetSQL(strSQL)
            End If
            oWebStreamReader.Close()
            oWebStream.Close()
            oResponse.Close()
            Return "Success"
        Catch tErr As WebException
            ' Response is checked for Nothing before the cast, because failures with no HTTP
            ' answer carry no response. The status is matched by its enum name text, so a 404
            ' (NotFound) clears the local rows as a success would, but returns Company not found
            ' instead of Success.
            If tErr.Response IsNot Nothing AndAlso CType(tErr.Response, HttpWebResponse).StatusCode.ToString.Contains("NotFound") Then
                strSQL = $"DELETE FROM plugin_velraren_av_counts WHERE DeviceID IN (SELECT DeviceID FROM `plugin_velraren_agents` WHERE ClientID = '{SqlText(ClientID)}'); DELETE FROM plugin_velraren_av_chest WHERE DeviceID IN (SELECT DeviceID FROM `plugin_velraren_agents` WHERE ClientID = '{SqlText(ClientID)}');DELETE FROM plugin_velraren_av_threats WHERE DeviceID IN (SELECT DeviceID FROM `plugin_velraren_agents` WHERE ClientID = '{SqlText(ClientID)}'); DELETE FROM plugin_velraren_risk_checks WHERE DeviceID IN (SELECT DeviceID FROM `plugin_velraren_agents` WHERE ClientID = '{SqlText(ClientID)}'); DELETE FROM plugin_velraren_clients WHERE ClientID = '{SqlText(ClientID)}'; DELETE FROM plugin_velraren_agents WHERE ClientID = '{SqlText(ClientID)}';"
                myICC.SetSQL(strSQL)
                Return "Company not found"
            ElseIf tErr.Status = Net.WebExceptionStatus.ProtocolError Then
                Return $"Status Code : {CType(tErr.Response, HttpWebResponse).StatusCode}  > {CType(tErr.Response, HttpWebResponse).StatusDescription}"
            Else
                Return $"Failed {tErr.Message}"
            End If
        Catch ex As Exception
            ' This handler's text starts with "Failed ->" while the others start with "Failed ",
            ' so a caller that tests for the prefix Failed catches both.
            Return $"Failed -> {ex.Message}"
        End Try
    End Function
#End Region

#Region "Get Auth Token"

    'https://developer.velraren.com/docs/authentication/api/issue_an_access_token/
    Function PostNewAccessToken(ByRef Client_ID As String, ByRef Client_Secret As String, ByRef AuthorizationServer As String, ByRef Grant_Type As String, ByRef MyScope As String)
        ' returnResponse is declared outside the Try so the general handler can append the raw
        ' body in brackets when that body was not the expected JSON object.
        Dim returnResponse As String = ""
        Dim myAccess_Token As String = ""
        ' Exchanges client credentials for a bearer token at <AuthorizationServer>/token. Unlike
        ' the other methods, it takes no control center and reads no settings, so the caller
        ' supplies every value. On success the token text itself is returned, and a caller tells
        ' success from failure by the Failed prefix.
        Try
            Dim myRequest As HttpWebRequest = WebRequest.Create($"{AuthorizationServer}/token")
            myRequest.Method = "POST"
            myRequest.UserAgent = "api-cwa-client"
            ' The four fields are joined in a fixed order as form fields:
            ' client_id=<id>&client_secret=<secret>&grant_type=<grant>&scope=<scope>. Grant_Type
            ' and MyScope come from the caller, so nothing here chooses the grant.
            Dim postData As String = $"client_id={Client_ID}&client_secret={Client_Secret}&grant_type={Grant_Type}&scope={MyScope}"
            myRequest.ContentType = "application/x-www-form-urlencoded"
            Dim byteArray() As Byte = Encoding.ASCII.GetBytes(postData)
            myRequest.ContentLength = byteArray.Length
            myRequest.GetRequestStream().Write(byteArray, 0, byteArray.Length)
            ' An error status from the token endpoint surfaces here as a WebException and ends in
            ' the first handler below.
            Dim oResponse As HttpWebResponse = myRequest.GetResponse()
            Dim oWebStream As Stream = oResponse.GetResponseStream()
            Dim oWebStreamReader As New StreamReader(oWebStream)
            Dim ServerResponse = oWebStreamReader.ReadToEnd
            oResponse.Close()
            ' Only an exact "0" is treated as a failed logon. This message says Logon, where
            ' PostNewCompany says Login.
            If (ServerResponse = "0") Then
                Return "Failed Logon"
            Else
                returnResponse = ServerResponse
                ' The body must be a JSON object; otherwise parsing throws, and the general
                ' handler returns the message plus the raw body. If the object has no access_token
                ' property, an empty string is returned, and that result carries no Failed prefix.
                Dim myResponseData As List(Of JToken) = JObject.Parse(returnResponse).Children.ToList
                For Each myItem As JProperty In myResponseData
                    myItem.CreateReader()
                    Select Case myItem.Name
                        Case "access_token"
                            myAccess_Token = myItem.Value.ToString
                    End Select
                Next
                oWebStreamReader.Close()
                oWebStream.Close()
                oResponse.Close()
                Return myAccess_Token
            End If
        Catch tErr As WebException
            If tErr.Status = Net.WebExceptionStatus.ProtocolError Then
                ' This status text starts with Failed, unlike the other methods, so every error
                ' from this method can be caught with a single prefix test.
                Return $"Failed Status Code : {CType(tErr.Response, HttpWebResponse).StatusCode}  > {CType(tErr.Response, HttpWebResponse).StatusDescription}"
            Else
                Return "Failed " & tErr.Message
            End If
        Catch ex As Exception
            Return "Failed " & ex.Message & vbCrLf & "[ " & returnResponse & " ]"
        End Try
    End Function

#End Region

#Region "Company List GET & UPDATE Account Overview Data from Velraren"

#Region "Get Companies"

    Function GetCompanyOverview(myICC As LabTech.Interfaces.IControlCenter, ByRef Access_Token As String)
        ' Lists the tenant companies under the stored MSP and copies each one's account flag,
        ' dates and device-status counts onto its client row. It also builds a readable summary of
        ' every company it parses, which is returned after Success ->.
        Try
            Dim tempResponse As String = ""
            Dim DataCenterAddress As String = myICC.GetSQL("SELECT `Value` FROM plugin_velraren_properties WHERE `Name` = 'DataCenterAddress'") & ""
            Dim Company_ID As String = myICC.GetSQL($"SELECT `Value` FROM plugin_velraren_properties WHERE `Name` = 'MSPID'") & ""
            If DataCenterAddress = String.Empty Then
                Return "Failed - Missing DataCenterAddress property"
            ElseIf Company_ID = String.Empty Then
                Return "Failed - Missing Company_ID property"
            End If
            ' The URL is the same one PostNewCompany posts to, sent here as a GET. The reply is
            ' expected to be an array of company entries.
            Dim myRequest As HttpWebRequest = WebRequest.Create($"{DataCenterAddress}/msp/{Company_ID}/company")
            myRequest.Method = "GET"
            myRequest.UserAgent = "api-cwa-client"
            myRequest.Headers.Add("Authorization", "Bearer " & Access_Token)
            myRequest.ContentType = "text/plain"
            Dim oResponse As HttpWebResponse = myRequest.GetResponse()
            Dim oWebStream As Stream = oResponse.GetResponseStream()
            Dim oWebStreamReader As New StreamReader(oWebStream)
            Dim ServerResponse = oWebStreamReader.ReadToEnd
            oResponse.Close()
            If ServerResponse = "0" Then
                Return "Failed Logon"
            ElseIf ServerResponse.Contains("company") Then
                Dim objects = JArray.Parse(ServerResponse)
                ' Each array element holds a nested company object and a nested devices object,
                ' and both feed one set of values. An element that is not an object makes the loop
                ' throw, and the call returns Failed.
                For Each obj As JObject In objects
                    ''' Loop Each Full Company Account
                    Dim myAccountData As List(Of JToken) = obj.Children.ToList()
                    ' These are reset for each element. A company whose devices object lacks
                    ' SEVERE therefore gets an empty Device_Severe rather than the previous
                    ' company's count.
                    Dim companyID As String = ""
                    Dim directAccount As String = ""
                    Dim created As String = ""
                    Dim lastLogin As String = ""
                    Dim safe As String = ""
                    Dim warning As String = ""
                    Dim severe As String = ""
                    For Each myItem As JProperty In myAccountData
                        Select Case myItem.Name
                            Case "company"
                                ''' Loop Each Company Account for infor needed
                                Dim myCompanyData As List(Of JToken) = JObject.Parse(myItem.Value.ToString).Children.ToList
                                For Each myFirstItem As JProperty In myCompanyData
                                    myFirstItem.CreateReader()
                                    Select Case myFirstItem.Name
                                        Case "companyId"
                                            companyID = myFirstItem.Value.ToString
                                        Case "directAccount"
                                            directAccount = myFirstItem.Value.ToString
                                        Case "created"
                                            created = myFirstItem.Value.ToString
                                        Case "lastLogin"
                                            lastLogin = myFirstItem.Value.ToString
                                    End Select
                                Next
                            Case "devices"
                                ''' Loop Each Companies Device SEI and count
                                Dim myDeviceData As List(Of JToken) = JObject.Parse(myItem.Value.ToString).Children.ToList
                                For Each DeviceItem As JProperty In myDeviceData
                                    DeviceItem.CreateReader()
                                    Select Case DeviceItem.Name
                                        Case "SAFE"
                                            safe = DeviceItem.Value.ToString
                                        Case "WARNING"
                                            warning = DeviceItem.Value.ToString
                                        Case "SEVERE"
                                            severe = DeviceItem.Value.ToString
                                    End Select
                                Next
                        End Select
                    Next
                    ' Elements without a companyId are left out of both the summary and the
                    ' update.
                    If (Not companyID = String.Empty) Then
                        tempResponse = tempResponse & $"{vbCrLf}Company ID = {companyID}{vbCrLf}DirectAccount = {directAccount}{vbCrLf}Created = {created}{vbCrLf}LastLogin = {lastLogin}{vbCrLf}SAFE = {safe}{vbCrLf}WARNING = {warning}{vbCrLf}SEVERE = {severe}{vbCrLf}{vbCrLf}"
                        ''' Company SQLUpdate
                        Dim sqlCompany = $"UPDATE plugin_velraren_clients SET `Direct_Account` = '{SqlText(directAccount)}', `InstallDate` = '{SqlText(created)}', `LastLogin` = '{SqlText(lastLogin)}',`Device_Safe` = '{SqlText(safe)}', `Device_Warn` = '{SqlText(warning)}', `Device_Severe` = '{SqlText(severe)}' WHERE Company_ID = '{SqlText(companyID)}' "
                        myICC.SetSQL(sqlCompany)
                    End If
                Next
            End If
            oWebStreamReader.Close()
            oWebStream.Close()
            oResponse.Close()
            Return "Success -> " & tempResponse
        Catch tErr As WebException
            If tErr.Status = Net.WebExceptionStatus.ProtocolError Then
                Return $"Status Code : {CType(tErr.Response, HttpWebResponse).StatusCode}  > {CType(tErr.Response, HttpWebResponse).StatusDescription}"
            Else
                Return $"Failed {tErr.Message}"
            End If
        Catch ex As Exception
            Return $"Failed {ex.Message}"
        End Try
    End Function
#End Region

#End Region

#Region "Update Device Status Data from Velraren"

#Region "All - Update Devices Data"


    'Get Devices Data [POST] Devices | Command Center API https://developer.velraren.com/docs/managed-workplace/api/public_post_device_list/
    Function PostDeviceStatus(myICC As LabTech.Interfaces.IControlCenter, ByRef ClientID As String, ByRef Company_ID As String, Access_Token As String)
        Dim tempResponse As String = ""
        ' Only DataCenterAddress is read; the tenant id and the local ClientID both come from the
        ' caller.
        Dim DataCenterAddress As String = myICC.GetSQL("SELECT `Value` FROM plugin_velraren_properties WHERE `Name` = 'DataCenterAddress'") & ""
        If DataCenterAddress = String.Empty Then
            Return "Failed - Missing DataCenterAddress property"
        End If
        ' The URL is <DataCenterAddress>/company/<Company_ID>/device, and the list comes back as a
        ' POST response.
        Dim myRequest As HttpWebRequest = WebRequest.Create($"{DataCenterAddress}/company/{Company_ID}/device")
        myRequest.Method = "POST"
        myRequest.UserAgent = "api-cwa-client"
        myRequest.Headers.Add("Authorization", "Bearer " & Access_Token)
        ''' ADD JSON Body
        Dim postData As String = "{}"
        myRequest.ContentType = "application/json"
        ' The body is the two-character object {}, so ContentLength is 2 and no paging or filter
        ' fields are sent.
        Dim byteArray() As Byte = Encoding.ASCII.GetBytes(postData)
        myRequest.ContentLength = byteArray.Length
        myRequest.GetRequestStream().Write(byteArray, 0, byteArray.Length)
        ''' Write Request
        Dim oResponse As HttpWebResponse = myRequest.GetResponse()
        Dim oWebStream As Stream = oResponse.GetResponseStream()
        Dim oWebStreamReader As New StreamReader(oWebStream)
        Dim ServerResponse = oWebStreamReader.ReadToEnd
        oResponse.Close()
        ' This Try begins only after the response has been read, so its handlers cover parsing and
        ' SQL, not the request itself.
        Try
            If ServerResponse = "0" Then
                Return "Failed Logon"
            ElseIf ServerResponse.Contains("data") = True Then
                ' This inner Try has an empty catch. A malformed device or a failing SQL statement
                ' ends the device loop quietly, LastUpdate is still set, and Success is returned
                ' with whatever log text was gathered.
                Try
                    Dim myResponseData As List(Of JToken) = JObject.Parse(ServerResponse).Children.ToList
                    For Each myItem As JProperty In myResponseData
                        myItem.CreateReader()
                        Select Case myItem.Name
                            Case "data"
                                ' data must be an array of device objects, and each one is read
                                ' into fresh local values.
                                Dim objects = JArray.Parse(myItem.Value.ToString)
                                For Each obj As JObject In objects
                                    ''' Loop Each Full Device Agent Account
                                    Dim myDeviceData As List(Of JToken) = obj.Children.ToList()
                                    ' These are reset for each device, so fields a device lacks
                                    ' are written as empty text instead of carrying over from the
                                    ' previous device.
                                    Dim DeviceID As String = ""
                                    Dim GroupID As String = ""
                                    Dim GroupName As String = ""
                                    Dim PolicyID As String = ""
                                    Dim PolicyName As String = ""
                                    Dim Status As String = ""
                                    Dim Health As String = ""
                                    Dim Name As String = ""
                                    Dim Platform As String = ""
                                    Dim StateOfConnection As String = ""
                                    Dim AV_Version As String = ""
                                    Dim VPS As String = ""
                                    Dim Agent_Version As String = ""
                                    For Each myDevice As JProperty In myDeviceData
                                        myDevice.CreateReader()
                                        Select Case myDevice.Name
                                            Case "id"
                                                DeviceID = myDevice.Value.ToString
                                            Case "groupId"
                                                GroupID = myDevice.Value.ToString
                                            Case "groupName"
                                                GroupName = myDevice.Value.ToString
                                            Case "policyId"
                                                PolicyID = myDevice.Value.ToString
                                            Case "policyName"
                                                PolicyName = myDevice.Value.ToString
                                            Case "status"
                                                Status = myDevice.Value.ToString
                                            Case "health"
                                                Health = myDevice.Value.ToString
                                            Case "name"
                                                Name = myDevice.Value.ToString
                                            Case "platform"
                                                Platform = myDevice.Value.ToString
                                            Case "stateOfConnection"
                                                StateOfConnection = myDevice.Value.ToString
                                            Case "av"
                                                ' A JSON null av value prints as empty text, which
                                                ' is why the emptiness check guards the parse. Only
                                                ' av.version.program and av.version.vps are kept, as
                                                ' AV_Version and VPS.
                                                If (Not myDevice.Value.ToString = "") Then
                                                    Dim AVData As List(Of JToken) = JObject.Parse(myDevice.Value.ToString).Children.ToList
                                                    For Each av As JProperty In AVData
                                                        av.CreateReader()
                                                        Select Case av.Name
                                                            Case "version"
                                                                If (Not av.Value.ToString = "") Then
                                                                    Dim AVVersionData As List(Of JToken) = JObject.Parse(av.Value.ToString).Children.ToList
                                                                    For Each avv As JProperty In AVVersionData
                                                                        avv.CreateReader()
                                                                        Select Case avv.Name
                                                                            Case "program"
                                                                                AV_Version = avv.Value.ToString
                                                                            Case "vps"
                                                                                VPS = avv.Value.ToString
                                                                        End Select
                                                                    Next
                                                                End If
                                                        End Select
                                                    Next
                                                End If
                                            ' Only agent.version is kept, as Agent_Version. Other
                                            ' agent properties are ignored.
                                            Case "agent"
                                                If (Not myDevice.Value.ToString = "") Then
                                                    Dim AgentData As List(Of JToken) = JObject.Parse(myDevice.Value.ToString).Children.ToList
                                                    For Each agent As JProperty In AgentData
                                                        agent.CreateReader()
                                                        Select Case agent.Name
                                                            Case "version"
                                                                Agent_Version = agent.Value.ToString
                                                        End Select
                                                    Next
                                                End If
                                            Case "riskChecks"
                                                ''' RISK CHECKS PROCESS HERE by DEVICEID FROM Command Center
                                                If (Not DeviceID = String.Empty) AndAlso (Not myDevice.Value.ToString = "") Then
                                                    Try
                                                        ''' Start Compiling Risk Check Log Entry
                                                        tempResponse = tempResponse & $"{vbCrLf}Risk Checks for [{DeviceID}]{vbCrLf}{vbCrLf}"
                                                        ' riskChecks must be an array. Any failure from here
                                                        ' to the end of the list is absorbed by the catch
                                                        ' below, and the device's agent row is still updated
                                                        ' afterwards.
                                                        Dim RiskData = JArray.Parse(myDevice.Value.ToString)
                                                        ' The stored checks for this device are deleted
                                                        ' before the new list is inserted, so the table
                                                        ' mirrors the latest response, an empty list
                                                        ' included. If an exception
                                                        ' occurs partway through, the device keeps only the
                                                        ' checks inserted before it.
                                                        Dim strSQLDelete As String = $"DELETE FROM plugin_velraren_risk_checks WHERE `DeviceID` = '{SqlText(DeviceID)}'"
                                                        myICC.SetSQL(strSQLDelete)
                                                        For Each riskObj As JObject In RiskData
                                                            Dim RiskType As String = ""
                                                            Dim EventCount As String = ""
                                                            Dim Muted As String = ""
                                                            Dim Pending As String = ""
                                                            Dim CreatedDate As String = ""
                                                            Dim Severity As String = ""
                                                            Dim Service As String = ""
                                                            Dim myRiskCheckData As List(Of JToken) = riskObj.Children.ToList()
                                                            For Each myRiskCheck As JProperty In myRiskCheckData
                                                                myRiskCheck.CreateReader()
                                                                Select Case myRiskCheck.Name
                                                                    Case "type"
                                                                        RiskType = myRiskCheck.Value.ToString
                                                                    Case "eventCount"
                                                                        EventCount = myRiskCheck.Value.ToString
                                                                    Case "muted"
                                                                        Muted = myRiskCheck.Value.ToString
                                                                    Case "pending"
                                                                        Pending = myRiskCheck.Value.ToString
                                                                    Case "createdAt"
                                                                        CreatedDate = myRiskCheck.Value.ToString
                                                                    Case "severity"
                                                                        Severity = myRiskCheck.Value.ToString
                                                                    Case "service"
                                                                        Service = myRiskCheck.Value.ToString
                                                                End Select
                                                            Next
                                                            ' Each check becomes one row tied to DeviceID.
                                                            ' INSERT IGNORE drops a row that would break a
                                                            ' unique key instead of failing the loop.
                                                            Dim strSQLInsert As String = $"INSERT IGNORE INTO plugin_velraren_risk_checks (`DeviceID`,`Type`,`EventCount`,`Muted`,`Pending`,`CreatedDate`,`Severity`,`Service`) Values ('{SqlText(DeviceID)}','{SqlText(RiskType)}','{SqlText(EventCount)}','{SqlText(Muted)}','{SqlText(Pending)}','{SqlText(CreatedDate)}','{SqlText(Severity)}','{SqlText(Service)}')"
                                                            myICC.SetSQL(strSQLInsert)
                                                            ''' Complete Risk Check SQL Insert
                                                            ''' Add other device data for LOG
                                                            tempResponse = tempResponse & $"   DeviceID = {DeviceID}{vbCrLf}   Type = {RiskType}{vbCrLf}  EventCount = {EventCount}{vbCrLf}   Muted = {Muted}{vbCrLf}   Pending = {Pending}{vbCrLf}   CreatedDate = {CreatedDate}{vbCrLf}   Severity = {Severity}{vbCrLf}   Service = {Service}{vbCrLf}{vbCrLf}"
                                                            ''' LOG END
                                                        Next
                                                    Catch ex As Exception
                                                        ''' Error with Customers open Source Risk Checks
                                                    End Try
                                                End If
                                        End Select
                                    Next
                                    ''' Device Update SQL
                                    Dim sqlDevice As String = $"UPDATE plugin_velraren_agents SET `DeviceID` = '{SqlText(DeviceID)}', `GroupID` = '{SqlText(GroupID)}', `GroupName` = '{SqlText(GroupName)}',`PolicyID` = '{SqlText(PolicyID)}', `PolicyName` = '{SqlText(PolicyName)}', `Status` = '{SqlText(Status)}', `Health` = '{SqlText(Health)}', `AV_Version_Program` = '{SqlText(AV_Version)}', `AV_Version_VPS` = '{SqlText(VPS)}', `Platform` = '{SqlText(Platform)}', `LastScanDate` = NOW(), `Agent_Version` = '{SqlText(Agent_Version)}', `StateOfConnection` = '{SqlText(StateOfConnection)}'  WHERE ClientID = '{SqlText(ClientID)}' and `Name` = '{SqlText(Name)}'  "
                                    ' The agent row is found by ClientID and device name, not by
                                    ' DeviceID, and DeviceID is then written from the response. No
                                    ' method in this class inserts agent rows, so a device only
                                    ' shows up locally if its row already exists under that name.
                                    ' LastScanDate takes the database server's NOW().
                                    myICC.SetSQL(sqlDevice)
                                    tempResponse = tempResponse & $"{vbCrLf}Parsing Device Data for ID = [{DeviceID}]{vbCrLf}GroupID = [{GroupID}]{vbCrLf}GroupName = [{GroupName}]{vbCrLf}PolicyID = [{PolicyID}]{vbCrLf}PolicyName = [{PolicyName}]{vbCrLf}Status = [{Status}]{vbCrLf}Health = [{Health}]{vbCrLf}Name = [{Name}]{vbCrLf}Programs = [{AV_Version}]{vbCrLf}AVVPS = [{VPS}]{vbCrLf}Platform = {Platform}{vbCrLf}State Of Connection = {StateOfConnection}{vbCrLf}Agent_Version={Agent_Version}{vbCrLf}{vbCrLf}"
                                Next
                        End Select
                    Next
                Catch ex As Exception
                End Try
                ' LastUpdate is stamped after the device loop, whether or not every device parsed.
                Dim UpdateLastUpdate As String = $"UPDATE plugin_velraren_clients SET `LastUpdate` = NOW() WHERE ClientID = '{SqlText(ClientID)}'"
                ' The client row is matched by ClientID. If no row matches, nothing changes and
                ' Success is still returned.
                myICC.SetSQL(UpdateLastUpdate)
                oWebStreamReader.Close()
                oWebStream.Close()
                oResponse.Close()
                Return "Success -> " & tempResponse
            End If
            ' Reached when the body holds neither "0" nor "data".
            Return "Failed -> " & ServerResponse
        Catch tErr As WebException
            If tErr.Status = Net.WebExceptionStatus.ProtocolError Then
                Return $"Status Code : {CType(tErr.Response, HttpWebResponse).StatusCode}  > {CType(tErr.Response, HttpWebResponse).StatusDescription}"
            Else
                Return $"Failed {tErr.Message}"
            End If
        Catch ex As Exception
            Return $"Failed {ex.Message}"
        End Try

    End Function
#End Region

#Region "All - Update Device Threats"


    '[POST] Infections | Command Center API https://developer.velraren.com/docs/managed-workplace/api/public_post_rest_multitenancy_tenant_threat_device_infections/
    Function PostDeviceThreats(myICC As LabTech.Interfaces.IControlCenter, ByRef ClientID As String, ByRef Company_ID As String, DeviceID As String, Access_Token As String)
        ' Fetches the infections recorded for one device and adds any new ones to
        ' plugin_velraren_av_threats, then upserts the device's threat counts in
        ' plugin_velraren_av_counts. Stored threats are not deleted here, so rows from earlier
        ' fetches stay until DeleteAccount removes them with the client.
        Try
            Dim tempResponse As String = ""
            Dim DataCenterAddress As String = myICC.GetSQL("SELECT `Value` FROM plugin_velraren_properties WHERE `Name` = 'DataCenterAddress'") & ""
            If DataCenterAddress = String.Empty Then
                Return "Failed - Missing DataCenterAddress property"
            End If
            ' The URL is
            ' <DataCenterAddress>/company/<Company_ID>/threat/device/<DeviceID>/infections, and
            ' the same DeviceID is written into every stored row.
            Dim myRequest As HttpWebRequest = WebRequest.Create($"{DataCenterAddress}/company/{Company_ID}/threat/device/{DeviceID}/infections")
            myRequest.Method = "POST"
            myRequest.UserAgent = "api-cwa-client"
            myRequest.Headers.Add("Authorization", "Bearer " & Access_Token)
            ''' ADD JSON Body
            Dim postData As String = "{}"
            myRequest.ContentType = "application/json"
            Dim byteArray() As Byte = Encoding.ASCII.GetBytes(postData)
            myRequest.ContentLength = byteArray.Length
            myRequest.GetRequestStream().Write(byteArray, 0, byteArray.Length)
            ''' Write Request
            Dim oResponse As HttpWebResponse = myRequest.GetResponse()
            Dim oWebStream As Stream = oResponse.GetResponseStream()
            Dim oWebStreamReader As New StreamReader(oWebStream)
            Dim ServerResponse = oWebStreamReader.ReadToEnd
            oResponse.Close()
            Dim returnCount As String = ""
            Dim returnByCount As String = ""
            Dim returnTotal As String = ""
            Dim returnCustom As String = ""
            If ServerResponse = "0" Then
                Return "Failed Logon"
            End If
            ' When data is present but empty, no threat rows are written, but the counts below are
            ' still upserted for the device.
            If ServerResponse.Contains("data") Then
                Dim myResponseData As List(Of JToken) = JObject.Parse(ServerResponse).Children.ToList
                For Each myItem As JProperty In myResponseData
                    myItem.CreateReader()
                    Select Case myItem.Name
                        Case "data"
                            ' Each element of data is one infection, read into fresh local values
                            ' so one threat's fields never leak into the next.
                            Dim objects = JArray.Parse(myItem.Value.ToString)
                            For Each obj As JObject In objects
                                ''' Loop Each Threat
                                Dim myThreatData As List(Of JToken) = obj.Children.ToList()
                                Dim ThreatID As String = ""
                                Dim fileName As String = ""
                                Dim threatName As String = ""
                                Dim detectionTime As String = ""
                                Dim infectionType As String = ""
                                Dim detectionSource As String = ""
                                Dim actionType As String = ""
                                For Each myThreat As JProperty In myThreatData
                                    myThreat.CreateReader()
                                    Select Case myThreat.Name
                                        Case "id"
                                            ThreatID = myThreat.Value.ToString
                                        Case "fileName"
                                            fileName = myThreat.Value.ToString
                                        Case "threatName"
                                            threatName = myThreat.Value.ToString
                                        Case "detectionTime"
                                            detectionTime = myThreat.Value.ToString
                                        Case "infectionType"
                                            infectionType = myThreat.Value.ToString
                                        Case "detectionSource"
                                            detectionSource = myThreat.Value.ToString
                                        Case "actionType"
                                            actionType = myThreat.Value.ToString
                                    End Select
                                Next
                                ' INSERT IGNORE skips an infection that collides with an existing
                                ' unique key, so fetching again does not fail on infections that
                                ' are already stored.
                                Dim UpdateSQL As String = $"INSERT IGNORE INTO plugin_velraren_av_threats (`DeviceID`,`ThreatID`,`FileName`, `ThreatName`, `DetectionTime`, `InfectionType`, `ActionType`, `DetectionSource`) Values('{SqlText(DeviceID)}','{SqlText(ThreatID)}','{SqlText(fileName)}','{SqlText(threatName)}','{SqlText(detectionTime)}','{SqlText(infectionType)}','{SqlText(actionType)}','{SqlText(detectionSource)}') ;"
                                myICC.SetSQL(UpdateSQL)
                                tempResponse = tempResponse & $"{vbCrLf}Parsing Device Data -> ID = [{ThreatID}]{vbCrLf}FileName = [{fileName}]{vbCrLf}ThreatName = [{threatName}]{vbCrLf}DectectionTime = [{detectionTime}]{vbCrLf}InfectionType = [{infectionType}]{vbCrLf}DetectionSource = [{detectionSource}]{vbCrLf}ActionType = [{actionType}]{vbCrLf}{vbCrLf}{vbCrLf}"
                            Next
                        Case "returnedCount"
                            ' Returns the number of items in the data array.
                            returnCount = myItem.Value.ToString
                        Case "countByFilter"
                            ' Returns the maximal number of available items after applying filter criteria.
                            returnByCount = myItem.Value.ToString
                        Case "totalCount"
                            ' Returns the maximal number of available items (not filtered).
                            returnTotal = myItem.Value.ToString
                        Case "customData"
                            ' Returns the value of the customData request parameter.
                            returnCustom = myItem.Value.ToString
                    End Select
                Next
                tempResponse = tempResponse & $"ReturnedCount = [{returnCount}]{vbCrLf}CountByFilter = [{returnByCount}]{vbCrLf}TotalCount = [{returnTotal}]{vbCrLf}CustomData = [{returnCustom}]{vbCrLf}{vbCrLf}"
                ' The threat and chest methods share one counts row per device. Each upsert sets
                ' only its own three columns plus LastScanDate, so a later PostDeviceChest leaves
                ' these threat counts in place. A count property missing from the response is
                ' stored as empty text.
                Dim CountSQL As String = $"INSERT INTO plugin_velraren_av_counts (`DeviceID`,`Threat_ReturnCount`,`Threat_CountByFilter`,`Threat_TotalCount`,`LastScanDate`) Values('{SqlText(DeviceID)}','{SqlText(returnCount)}','{SqlText(returnByCount)}','{SqlText(returnTotal)}', NOW()) ON DUPLICATE KEY UPDATE `Threat_ReturnCount` = Values(`Threat_ReturnCount`), `Threat_CountByFilter` = Values(`Threat_CountByFilter`), `Threat_TotalCount` = Values(`Threat_TotalCount`), `LastScanDate` = NOW();"
                myICC.SetSQL(CountSQL)
                oWebStreamReader.Close()
                oWebStream.Close()
                oResponse.Close()
                ' The success text is "Success " followed by a line break, not "Success -> " as in
                ' PostDeviceStatus.
                Return "Success " & vbCrLf & tempResponse
            Else
                Return "Failed -> " & ServerResponse
            End If
        Catch tErr As WebException
            If tErr.Status = Net.WebExceptionStatus.ProtocolError Then
                Return $"Status Code : {CType(tErr.Response, HttpWebResponse).StatusCode}  > {CType(tErr.Response, HttpWebResponse).StatusDescription}"
            Else
                Return $"Failed {tErr.Message}"
            End If
        Catch ex As Exception
            Return $"Failed {ex.Message}"
        End Try

    End Function

#End Region

#Region "All - Update Device Chest"

    ' [POST] Virus Chest | Command Center API https://developer.velraren.com/docs/managed-workplace/api/public_post_rest_multitenancy_tenant_threat_device_virus_chest/
    Function PostDeviceChest(myICC As LabTech.Interfaces.IControlCenter, ByRef ClientID As String, ByRef Company_ID As String, DeviceID As String, Access_Token As String)
        ' Fetches one device's virus-chest entries, stores each one in plugin_velraren_av_chest,
        ' then upserts the chest counts in plugin_velraren_av_counts. The request and parsing
        ' follow PostDeviceThreats, with location, addedTime, status and statusChangedTime in
        ' place of the infection fields.
        Try
            Dim tempResponse As String = ""
            Dim DataCenterAddress As String = myICC.GetSQL("SELECT `Value` FROM plugin_velraren_properties WHERE `Name` = 'DataCenterAddress'") & ""
            If DataCenterAddress = String.Empty Then
                Return "Failed - Missing DataCenterAddress property"
            End If
            ' The path ends in virus-chest instead of infections; everything else in the URL
            ' matches PostDeviceThreats.
            Dim myRequest As HttpWebRequest = WebRequest.Create($"{DataCenterAddress}/company/{Company_ID}/threat/device/{DeviceID}/virus-chest")
            myRequest.Method = "POST"
            myRequest.UserAgent = "api-cwa-client"
            myRequest.Headers.Add("Authorization", "Bearer " & Access_Token)
            ''' ADD JSON Body
            Dim postData As String = "{}"
            myRequest.ContentType = "application/json"
            Dim byteArray() As Byte = Encoding.ASCII.GetBytes(postData)
            myRequest.ContentLength = byteArray.Length
            myRequest.GetRequestStream().Write(byteArray, 0, byteArray.Length)
            ''' Write Request
            Dim oResponse As HttpWebResponse = myRequest.GetResponse()
            Dim oWebStream As Stream = oResponse.GetResponseStream()
            Dim oWebStreamReader As New StreamReader(oWebStream)
            Dim ServerResponse = oWebStreamReader.ReadToEnd
            oResponse.Close()
            Dim returnCount As String = ""
            Dim returnByCount As String = ""
            Dim returnTotal As String = ""
            Dim returnCustom As String = ""
            If ServerResponse = "0" Then
                Return "Failed Logon"
            End If
            ' As with threats, the counts are upserted even when data is an empty array.
            If ServerResponse.Contains("data") Then
                Dim myResponseData As List(Of JToken) = JObject.Parse(ServerResponse).Children.ToList
                For Each myItem As JProperty In myResponseData
                    myItem.CreateReader()
                    Select Case myItem.Name
                        Case "data"
                            ' Each element of data is one chest entry, and all seven of its fields
                            ' start empty for every entry.
                            Dim objects = JArray.Parse(myItem.Value.ToString)
                            For Each obj As JObject In objects
                                ''' Loop Each Threat
                                Dim myChestData As List(Of JToken) = obj.Children.ToList()
                                Dim ThreatID As String = ""
                                Dim fileName As String = ""
                                Dim threatName As String = ""
                                Dim addedTime As String = ""
                                Dim status As String = ""
                                Dim statusChangedTime As String = ""
                                Dim location As String = ""
                                For Each myChestItem As JProperty In myChestData
                                    myChestItem.CreateReader()
                                    Select Case myChestItem.Name
                                        Case "id"
                                            ThreatID = myChestItem.Value.ToString
                                        Case "fileName"
                                            fileName = myChestItem.Value.ToString
                                        Case "location"
                                            location = myChestItem.Value.ToString
                                        Case "threatName"
                                            threatName = myChestItem.Value.ToString
                                        Case "addedTime"
                                            addedTime = myChestItem.Value.ToString
                                        Case "status"
                                            status = myChestItem.Value.ToString
                                        Case "statusChangedTime"
                                            statusChangedTime = myChestItem.Value.ToString
                                    End Select
                                Next
                                ' Because ON DUPLICATE KEY UPDATE is present, an entry whose key
                                ' already exists has its Status and StatusChangedTime refreshed
                                ' instead of being skipped. Its other columns keep the values from
                                ' the first insert.
                                Dim UpdateSQL As String = $"INSERT IGNORE INTO plugin_velraren_av_chest (`DeviceID`,`ThreatID`,`FileName`,`Location`,`ThreatName`, `AddedTime`, `Status`, `StatusChangedTime`) Values('{SqlText(DeviceID)}','{SqlText(ThreatID)}','{SqlText(fileName)}','{SqlText(location)}','{SqlText(threatName)}','{SqlText(addedTime)}','{SqlText(status)}','{SqlText(statusChangedTime)}') ON DUPLICATE KEY UPDATE `Status` = Values(`Status`), `StatusChangedTime` = Values(`StatusChangedTime`);"
                                myICC.SetSQL(UpdateSQL)
                                tempResponse = tempResponse & $"{vbCrLf}Parsing Device Data -> ID = [{ThreatID}]{vbCrLf}Filename = [{fileName}]{vbCrLf}Location = [{location}]{vbCrLf}ThreatName = [{threatName}]{vbCrLf}AddedTime = [{addedTime}]{vbCrLf}Status = [{status}]{vbCrLf}StatusChageTime = [{statusChangedTime}]{vbCrLf}{vbCrLf}{vbCrLf}"
                            Next
                        Case "returnedCount"
                            ' Returns the number of items in the data array.
                            returnCount = myItem.Value.ToString
                        Case "countByFilter"
                            ' Returns the maximal number of available items after applying filter criteria.
                            returnByCount = myItem.Value.ToString
                        Case "totalCount"
                            ' Returns the maximal number of available items (not filtered).
                            returnTotal = myItem.Value.ToString
                        Case "customData"
                            ' Returns the value of the customData request parameter.
                            returnCustom = myItem.Value.ToString
                    End Select
                Next
                tempResponse = tempResponse & $"ReturnedCount = [{returnCount}]{vbCrLf}CountByFilter = [{returnByCount}]{vbCrLf}TotalCount = [{returnTotal}]{vbCrLf}CustomData = [{returnCustom}]{vbCrLf}{vbCrLf}"
                ' On a duplicate only the Chest_ columns and LastScanDate change, so threat counts
                ' written by PostDeviceThreats for the same device survive.
                Dim CountSQL As String = $"INSERT INTO plugin_velraren_av_counts (`DeviceID`,`Chest_ReturnCount`,`Chest_CountByFilter`,`Chest_TotalCount`,`LastScanDate`) Values('{SqlText(DeviceID)}','{SqlText(returnCount)}','{SqlText(returnByCount)}','{SqlText(returnTotal)}', NOW()) ON DUPLICATE KEY UPDATE `Chest_ReturnCount` = Values(`Chest_ReturnCount`), `Chest_CountByFilter` = Values(`Chest_CountByFilter`), `Chest_TotalCount` = Values(`Chest_TotalCount`), `LastScanDate` = NOW();"
                myICC.SetSQL(CountSQL)
                oWebStreamReader.Close()
                oWebStream.Close()
                oResponse.Close()
                Return "Success " & vbCrLf & tempResponse
            Else
                Return "Failed -> " & ServerResponse
            End If
        Catch tErr As WebException
            If tErr.Status = Net.WebExceptionStatus.ProtocolError Then
                Return $"Status Code : {CType(tErr.Response, HttpWebResponse).StatusCode}  > {CType(tErr.Response, HttpWebResponse).StatusDescription}"
            Else
                Return $"Failed {tErr.Message}"
            End If
        Catch ex As Exception
            Return $"Failed {ex.Message}"
        End Try

    End Function

#End Region

#Region "Single Update, Update Device Data Frm Velraren by DeviceID"
    ''' https://developer.velraren.com/docs/managed-workplace/api/public_post_device_list/
    Function PostDeviceStatusByID(myICC As LabTech.Interfaces.IControlCenter, ByRef ClientID As String, ByRef Company_ID As String, ByRef DeviceID As String, ByRef Access_Token As String)
        ' Fetches a single device by id and formats its fields and risk checks into the returned
        ' text. Unlike PostDeviceStatus, it writes nothing to the database, so no local row
        ' changes when it runs.
        Try
            Dim returnRiskResponse As String = ""
            Dim tempResponse As String = ""
            Dim DataCenterAddress As String = myICC.GetSQL("SELECT `Value` FROM plugin_velraren_properties WHERE `Name` = 'DataCenterAddress'") & ""
            If DataCenterAddress = String.Empty Then
                Return "Failed - Missing DataCenterAddress property"
            End If
            ' A GET to <DataCenterAddress>/company/<Company_ID>/device/<DeviceID> returns one
            ' device object rather than the data array that PostDeviceStatus reads.
            Dim myRequest As HttpWebRequest = WebRequest.Create($"{DataCenterAddress}/company/{Company_ID}/device/{DeviceID}")
            myRequest.Method = "GET"
            myRequest.UserAgent = "api-cwa-client"
            myRequest.Headers.Add("Authorization", "Bearer " & Access_Token)
            myRequest.ContentType = "application/json"
            Dim oResponse As HttpWebResponse = myRequest.GetResponse()
            Dim oWebStream As Stream = oResponse.GetResponseStream()
            Dim oWebStreamReader As New StreamReader(oWebStream)
            Dim ServerResponse = oWebStreamReader.ReadToEnd
            oResponse.Close()
            ' Only an exact "0" means a failed logon; otherwise the body must contain the text id
            ' to be parsed.
            If ServerResponse = "0" Then
                Return "Failed Logon"
            ElseIf ServerResponse.Contains("id") = True Then
                ''' Loops each installer object
                Dim myDeviceData As List(Of JToken) = JObject.Parse(ServerResponse).Children.ToList
                ' DeviceIDTemp holds the id taken from the response, and the ByRef DeviceID
                ' argument is left untouched.
                Dim DeviceIDTemp As String = ""
                Dim GroupID As String = ""
                Dim GroupName As String = ""
                Dim PolicyID As String = ""
                Dim PolicyName As String = ""
                Dim Status As String = ""
                Dim Health As String = ""
                Dim Name As String = ""
                Dim Platform As String = ""
                Dim StateOfConnection As String = ""
                Dim AV_Version As String = ""
                Dim VPS As String = ""
                Dim Agent_Version As String = ""
                For Each myDevice As JProperty In myDeviceData
                    myDevice.CreateReader()
                    Select Case myDevice.Name
                        Case "id"
                            DeviceIDTemp = myDevice.Value.ToString
                        Case "groupId"
                            GroupID = myDevice.Value.ToString
                        Case "groupName"
                            GroupName = myDevice.Value.ToString
                        Case "policyId"
                            PolicyID = myDevice.Value.ToString
                        Case "policyName"
                            PolicyName = myDevice.Value.ToString
                        Case "status"
                            Status = myDevice.Value.ToString
                        Case "health"
                            Health = myDevice.Value.ToString
                        Case "name"
                            Name = myDevice.Value.ToString
                        Case "platform"
                            Platform = myDevice.Value.ToString
                        Case "stateOfConnection"
                            StateOfConnection = myDevice.Value.ToString
                        Case "av"
                            ' A null av value prints as empty text and is skipped. Otherwise only
                            ' version.program and version.vps are kept.
                            If (Not myDevice.Value.ToString = "") Then
                                Dim AVData As List(Of JToken) = JObject.Parse(myDevice.Value.ToString).Children.ToList
                                For Each av As JProperty In AVData
                                    av.CreateReader()
                                    Select Case av.Name
                                        Case "version"
                                            If (Not av.Value.ToString = "") Then
                                                Dim AVVersionData As List(Of JToken) = JObject.Parse(av.Value.ToString).Children.ToList
                                                For Each avv As JProperty In AVVersionData
                                                    avv.CreateReader()
                                                    Select Case avv.Name
                                                        Case "program"
                                                            AV_Version = avv.Value.ToString
                                                        Case "vps"
                                                            VPS = avv.Value.ToString
                                                    End Select
                                                Next
                                            End If
                                    End Select
                                Next
                            End If
                        Case "agent"
                            If (Not myDevice.Value.ToString = "") Then
                                Dim AgentData As List(Of JToken) = JObject.Parse(myDevice.Value.ToString).Children.ToList
                                For Each agent As JProperty In AgentData
                                    agent.CreateReader()
                                    Select Case agent.Name
                                        Case "version"
                                            Agent_Version = agent.Value.ToString
                                    End Select
                                Next
                            End If
                        ' As in PostDeviceStatus, risk checks are listed only when id appeared
                        ' earlier in the object. There is no inner Try here, so a malformed
                        ' riskChecks value makes the whole call return Failed.
                        Case "riskChecks"
                            ''' RISK CHECKS PROCESS HERE by DEVICEID FROM Command Center
                            If (Not DeviceIDTemp = String.Empty) AndAlso (Not myDevice.Value.ToString = "") Then
                                ''' Start Compiling Risk Check Log Entry
                                returnRiskResponse = returnRiskResponse & $"{vbCrLf}Risk Checks for [{DeviceIDTemp}]{vbCrLf}{vbCrLf}"
                                ' Each risk check adds one indented block to returnRiskResponse,
                                ' and nothing is deleted or inserted.
                                Dim RiskData = JArray.Parse(myDevice.Value.ToString)
                                For Each obj As JObject In RiskData
                                    Dim RiskType As String = ""
                                    Dim EventCount As String = ""
                                    Dim Muted As String = ""
                                    Dim Pending As String = ""
                                    Dim CreatedDate As String = ""
                                    Dim Severity As String = ""
                                    Dim Service As String = ""
                                    Dim myRiskCheckData As List(Of JToken) = obj.Children.ToList()
                                    For Each myRiskCheck As JProperty In myRiskCheckData
                                        myRiskCheck.CreateReader()
                                        Select Case myRiskCheck.Name
                                            Case "type"
                                                RiskType = myRiskCheck.Value.ToString
                                            Case "eventCount"
                                                EventCount = myRiskCheck.Value.ToString
                                            Case "muted"
                                                Muted = myRiskCheck.Value.ToString
                                            Case "pending"
                                                Pending = myRiskCheck.Value.ToString
                                            Case "createdAt"
                                                CreatedDate = myRiskCheck.Value.ToString
                                            Case "severity"
                                                Severity = myRiskCheck.Value.ToString
                                            Case "service"
                                                Service = myRiskCheck.Value.ToString
                                        End Select
                                    Next
                                    ''' Add other device data for LOG
                                    returnRiskResponse = returnRiskResponse & $"   DeviceID = {DeviceIDTemp}{vbCrLf}   Type = {RiskType}{vbCrLf}   EventCount = {EventCount}{vbCrLf}   Muted = {Muted}{vbCrLf}   Pending = {Pending}{vbCrLf}   CreatedDate = {CreatedDate}{vbCrLf}   Severity = {Severity}{vbCrLf}   Service = {Service}{vbCrLf}{vbCrLf}"
                                    ''' LOG END
                                Next
                            End If
                    End Select
                Next
                ' The device summary is written first and the risk-check text is appended after
                ' it, even though the risk checks were parsed during the property loop.
                tempResponse = tempResponse & $"{vbCrLf}{vbCrLf}Parsing Device Data for ID = [{DeviceIDTemp}]{vbCrLf}{vbCrLf}     GroupID = [{GroupID}]{vbCrLf}     GroupName = [{GroupName}]{vbCrLf}     PolicyID = [{PolicyID}]{vbCrLf}    PolicyName = [{PolicyName}]{vbCrLf}     Status = [{Status}]{vbCrLf}     Health = [{Health}]{vbCrLf}     Name = [{Name}]{vbCrLf}     Programs = [{AV_Version}]{vbCrLf}     AVVPS = [{VPS}]{vbCrLf}     Platform = {Platform}{vbCrLf}     Agent_Version={Agent_Version}{vbCrLf}{vbCrLf}"
                tempResponse = tempResponse & returnRiskResponse
            Else
                ' A body without the text id is returned after Failed ->. The check is a substring
                ' test, so id anywhere in the text lets the body through to parsing.
                Return "Failed -> " & ServerResponse
            End If
            oWebStreamReader.Close()
            oWebStream.Close()
            oResponse.Close()
            ' The result is Success -> followed by the device summary and then its risk checks.
            Return "Success -> " & tempResponse
        Catch tErr As WebException
            If tErr.Status = Net.WebExceptionStatus.ProtocolError Then
                Return $"Status Code : {CType(tErr.Response, HttpWebResponse).StatusCode}  > {CType(tErr.Response, HttpWebResponse).StatusDescription}"
            Else
                Return $"Failed {tErr.Message}"
            End If
        Catch ex As Exception
            Return $"Failed {ex.Message}"
        End Try
    End Function

#End Region
#End Region

End Class
