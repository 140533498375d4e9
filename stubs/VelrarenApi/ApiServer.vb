' Stand-in for the antivirus cloud API and update server: an HTTP server on 127.0.0.1 that answers the
' calls GalbeDex makes from its own state, loaded from a JSON file at start.
Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Web
Imports Newtonsoft.Json.Linq

Public Class ApiServer

    Private ReadOnly listener As New HttpListener
    Private ReadOnly tokens As New HashSet(Of String)
    Private ReadOnly stateFile As String

    ''' <summary>The MSP account, API keys, devices by company name, companies and update.</summary>
    Public ReadOnly Property State As JObject
    Public ReadOnly Property Address As String

    ''' <summary>Serves the state in the file, and writes it back there when a company is added or deleted.</summary>
    Public Sub New(ByVal stateFile As String, ByVal port As Integer)
        Me.stateFile = stateFile
        State = JObject.Parse(File.ReadAllText(stateFile))
        If State("companies") Is Nothing Then State("companies") = New JArray
        Address = "http://127.0.0.1:" & port
        listener.Prefixes.Add(Address & "/")
    End Sub

    Public Sub Start()
        listener.Start()
        Dim loopThread As New Threading.Thread(AddressOf Serve) With {.IsBackground = True}
        loopThread.Start()
    End Sub

    Public Sub [Stop]()
        listener.Close()
    End Sub

    Private Sub Serve()
        While listener.IsListening
            Dim context As HttpListenerContext
            Try
                context = listener.GetContext()
            Catch ex As Exception
                Return
            End Try
            Dim status As Integer = 200
            Dim answer As String
            Try
                Dim body As String = New StreamReader(context.Request.InputStream).ReadToEnd()
                SyncLock State
                    answer = Handle(context.Request, body, status)
                End SyncLock
            Catch ex As Exception
                status = 500
                answer = New JObject From {{"error", ex.Message}}.ToString()
            End Try
            Dim bytes As Byte() = Encoding.UTF8.GetBytes(answer)
            context.Response.StatusCode = status
            context.Response.ContentLength64 = bytes.Length
            context.Response.OutputStream.Write(bytes, 0, bytes.Length)
            context.Response.Close()
        End While
    End Sub

    Private Shared Function Now() As String
        Return Date.Now.ToString("yyyy-MM-dd HH:mm:ss")
    End Function

    Private Shared Function Fail(ByRef status As Integer, ByVal code As Integer, ByVal message As String) As String
        status = code
        Return New JObject From {{"error", message}}.ToString()
    End Function

    Private Shared Function Page(ByVal items As IEnumerable(Of JToken)) As String
        Dim data As New JArray(items.ToArray())
        Return New JObject From {{"data", data}, {"returnedCount", data.Count}, {"countByFilter", data.Count}, {"totalCount", data.Count}}.ToString()
    End Function

    Private Function Company(ByVal id As String) As JObject
        Return State("companies").OfType(Of JObject)().FirstOrDefault(Function(c) c.Value(Of String)("id") = id)
    End Function

    ''' <summary>A device as the API answers it, without the threats and chest kept beside it.</summary>
    Private Shared Function DeviceView(ByVal device As JToken) As JObject
        Dim view As JObject = CType(device.DeepClone(), JObject)
        view.Remove("threats")
        view.Remove("chest")
        Return view
    End Function

    Private Function Handle(ByVal request As HttpListenerRequest, ByVal body As String, ByRef status As Integer) As String
        Dim path As String = request.Url.AbsolutePath.Trim("/"c)
        Dim seg As String() = path.Split("/"c)
        Dim method As String = request.HttpMethod

        If method = "POST" AndAlso path = "token" Then
            Dim form = HttpUtility.ParseQueryString(body)
            Dim known As Boolean = State("keys").Any(Function(k) k.Value(Of String)("clientId") = form("client_id") AndAlso k.Value(Of String)("clientSecret") = form("client_secret"))
            If Not known Then Return Fail(status, 401, "invalid_client")
            Dim token As String = Guid.NewGuid().ToString("N")
            ' Each token issued here stays valid for as long as the server runs and is never
            ' removed. Yet the answer gives expires_in 3600, which under OAuth 2.0 is the token's
            ' lifetime in seconds.
            tokens.Add(token)
            Return New JObject From {{"access_token", token}, {"token_type", "bearer"}, {"expires_in", 3600}, {"scope", form("scope")}}.ToString()
        End If
        If path = "api/Velraren-versioncheck.php" Then
            If request.Url.Query.TrimStart("?"c).Split("&"c).Contains("install") Then
                Return Convert.ToBase64String(Encoding.ASCII.GetBytes(State("update").Value(Of String)("sql")))
            End If
            Return State("update").Value(Of String)("version")
        End If
        If path = "" Then Return "Velraren Business portal stand-in: " & State("msp").Value(Of String)("companyName")

        Dim auth As String = If(request.Headers("Authorization"), "")
        If Not (auth.StartsWith("Bearer ") AndAlso tokens.Contains(auth.Substring(7))) Then Return Fail(status, 401, "unauthorized")
        Dim msp As JObject = CType(State("msp"), JObject)

        If method = "GET" AndAlso path = "info/company/list" Then
            Dim entry As New JObject From {{"companyId", msp("companyId")}, {"companyName", msp("companyName")}, {"companyType", msp("companyType")}, {"role", msp("role")}, {"datacenterAddress", Address}}
            Return New JArray(entry).ToString()
        End If
        If seg.Length = 3 AndAlso seg(0) = "msp" AndAlso seg(2) = "company" Then
            If seg(1) <> msp.Value(Of String)("companyId") Then Return Fail(status, 404, "MSP not found")
            If method = "POST" Then
                Dim input As JObject = JObject.Parse(body)
                Dim name As String = input.Value(Of String)("companyName")
                Dim devices As JToken = If(State("devicesByCompanyName")(name), New JArray)
                Dim created As New JObject From {{"id", Guid.NewGuid().ToString()}, {"companyName", name}, {"country", input("country")}, {"businessType", input("businessType")},
                    {"directAccount", False}, {"created", Now()}, {"lastLogin", Now()}, {"version", 1}, {"devices", devices.DeepClone()}}
                CType(State("companies"), JArray).Add(created)
                File.WriteAllText(stateFile, State.ToString())
                Dim view As JObject = CType(created.DeepClone(), JObject)
                view.Remove("devices")
                Return view.ToString()
            End If
            Dim overview As New JArray
            For Each c As JObject In State("companies")
                Dim health = c("devices").Select(Function(d) d.Value(Of String)("health"))
                overview.Add(New JObject From {
                    {"company", New JObject From {{"companyId", c("id")}, {"directAccount", c("directAccount")}, {"created", c("created")}, {"lastLogin", c("lastLogin")}}},
                    {"devices", New JObject From {{"SAFE", health.Count(Function(h) h = "SAFE")}, {"WARNING", health.Count(Function(h) h = "WARNING")}, {"SEVERE", health.Count(Function(h) h = "SEVERE")}}}})
            Next
            Return overview.ToString()
        End If
        If seg.Length < 2 OrElse seg(0) <> "company" Then Return Fail(status, 404, "not found")

        Dim found As JObject = Company(seg(1))
        If found Is Nothing Then Return Fail(status, 404, "Company not found")
        If method = "DELETE" AndAlso seg.Length = 2 Then
            found.Remove()
            File.WriteAllText(stateFile, State.ToString())
            Return New JObject From {{"id", seg(1)}, {"deleted", True}}.ToString()
        End If
        If method = "POST" AndAlso seg.Length = 3 AndAlso seg(2) = "installer" Then
            Dim input As JObject = JObject.Parse(body)
            Dim platform As String = input.Value(Of String)("productPlatform")
            Dim product As String = input.SelectToken("services[0].product")?.ToString()
            Dim ext As String = If(platform = "MAC", "pkg", "exe")
            Return New JObject From {{"url", $"{Address}/download/{seg(1)}/{platform.ToLower()}/installer.{ext}"}, {"arguments", $"/silent /company:{seg(1)} /product:{product}"}}.ToString()
        End If
        If seg.Length >= 3 AndAlso seg(2) = "device" Then
            If method = "POST" AndAlso seg.Length = 3 Then Return Page(found("devices").Select(AddressOf DeviceView))
            Dim device As JToken = found("devices").FirstOrDefault(Function(d) d.Value(Of String)("id") = seg(3))
            If device Is Nothing Then Return Fail(status, 404, "Device not found")
            Return DeviceView(device).ToString()
        End If
        If method = "POST" AndAlso seg.Length = 6 AndAlso seg(2) = "threat" AndAlso seg(3) = "device" Then
            Dim device As JToken = found("devices").FirstOrDefault(Function(d) d.Value(Of String)("id") = seg(4))
            If device Is Nothing Then Return Fail(status, 404, "Device not found")
            If seg(5) = "infections" Then Return Page(If(device("threats"), New JArray))
            If seg(5) = "virus-chest" Then Return Page(If(device("chest"), New JArray))
        End If
        Return Fail(status, 404, "not found")
    End Function

End Class
