' Unlike Discord, it redirects to whatever redirect_uri it is given and does not check it again at
' the token exchange.
Imports System.Web

' Stand-in for Discord's OAuth2 sign-in and the HTTP API routes that the launcher calls.
' The signed-in user's name, their guilds and whether they approve the sign-in are set at start.
Public Class Discord
    Private ReadOnly _opts As Dictionary(Of String, String)
    Private ReadOnly _botToken As String = ""
    Private ReadOnly _codes As New HashSet(Of String)
    Private ReadOnly _tokens As New HashSet(Of String)
    Private ReadOnly _messages As New Dictionary(Of String, String)
    Private _nextId As Long = 400000000000000000

    Public Sub New(opts As Dictionary(Of String, String))
        _opts = opts
        For Each line In File.ReadAllLines(opts("discord-ini"))
            Dim parts = line.Split({"="c}, 2)
            If parts.Length = 2 AndAlso parts(0).Trim().ToLowerInvariant() = "token" Then _botToken = parts(1).Trim()
        Next
    End Sub

    Public Sub Handle(ctx As HttpListenerContext, path As String)
        Dim req = ctx.Request
        Dim auth = If(req.Headers("Authorization"), "")
        Console.WriteLine($"discord: {req.HttpMethod} {path}")
        SyncLock Me
            If path = "/oauth2/authorize" Then
                Dim q = req.QueryString
                If q("client_id") <> _opts("client-id") Then
                    Reply(ctx, 400, "Unknown application", "text/plain")
                    Return
                End If
                Dim target As String
                If _opts("approve") = "yes" Then
                    Dim code = Guid.NewGuid().ToString("N")
                    _codes.Add(code)
                    target = $"{q("redirect_uri")}?code={code}&state={HttpUtility.UrlEncode(q("state"))}"
                Else
                    target = $"{q("redirect_uri")}?error=access_denied&error_description={HttpUtility.UrlEncode("The resource owner or authorization server denied the request")}&state={HttpUtility.UrlEncode(q("state"))}"
                End If
                ctx.Response.Redirect(target)
                ctx.Response.Close()
            ElseIf path = "/api/oauth2/token" Then
                Dim form = HttpUtility.ParseQueryString(ReadBody(ctx))
                If form("client_id") <> _opts("client-id") OrElse form("client_secret") <> _opts("client-secret") Then
                    Reply(ctx, 401, "{""error"":""invalid_client""}")
                ElseIf form("grant_type") <> "authorization_code" OrElse Not _codes.Remove(If(form("code"), "")) Then
                    Reply(ctx, 400, "{""error"":""invalid_grant""}")
                Else
                    Dim token = Guid.NewGuid().ToString("N")
                    _tokens.Add(token)
                    ' Discord's reply also has a refresh_token; here there is none, and tokens
                    ' stay valid whatever expires_in says.
                    Reply(ctx, 200, New JObject(New JProperty("access_token", token), New JProperty("token_type", "Bearer"),
                                                New JProperty("expires_in", 604800), New JProperty("scope", "identify guilds")).ToString())
                End If
            ElseIf path.StartsWith("/api/users/@me") Then
                If Not auth.StartsWith("Bearer ") OrElse Not _tokens.Contains(auth.Substring(7)) Then
                    Reply(ctx, 401, "{""message"": ""401: Unauthorized"", ""code"": 0}")
                ElseIf path = "/api/users/@me" Then
                    Reply(ctx, 200, New JObject(New JProperty("id", "300000000000000003"), New JProperty("username", _opts("user"))).ToString())
                Else
                    ' Guilds carry only id and name, where Discord also sends fields such as icon,
                    ' owner and permissions.
                    Reply(ctx, 200, New JArray(_opts("guilds").Split({","c}, StringSplitOptions.RemoveEmptyEntries).
                        Select(Function(g) New JObject(New JProperty("id", g), New JProperty("name", "Guild " & g)))).ToString())
                End If
            ElseIf path.StartsWith("/api/channels/") Then
                ' /api/channels/{channel}/messages[/{message}]
                Dim segs = path.Split("/"c)
                If auth <> "Bot " & _botToken OrElse _botToken = "" Then
                    Reply(ctx, 401, "{""message"": ""401: Unauthorized"", ""code"": 0}")
                    Return
                End If
                Dim content = JObject.Parse(ReadBody(ctx)).Value(Of String)("content")
                Dim id As String
                ' Any channel id is accepted, and an edited message need not belong to that
                ' channel; Discord answers either case with an error.
                If req.HttpMethod = "POST" AndAlso segs.Length = 5 Then
                    _nextId += 1
                    id = _nextId.ToString()
                    Console.WriteLine($"discord: message {id} posted in channel {segs(3)}:{vbLf}{content}")
                ElseIf req.HttpMethod = "PATCH" AndAlso segs.Length = 6 AndAlso _messages.ContainsKey(segs(5)) Then
                    id = segs(5)
                    Console.WriteLine($"discord: message {id} edited in channel {segs(3)}:{vbLf}{content}")
                Else
                    Reply(ctx, 404, "{""message"": ""Unknown Message"", ""code"": 10008}")
                    Return
                End If
                _messages(id) = content
                Reply(ctx, 200, New JObject(New JProperty("id", id), New JProperty("channel_id", segs(3)), New JProperty("content", content)).ToString())
            ElseIf path = "/invite" Then
                Reply(ctx, 200, "Invite to the launcher's server", "text/plain")
            Else
                Reply(ctx, 404, "{""message"": ""404: Not Found"", ""code"": 0}")
            End If
        End SyncLock
    End Sub
End Class
