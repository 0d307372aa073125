' Keeps a status message about four player slots current in one Discord channel through the bot
' HTTP API, using the token and channel id read from discord.ini in the application's base
' directory. Posts, edits and the game-over notice all go through SendAsync, which returns Nothing
' on success and error text otherwise; each successful POST stores the new message id.
' UpdateSlotStatusAsync edits the stored message, or posts when none is stored, and
' PostGameOverAsync drops the id so the next update starts a new message.
Imports System.IO
Imports System.Net.Http
Imports Newtonsoft.Json.Linq

''' <summary>
''' discord.ini (Token, ChannelId) の Bot でチャンネルにスロット状況を投稿する
''' </summary>
Public Class DiscordHelper
    Private ReadOnly _http As New HttpClient()
    Private _token As String
    Private _channelId As String
    ' 編集対象の投稿済みメッセージID
    Private _messageId As String

    Public Property HostIp As String = ""

    Public Sub New()
        Dim iniPath = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "discord.ini")
        If Not File.Exists(iniPath) Then Return
        For Each rawLine In File.ReadAllLines(iniPath)
            ' Splits at the first = only, so a value may itself contain =; keys ignore case, and a
            ' later line overrides an earlier one.
            Dim parts = rawLine.Split({"="c}, 2)
            If parts.Length <> 2 Then Continue For
            Select Case parts(0).Trim().ToLowerInvariant()
                Case "token" : _token = parts(1).Trim()
                Case "channelid" : _channelId = parts(1).Trim()
            End Select
        Next
    End Sub

    Public ReadOnly Property IsConfigured As Boolean
        Get
            Return Not String.IsNullOrEmpty(_token) AndAlso Not String.IsNullOrEmpty(_channelId)
        End Get
    End Property

    ''' <summary>スロット状況を新しいメッセージとして投稿する。成功なら Nothing、失敗ならエラー文</summary>
    Public Function PostSlotStatusAsync(serverName As String, slotUsers As String(), isLocal As Boolean()) As Task(Of String)
        Return SendAsync(HttpMethod.Post, "", BuildSlotText(serverName, slotUsers, isLocal))
    End Function

    ''' <summary>投稿済みメッセージをスロット状況で編集する。未投稿なら新しく投稿する</summary>
    Public Function UpdateSlotStatusAsync(serverName As String, slotUsers As String(), isLocal As Boolean()) As Task(Of String)
        If _messageId Is Nothing Then Return PostSlotStatusAsync(serverName, slotUsers, isLocal)
        Return SendAsync(New HttpMethod("PATCH"), "/" & _messageId, BuildSlotText(serverName, slotUsers, isLocal))
    End Function

    ''' <summary>ゲーム終了を投稿し、編集対象のメッセージを忘れる</summary>
    Public Async Function PostGameOverAsync(serverName As String) As Task(Of String)
        Dim result = Await SendAsync(HttpMethod.Post, "", $"**{serverName}** ({HostIp}): game over")
        ' SendAsync has just stored the game-over post's id; clearing it keeps later updates from
        ' editing that notice.
        _messageId = Nothing
        Return result
    End Function

    Private Function BuildSlotText(serverName As String, slotUsers As String(), isLocal As Boolean()) As String
        Dim sb As New Text.StringBuilder($"**{serverName}** ({HostIp})")
        ' Both arrays need four entries, and LOCAL wins over a name: isLocal {F,T,F,F} with names
        ' {"u1","u2","",""} gives P1: u1, P2: LOCAL, P3: open, P4: open.
        For i = 0 To 3
            Dim state As String
            If isLocal(i) Then
                state = "LOCAL"
            ElseIf Not String.IsNullOrEmpty(slotUsers(i)) Then
                state = slotUsers(i)
            Else
                state = "open"
            End If
            sb.Append(vbLf & $"P{i + 1}: {state}")
        Next
        Return sb.ToString()
    End Function

    Private Async Function SendAsync(method As HttpMethod, messagePath As String, content As String) As Task(Of String)
        Try
            Dim url = System.Configuration.ConfigurationManager.AppSettings("DiscordApiUrl") & $"/channels/{_channelId}/messages" & messagePath
            Using req As New HttpRequestMessage(method, url)
                req.Headers.Authorization = New Headers.AuthenticationHeaderValue("Bot", _token)
                req.Content = New StringContent(New JObject(New JProperty("content", content)).ToString(), Text.Encoding.UTF8, "application/json")
                Using resp = Await _http.SendAsync(req)
                    Dim body = Await resp.Content.ReadAsStringAsync()
                    If Not resp.IsSuccessStatusCode Then Return $"{CInt(resp.StatusCode)} {resp.ReasonPhrase}: {body}"
                    ' Only a POST records an id, so an edit or a failed call leaves _messageId as
                    ' it was.
                    If method = HttpMethod.Post Then _messageId = JObject.Parse(body).Value(Of String)("id")
                    Return Nothing
                End Using
            End Using
        Catch ex As Exception
            ' Network or JSON errors are returned as text, never thrown to the caller.
            Return ex.Message
        End Try
    End Function
End Class
