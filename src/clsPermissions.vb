Imports LabTech.Interfaces

''' <summary>
''' Runs the plug-in's database setup on Initialize and gives the same table permissions to every
''' caller. Every setup step checks first, so it can run again on each start.
''' </summary>
Public Class clsPermissions
    Implements IPermissions
    ''' <summary>
    ''' Initialize sets this and Decommision clears it. DoInitialSetup and the Catch in
    ''' GetPermissionSet both call through it, so both depend on Initialize having run first.
    ''' </summary>
    Private objHost As IControlCenter

    ''' <summary>
    ''' Steps run in order inside one Try. The first exception is logged and every later step is
    ''' skipped, including the script install.
    ''' </summary>
    Private Sub DoInitialSetup()
        Try
            ' A "-9999" result is taken to mean the table does not exist. Any other value,
            ' including Nothing, skips creation. An existing table is never altered, so a changed
            ' CREATE text reaches only new installs.
            Dim strName As String = objHost.GetSQL("SHOW TABLES LIKE 'plugin_velraren_properties';")
            ' When the table exists, a result equal to its name, such as
            ' 'plugin_velraren_properties', fails the "-9999" test. The CREATE and the default
            ' rows are then skipped together.
            If strName IsNot Nothing AndAlso strName = "-9999" Then
                ' Name is the primary key, so each setting is one row looked up by its name. Value
                ' may be NULL, and every value is stored as text, including numeric flags.
                Dim script As String = "CREATE TABLE `plugin_velraren_properties` (`Name` varchar(254) NOT NULL,`Value` varchar(254) DEFAULT NULL,PRIMARY KEY (`Name`)) ENGINE=InnoDB DEFAULT CHARSET=utf8;"

                ' Nothing here checks whether the CREATE worked. The INSERT below runs next either
                ' way, and only an exception thrown by SetSQL reaches the Catch.
                objHost.SetSQL(script)

                ' The defaults are written only in the same run that creates the table. INSERT
                ' IGNORE skips any Name already present, because Name is the primary key.
                script = "INSERT IGNORE INTO `plugin_velraren_properties` VALUES ('WebPortalURL','https://business.velraren.com'),('AuthorizationServer','https://business-auth-prod.ff.velraren.com'),('AVProduct','EDITION_3'),('BusinessType','SMB'),('CMDSPEED','0'),('CompanyListServer','https://api-business.velraren.com'),('CompanyType','MSP'),('CountryCode','en-US'),('DEBUG','0'),('Grant_Type','client_credentials'),('Scope','cwa'),('AutoUpdate','1');"

                ' The VALUES list has no column list, so each pair depends on the table's column
                ' order of Name then Value. Twelve settings are written, with flags stored as the
                ' strings '0' or '1'.
                objHost.SetSQL(script)
            End If

            ' Each table is checked and created on its own, so a table that was dropped is
            ' recreated on the next start without touching the others.
            strName = objHost.GetSQL("SHOW TABLES LIKE 'plugin_velraren_clients';")
            If strName IsNot Nothing AndAlso strName = "-9999" Then
                ' ClientID is the key, so there is one row per client. The two AutoInstall columns
                ' default to 0, so a row inserted without them reads as off rather than NULL.
                Dim script As String = "CREATE TABLE `plugin_velraren_clients` (  `ClientID` int(11) NOT NULL,  `Company_ID` varchar(245) DEFAULT NULL,  `Company_Name` varchar(245) DEFAULT NULL,  `Direct_Account` varchar(245) DEFAULT NULL,  `InstallDate` datetime DEFAULT NULL,  `CancelDate` datetime DEFAULT NULL,  `WinInstallerArguments` varchar(255) DEFAULT NULL,  `WinInstallerURL` varchar(245) DEFAULT NULL,  `WinSvrInstallerArguments` varchar(255) DEFAULT NULL,  `WinSvrInstallerURL` varchar(245) DEFAULT NULL,  `MacInstallerArguments` varchar(255) DEFAULT NULL,  `MacInstallerURL` varchar(245) DEFAULT NULL,  `LastUpdate` datetime DEFAULT NULL,  `Device_Safe` int(5) DEFAULT NULL,  `Device_Warn` int(5) DEFAULT NULL,  `Device_Severe` int(5) DEFAULT NULL,  `Edition` varchar(45) DEFAULT NULL,  `Used_Seats` int(5) DEFAULT NULL,  `Max_Seats` int(5) DEFAULT NULL,  `Trial` varchar(6) DEFAULT NULL,  `Expired` varchar(6) DEFAULT NULL,  `Expired_Date` datetime DEFAULT NULL,  `Service` varchar(45) DEFAULT NULL,  `Partner` varchar(6) DEFAULT NULL,  `CompanyType` varchar(45) DEFAULT NULL,  `Role` varchar(45) DEFAULT NULL,  `DevicesNumber` int(6) DEFAULT NULL,  `LastLogin` datetime DEFAULT NULL,  `AutoInstallServers` int(2) DEFAULT '0',  `AutoInstallWorkstation` int(2) DEFAULT '0',  PRIMARY KEY (`ClientID`)) ENGINE=InnoDB DEFAULT CHARSET=utf8;"

                objHost.SetSQL(script)
            End If

            ' This uses its own variable, but the "-9999" test is the same as for the tables
            ' above.
            Dim str As String = objHost.GetSQL("SHOW TABLES LIKE 'plugin_velraren_agents';")
            If str IsNot Nothing AndAlso str = "-9999" Then
                ' One row per ComputerID. The ClientID column holds the matching key from
                ' plugin_velraren_clients, but no foreign key is declared, so the database does
                ' not enforce the link.
                Dim script As String = "CREATE TABLE `plugin_velraren_agents` (  `ComputerID` int(11) NOT NULL,  `ClientID` int(6) DEFAULT NULL,  `DeviceID` varchar(45) DEFAULT NULL,  `Registration` datetime DEFAULT NULL,  `LastSeen` datetime DEFAULT NULL,  `CompanyID` varchar(145) DEFAULT NULL,  `InstallDate` datetime DEFAULT NULL,  `GroupID` varchar(145) DEFAULT NULL,  `GroupName` varchar(145) DEFAULT NULL,  `PolicyID` varchar(145) DEFAULT NULL,  `PolicyName` varchar(145) DEFAULT NULL,  `Platform` varchar(15) DEFAULT NULL,  `Status` varchar(45) DEFAULT NULL,  `Health` varchar(45) DEFAULT NULL,  `Label` varchar(145) DEFAULT NULL,  `Name` varchar(45) DEFAULT NULL,  `Domain` varchar(45) DEFAULT NULL,  `Agent_Version` varchar(45) DEFAULT NULL,  `AV_Version_Program` varchar(45) DEFAULT NULL,  `AV_Version_VPS` varchar(45) DEFAULT NULL,  `AV_OverridePolicyComponets` varchar(6) DEFAULT NULL,  `AV_PassiveModeIsActive` varchar(6) DEFAULT NULL,  `StateOfConnection` varchar(45) DEFAULT NULL,  `StateOfSession` varchar(45) DEFAULT NULL,  `LastRemoteConnection` datetime DEFAULT NULL,  `Risk_Type` varchar(45) DEFAULT NULL,  `Risk_EventCount` int(8) DEFAULT NULL,  `Risk_MutedUntil` datetime DEFAULT NULL,  `Risk_Muted` varchar(6) DEFAULT NULL,  `Risk_Pending` varchar(6) DEFAULT NULL,  `Risk_CreatedAt` datetime DEFAULT NULL,  `Risk_Severity` varchar(45) DEFAULT NULL,  `Risk_Service` varchar(45) DEFAULT NULL,  `Products_Edition` varchar(45) DEFAULT NULL,  `Products_Type` varchar(45) DEFAULT NULL,  `Products_Status` varchar(45) DEFAULT NULL,  `Products_Health` varchar(45) DEFAULT NULL,  `Session_ID` varchar(45) DEFAULT NULL,  `Session_State` varchar(45) DEFAULT NULL,  `Session_Created` int(6) DEFAULT NULL,  `Session_Connected` int(6) DEFAULT NULL,  `Session_Duration` varchar(45) DEFAULT NULL,  `Session_IsLCode` varchar(45) DEFAULT NULL,  `ReturendCount` int(11) DEFAULT NULL,  `CountByFilter` int(11) DEFAULT NULL,  `TotalCount` int(11) DEFAULT NULL,  `CustomData_Prop1` varchar(45) DEFAULT NULL,  `CustomData_Prop2` varchar(45) DEFAULT NULL,  `CustomData_Prop3` varchar(45) DEFAULT NULL,  `UninstallDate` datetime DEFAULT NULL,  `LastScanDate` datetime DEFAULT NULL,  PRIMARY KEY (`ComputerID`)) ENGINE=InnoDB DEFAULT CHARSET=utf8"

                objHost.SetSQL(script)
            End If

            Dim strThreats As String = objHost.GetSQL("SHOW TABLES LIKE 'plugin_velraren_av_threats';")
            ' Creation of this table depends only on its own SHOW TABLES result, the same as every
            ' other table here.
            If strThreats IsNot Nothing AndAlso strThreats = "-9999" Then
                ' The composite key (DeviceID, ThreatID) lets one device hold many threats but
                ' each threat only once. A second plain INSERT of the same pair fails with a
                ' duplicate-key error.
                Dim script As String = "CREATE TABLE `plugin_velraren_av_threats` (  `DeviceID` varchar(245) NOT NULL,  `ThreatID` varchar(245) NOT NULL,  `FileName` varchar(145) DEFAULT NULL,  `ThreatName` varchar(145) DEFAULT NULL,  `DetectionTime` datetime DEFAULT NULL,  `InfectionType` varchar(145) DEFAULT NULL,  `ActionType` varchar(145) DEFAULT NULL,  `DetectionSource` varchar(145) DEFAULT NULL,  PRIMARY KEY (`DeviceID`,`ThreatID`)) ENGINE=InnoDB DEFAULT CHARSET=utf8;"

                objHost.SetSQL(script)
            End If

            Dim strCounts As String = objHost.GetSQL("SHOW TABLES LIKE 'plugin_velraren_av_counts';")
            If strCounts IsNot Nothing AndAlso strCounts = "-9999" Then
                ' Keyed on DeviceID alone, so each device has a single row holding both its threat
                ' counts and its chest counts.
                Dim script As String = "CREATE TABLE `plugin_velraren_av_counts` (  `DeviceID` varchar(245) NOT NULL,  `Threat_ReturnCount` int(5) DEFAULT NULL,  `Threat_CountByFilter` int(5) DEFAULT NULL,  `Threat_TotalCount` int(5) DEFAULT NULL,  `Chest_ReturnCount` int(5) DEFAULT NULL,  `Chest_CountByFilter` int(5) DEFAULT NULL,  `Chest_TotalCount` int(5) DEFAULT NULL,  `LastScanDate` datetime DEFAULT NULL,  PRIMARY KEY (`DeviceID`)) ENGINE=InnoDB DEFAULT CHARSET=utf8;"

                objHost.SetSQL(script)
            End If

            Dim strChest As String = objHost.GetSQL("SHOW TABLES LIKE 'plugin_velraren_av_chest';")
            If strChest IsNot Nothing AndAlso strChest = "-9999" Then
                ' Uses the same (DeviceID, ThreatID) key shape as plugin_velraren_av_threats, so a
                ' threat ID can appear in both tables for one device.
                Dim script As String = "CREATE TABLE `plugin_velraren_av_chest` (  `DeviceID` varchar(245) NOT NULL,  `ThreatID` varchar(245) NOT NULL,  `FileName` varchar(145) DEFAULT NULL,  `Location` varchar(145) DEFAULT NULL,  `ThreatName` varchar(145) DEFAULT NULL,  `AddedTime` datetime DEFAULT NULL,  `Status` varchar(45) DEFAULT NULL,  `StatusChangedTime` datetime DEFAULT NULL,  PRIMARY KEY (`DeviceID`,`ThreatID`)) ENGINE=InnoDB DEFAULT CHARSET=utf8;"

                objHost.SetSQL(script)
            End If

            Dim strRiskChecks As String = objHost.GetSQL("SHOW TABLES LIKE 'plugin_velraren_risk_checks';")
            If strRiskChecks IsNot Nothing AndAlso strRiskChecks = "-9999" Then
                ' The key (DeviceID, Type) allows at most one row per check type per device.
                ' CreatedDate is varchar rather than datetime, so its value is kept as text.
                Dim script As String = "CREATE TABLE `plugin_velraren_risk_checks` (  `DeviceID` varchar(145) NOT NULL,  `Type` varchar(145) NOT NULL,  `EventCount` int(5) DEFAULT NULL,  `Muted` varchar(45) DEFAULT NULL,  `Pending` varchar(45) DEFAULT NULL,  `CreatedDate` varchar(45) DEFAULT NULL,  `Severity` varchar(45) DEFAULT NULL,  `Service` varchar(45) DEFAULT NULL,  PRIMARY KEY (`DeviceID`,`Type`)) ENGINE=InnoDB DEFAULT CHARSET=utf8;"

                objHost.SetSQL(script)
            End If

            ' Integer.Parse needs a numeric count. A non-numeric result throws, and the Catch
            ' below then skips the script install.
            If Integer.Parse(objHost.GetSQL("SELECT count(ClassID) FROM userclasses Where Name = 'VelrarenBusiness'")) = 0 Then
                ' This runs only when the count is 0, so restarts never add a second user class
                ' with this name. The class starts with Permissions '0'.
                Dim script As String = "INSERT INTO userclasses (`Name`,`Permissions`) Values ('VelrarenBusiness','0')"

                objHost.SetSQL(script)
            End If

            ' Holds one 17-value tuple whose order matches the 17 columns named in both INSERT
            ' statements below. The first install and the replacement therefore write the same
            ' row. VB does not treat the \r\n inside the notes as escapes, so those characters
            ' reach MySQL, where default string escaping turns them into line breaks.
            Dim scriptSettings = "(8,'Velraren Business Maintenance','This is a function script used to facilitate the maintenance at the agent level for the Velraren Business Software.\r\n\r\n\r\nCreated by: vendor.example\r\nAuthor: Sample Author\r\nCreated date 07/20/2020\r\nVersion: 1.0.0.2\r\nLastUpdate: 08/04/2020','0,','0,',1,0,0,1,_binary 'H4sIAAAAAAAEAFWPwQrCMBBE74L/kA9oSFIbTMuSi4ogCqLiPSZbCEha0gbs32uLQj0sy8zsG1g4eouhw63pjYbb0KIWwKYNlxQ2TQo9Rs2BzRTsXq2PI4P61ARnhowc0nMgOc8+k3OyqvKykoKcT8Bmx3C10bf9HWPnmzC2/hvffJ+809IWtStrS60pkQqBhir1UJRjbaRyhVwL++MnANj8l+XiDVD9VRfbAAAA',_binary 'H4sIAAAAAAAEAO1dbW/aSBD+ftL9h1WlXFOplJiXhKQJwgUnRSUQYUJ0upySxV6IdcbO+SVpdLr/fmtjwDh4gcXL2rlUqsruGsd+dmZ25pmZ9FRWLO3RaUAHVn/9BYDTydj2B3go/XQs6K2ea0hXbZCfLlxBC46Rg6zQ3IVuDqAempjcrI8v0kyjKpzmFycWrrpwNbVaVkpD9Xio5BR4jHKCgGCuUhlUcgdoCMsVtVQ+EpTpXfwv+M+cDz90cDvZQY+ztxAVJ3iA4FMwf+4a/riJf/JpPjQKv6RQrV82TvPB5/BKoVoI5gsL88Vqsy33xFYrWC0urJYiIJZDeJmWUz3A7+P9G8zVTcPRDBd587PPwVrHbmljzf/K9GOw0jRUZDjQf1m8Gh6GIZujRICtQICtUCgSgBOKx5XyYUHwtrMSu51Lkd1TdA0/sqbuxUC8p5jjRxcL4PySZHAWUonzAQnmOAyvdHekGV1ku7pjxwHZNGwH6jqyrrt0AitkSWCPSEAugSKKaSUGxXOo6Uhdjl/15FxstqRGr3Mh9ea3LhFRLbyjWqzmjvGfBEEtZglUsm0dDArqcFCu5JTBsZI221rKFM47sK2iNbKpkCxnCcn1zEAIC27W9fAdVgbm9ShLqGLnlOTzWwg6CEAAR/jHA/zXegGaARRoI2AaCGg2MEzHm1JxeDTA08vBj+h3MTJepf+VTEF6VCBAKkstqd4DdXy2QOPlrtkAQ8scg0ffkN7BJ2g7d5OTyQY336WuBOr+CF94Bj7OD62PTIA+zhLQdEeW/bdu+edV3HE13xq6QCBToevhEcmqtmWp2wPNi3YHy2Gz3euA+wVB9c2CfQ/276dCev/5vh64TbMBBtP/3IZjdP8J9MXWtSTvh2X588ews4WHtfkm1MKrBr7F3sdPTGRfiAvhUhkLC+USYef2sDv2pKiatZcXvZ365tqageyYo3Fb4OKitFQCVyAdeLIDLQepQMaeFj7wArcCmEPgwwjEPpDNofMMLTYHnZCp2IzsPPhYghvNUM1nG3i+gYodBR9QRnKYqYBLIGFXC9MFtbijLEbJ8xPjPAiGEyt9ZyPHfbwzDR1PfkE/Uczpd0B36FFEaMIREftC6jyHreAGtYUYpUaOlcU+3TZQRHQct8F73JUqIPZj5H9ba0ERp/HEag1bewmVndhZinDMO9h4GVqBkNaKvGqhetJp1zttudOShOUquilYFCHVCrCKvLyjtjkN+nVzNPLFzDF9qbuqA8W1LPxM+ssXJkJXoAirOOIokICMCt220FDknnhCQ7Rkr/UvYTmiSCnxBGtrLzHvjB8nLkpOm16eqO9XoIhZViB6yNTpIEG6DK0Y1+11Qsk0bBPHje54gKwYdmlTaaUIaThiS+To9+wHpEe4t01SH+4s5n7F0l+KdbEflJtMGPv1sss0UQs/dD07H4tumY21zFSKiBjWHcSI3PcfrctbuXPeuxG70q3YF+XejOO5lb+Brotfc4xuPeoHWU+agsA3S1NHeHEyDIyD/z6TTGiMEIv9oOaLzswmH69wS9dFkYjuSXGzA6p6MtN+qdvtdNdTfpoohh+eRKL++qoh9iSwhJsHNnLAtRGcZQ0vm3cG2tet1ucpuTmd69zsf5pmnGYMPjhbZOa/srEy2Uo7EQNxV1GQbQ9dXX8BHnI6cubx+AKRbLMkkouZykLtMloqZqpSb0WwtNTuJSxJmarBIyrntQEHOgKOCUbYKnalix/S7+AJ6i4CQ9MKJ3dmmZ+hqavI+jIbj+ELeIBP+At+MQ4brqOYeBaIKTO5S+VNPMXDj7NdXluUsCRlqnKOqLyT6rep8mLAgKey1sgd+37OGfht5HwFf4AaXroTuxdyDfzJBtPEY6I3o52Jl75x1M5YTiFhacpUbds6GjpxcGelE4afIHjWnAeQ81X0H7DABIF/2eCaeEzxVrS0lHhosC0yRVoeYfOetK502elLcen16klknUwhpC7G2iGQcl1sf+/IvTggI+tkIFMXkpGAJNrAujkeQ0MFkmVh9yQHXOMvw3w2PCrAn8f+CcaalWuSulCNhONOPZNMAUN2TCImKlkJSl0JHT1Qy+oPsT4yLY1JXbhFbcgilbAzCnl3tbCpC7OIWLJMPV1Z5gh/oaFZSHFM6yXmSJ7T/JELN0s0pa8ujtqtiUUkuhPHsSk7Md7FEfvX7SBAbDS762eekk88sQRYOCCZiQ+11xjXZK/21St6/QByLsjZmg7WLOaZ79hCJnUzAaapuOOH7yp3MsggkQ1wOL7eB7UIijXAqGOGpiaPoyRvVELL2FOI7TbiV0RLxI5vEW36ivaoVZpnES1NexFHHHcZIdI0D/GEhmsRLVW7D0ew0l9ES9W5w7YUkYholopoqTp9+GHLtYh2FtFsUEbLoB+IJb6JVtJxrJqj6SziR5DstCEmUxmuFUd5JJGScMLg7WRepoSlV1mpQMMLkx9M22EDW+KJFt5x7yJN7gHIJuylaRbiKHCJs7o+czMldM/94sK4BCveg+2IXKrmoZQyucvQSIjE9QzsRvwtVdtQegncBWhrt9B+qI/VCXu7Jmnr3WELvpamySithG3k9AEWclzLwCZ1xs3OwWJFyzLoFOJ9PM1pWYZHU/p+rUF6GVmalp13RjaZPp3/CSNL06jzv2Vkabp03hlZIqLp+7UGb4aRpWnjeWdk12dkadp+MsrItvDYj2D4E7LpawxKzVGeusagLU7y+LKvt94ZRO1hR3r3ZqVM6pR2mIfHYEk9GaM4OX0tQmnR12y1CK3U1yUMX8JV828njbKoqpNCQ+98NbDDuExdF9lDRppayla+ZZeamrpfFbCFphL83YTlKVNtLtlpui0l3v/yZvSUR2wwHQf/seV/phLxX+dyAAA=',1,'5c4fd9fc-ca9e-11ea-88b8-0efa58d4571c',0,'','admin@localhost','2020-08-05 10:54:09')"
            ' A count of 0 means the script is absent and gets a fresh insert. Any other count,
            ' such as 2 when there are duplicate rows, goes to the version check instead.
            If Integer.Parse(objHost.GetSQL("SELECT count(ScriptName) as Name FROM lt_scripts where ScriptName = 'Velraren Business Maintenance'")) = 0 Then
                ' The interpolated string appends the shared tuple directly after VALUES, so the
                ' column list and the tuple must stay in the same order.
                Dim script As String = $"INSERT INTO `lt_scripts` (`FolderId`,`ScriptName`,`ScriptNotes`,`Permission`,`EditPermission`,`ComputerScript`,`LocationScript`,`MaintenanceScript`,`FunctionScript`,`LicenseData`,`ScriptData`,`ScriptVersion`,`ScriptGuid`,`ScriptFlags`,`Parameters`,`Last_User`,`Last_Date`) VALUES {scriptSettings}"

                objHost.SetSQL(script)
            Else
                ' The version check reads the notes text rather than the ScriptVersion column, so
                ' ScriptVersion here is matched against whatever version text the notes contain.
                Dim strSearch As String = objHost.GetSQL("SELECT ScriptNotes FROM lt_scripts where ScriptName = 'Velraren Business Maintenance'")
                ' If(strSearch, "") turns a Nothing result into an empty string, so Contains does
                ' not throw. Contains is a case-sensitive substring test, so the row is kept
                ' whenever ScriptVersion appears anywhere in the notes.
                If Not If(strSearch, "").Contains(ScriptVersion) Then
                    ' The DELETE removes every row with this ScriptName before the single insert,
                    ' so duplicate rows collapse to one. Both statements go to the host in one
                    ' SetSQL call.
                    Dim script As String = $"DELETE FROM lt_scripts where ScriptName = 'Velraren Business Maintenance'; INSERT INTO `lt_scripts` (`FolderId`,`ScriptName`,`ScriptNotes`,`Permission`,`EditPermission`,`ComputerScript`,`LocationScript`,`MaintenanceScript`,`FunctionScript`,`LicenseData`,`ScriptData`,`ScriptVersion`,`ScriptGuid`,`ScriptFlags`,`Parameters`,`Last_User`,`Last_Date`) VALUES {scriptSettings}"

                    ' The DELETE and the INSERT share one call, so a replacement only happens when
                    ' the notes lacked ScriptVersion.
                    objHost.SetSQL(script)
                End If
            End If
        Catch ex As Exception
            ' Only the exception message is logged. The plug-in keeps loading with whatever tables
            ' were already created.
            objHost.LogMessage("DoInitialSetup Error:" & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Grants full access to each plug-in table. This list must name the same tables that
    ''' DoInitialSetup creates.
    ''' </summary>
    Public Function GetPermissionSet(UserID As Integer, IsSuperAdmin As Boolean, UserClasses As String) As Hashtable Implements IPermissions.GetPermissionSet
        ' Hashtable.Add throws on a duplicate key. The error is logged and the entries added so
        ' far are returned.
        Dim ht As New Hashtable
        Try
            ' Each key is a table name spelled exactly as in its CREATE statement. Each value
            ' lists the allowed SQL verbs as one comma-separated string with no spaces.
            ht.Add("plugin_velraren_clients", "SELECT,INSERT,UPDATE,DELETE")
            ht.Add("plugin_velraren_properties", "SELECT,INSERT,UPDATE,DELETE")
            ht.Add("plugin_velraren_agents", "SELECT,INSERT,UPDATE,DELETE")
            ht.Add("plugin_velraren_av_threats", "SELECT,INSERT,UPDATE,DELETE")
            ht.Add("plugin_velraren_av_counts", "SELECT,INSERT,UPDATE,DELETE")
            ht.Add("plugin_velraren_av_chest", "SELECT,INSERT,UPDATE,DELETE")
            ' There are seven entries, one for each table created in DoInitialSetup. Adding a
            ' table there also needs a line here, or callers get no rights on it.
            ht.Add("plugin_velraren_risk_checks", "SELECT,INSERT,UPDATE,DELETE")
        Catch ex As Exception
            ' Logging here goes through objHost, so this path depends on Initialize having set the
            ' host.
            objHost.LogMessage("GetPermissionSet Error:" & ex.Message)
        End Try
        Return ht
    End Function

    ''' <summary>
    ''' Setup runs on the same call, so Initialize returns only after every SQL step has finished or
    ''' failed. Setup errors are caught inside DoInitialSetup and never reach the host.
    ''' </summary>
    Public Sub Initialize(Host As IControlCenter) Implements IPermissions.Initialize
        ' The host must be stored before DoInitialSetup runs, because every setup step uses it.
        objHost = Host
        DoInitialSetup()
    End Sub

    ''' <summary>
    ''' Only the host reference is dropped. Tables, rows, the user class and the script all stay in
    ''' the database, so the next Initialize finds them and skips creating them.
    ''' </summary>
    Public Sub Decommision() Implements IPermissions.Decommision
        objHost = Nothing
    End Sub

    ''' <summary>
    ''' The value is rebuilt from mVersion on every read rather than stored.
    ''' </summary>
    Public ReadOnly Property Name() As String Implements IPermissions.Name
        Get
            ' mVersion.ToString gives "1", so the name reads "GalbeDex Permissions v1".
            Return "GalbeDex Permissions v" & mVersion.ToString
        End Get
    End Property
End Class
