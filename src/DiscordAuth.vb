' Signs the user in to Discord with the OAuth2 authorization-code flow, using the default browser
' for approval and a local HttpListener on the redirect address to catch the callback.
' AuthenticateAndCheckMembershipAsync then trades the code for a bearer token, reads the user and
' their guild list, and reports the username and whether the configured guild id is among them.
' Errors in these steps come back through Fail as an AuthResult with Success False, and the status
' callback gets a progress line before each network step.
Imports System.Configuration
Imports System.Net
Imports System.Net.Http
Imports Newtonsoft.Json.Linq

''' <summary>
''' Discord OAuth2 (authorization code) でサインインし、ランチャーのサーバに参加しているか確認する
''' </summary>
Public Class DiscordAuth

    Public Class AuthResult
        Public Property Success As Boolean
        Public Property ErrorMessage As String
        Public Property UserJoined As Boolean
        Public Property Username As String
    End Class

    ' ブラウザでの承認を待つ時間
    Private Shared ReadOnly CallbackTimeout As TimeSpan = TimeSpan.FromMinutes(2)

    Public Shared Function GetInviteUrl() As String
        Return ConfigurationManager.AppSettings("DiscordInviteUrl")
    End Function

    Public Shared Async Function AuthenticateAndCheckMembershipAsync(status As Action(Of String)) As Task(Of AuthResult)
        Dim s = ConfigurationManager.AppSettings
        Dim clientId = s("DiscordClientId"), clientSecret = s("DiscordClientSecret"), guildId = s("DiscordGuildId")
        Dim authorizeUrl = s("DiscordAuthorizeUrl"), apiUrl = s("DiscordApiUrl"), redirectUri = s("DiscordRedirectUri")
        ' Any empty or missing setting out of the six stops the call before a listener or browser
        ' starts.
        For Each v In {clientId, clientSecret, guildId, authorizeUrl, apiUrl, redirectUri}
            If String.IsNullOrEmpty(v) Then Return Fail("Discord settings are missing in the config file.")
        Next

        Try
            ' ローカルのコールバックで認可コードを受け取る
            Dim code As String
            ' A random value sent with the request; the callback counts only if Discord echoes it
            ' back unchanged.
            Dim state = Guid.NewGuid().ToString("N")
            Using listener As New HttpListener()
                listener.Prefixes.Add(redirectUri)
                ' Listening starts before the browser opens, so the redirect cannot arrive
                ' unheard.
                listener.Start()
                status("Opening the browser for Discord sign-in...")
                OpenBrowser(authorizeUrl & "?response_type=code&scope=identify%20guilds" &
                            "&client_id=" & Uri.EscapeDataString(clientId) &
                            "&redirect_uri=" & Uri.EscapeDataString(redirectUri) &
                            "&state=" & state)

                Dim contextTask = listener.GetContextAsync()
                ' Any result other than contextTask means the two-minute delay finished first.
                If Await Task.WhenAny(contextTask, Task.Delay(CallbackTimeout)) IsNot contextTask Then
                    Return Fail("Timed out waiting for the Discord sign-in.")
                End If
                Dim ctx = contextTask.Result
                Dim query = ctx.Request.QueryString
                Dim err = query("error")
                code = query("code")
                ' The browser tab gets an answer before any check below, even when the callback is
                ' then rejected.
                Dim page = Text.Encoding.UTF8.GetBytes(If(err Is Nothing, "Signed in. You can close this window.", "Sign-in failed. You can close this window."))
                ctx.Response.ContentType = "text/plain; charset=utf-8"
                ctx.Response.OutputStream.Write(page, 0, page.Length)
                ctx.Response.Close()
                If err IsNot Nothing Then Return Fail("Sign-in refused: " & If(query("error_description"), err))
                If query("state") <> state OrElse String.IsNullOrEmpty(code) Then Return Fail("Invalid sign-in response.")
            End Using

            Using http As New HttpClient()
                status("Exchanging the authorization code...")
                ' The same redirectUri as in the authorize request is sent again, as OAuth2
                ' requires for the code exchange.
                Dim tokenResp = Await http.PostAsync(apiUrl & "/oauth2/token", New FormUrlEncodedContent(New Dictionary(Of String, String) From {
                    {"client_id", clientId}, {"client_secret", clientSecret}, {"grant_type", "authorization_code"},
                    {"code", code}, {"redirect_uri", redirectUri}}))
                Dim tokenJson = Await tokenResp.Content.ReadAsStringAsync()
                If Not tokenResp.IsSuccessStatusCode Then Return Fail($"Token request failed ({CInt(tokenResp.StatusCode)}): {tokenJson}")
                http.DefaultRequestHeaders.Authorization = New Headers.AuthenticationHeaderValue("Bearer", JObject.Parse(tokenJson).Value(Of String)("access_token"))

                status("Reading the Discord user...")
                ' GetStringAsync throws on an error status, and the Catch below turns that into a
                ' failed result.
                Dim user = JObject.Parse(Await http.GetStringAsync(apiUrl & "/users/@me"))
                status("Checking the server membership...")
                Dim guilds = JArray.Parse(Await http.GetStringAsync(apiUrl & "/users/@me/guilds"))

                ' Guild ids are compared as exact strings; an empty guild list gives Success True
                ' with UserJoined False.
                Return New AuthResult With {
                    .Success = True,
                    .Username = user.Value(Of String)("username"),
                    .UserJoined = guilds.Any(Function(g) g.Value(Of String)("id") = guildId)}
            End Using
        Catch ex As Exception
            Return Fail(ex.Message)
        End Try
    End Function

    Private Shared Function Fail(message As String) As AuthResult
        Return New AuthResult With {.Success = False, .ErrorMessage = message}
    End Function

    ''' <summary>既定のブラウザで開く。Mono では Process.Start(url) が使えないため xdg-open を呼ぶ</summary>
    Public Shared Sub OpenBrowser(url As String)
        If Environment.OSVersion.Platform = PlatformID.Unix Then
            ' Quoting keeps the & separators in the URL inside one argument for xdg-open.
            Process.Start("xdg-open", """" & url & """")
        Else
            Process.Start(url)
        End If
    End Sub
End Class
