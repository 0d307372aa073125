' Talks to a Firebase Realtime Database over its REST API: reads one stored value, deletes one
' slot's player, and follows the hosts node as a live event stream. GetHostsObservable runs
' ListenHostsAsync per subscription; it keeps a local JObject copy of the tree, folds each put or
' patch event into it with ApplyEvent, and hands the observer the current HostInfo of each host
' the event touched. InitializeAsync has to run first, since it sets the base address and creates
' the HttpClient that the requests use.
Imports System.IO
Imports System.Net.Http
Imports System.Reactive.Linq
Imports System.Threading
Imports Newtonsoft.Json.Linq

''' <summary>hosts/&lt;hostId&gt; に保存されるホスト情報</summary>
Public Class HostInfo
    Public Property Slot1 As SlotInfo
    Public Property Slot2 As SlotInfo
    Public Property Slot3 As SlotInfo
    Public Property Slot4 As SlotInfo
End Class

''' <summary>スロットのプレイヤーと観戦者</summary>
Public Class SlotInfo
    Public Property Player As String
    Public Property Spectator As String
End Class

''' <summary>hosts 配下の変更通知（Key = ホストID、Object = そのホストの現在の HostInfo）</summary>
Public Class FirebaseEvent(Of T)
    Public Sub New(key As String, obj As T)
        Me.Key = key
        Me.Object = obj
    End Sub

    Public ReadOnly Property Key As String
    Public ReadOnly Property [Object] As T
End Class

''' <summary>
''' Firebase Realtime Database の REST API クライアント
''' </summary>
Public Class FirebaseMatchingClient
    Private _http As HttpClient
    Private _baseUrl As String = ""

    ''' <summary>設定からデータベースのアドレスを読み込む。接続はしない</summary>
    Public Function InitializeAsync() As Task
        _baseUrl = If(System.Configuration.ConfigurationManager.AppSettings("FirebaseDatabaseUrl"), "")
        ' A missing setting gives "/" as the base; the trailing slash lets paths such as
        ' hosts.json be appended directly.
        If Not _baseUrl.EndsWith("/") Then _baseUrl &= "/"
        _http = New HttpClient()
        Return Task.CompletedTask
    End Function

    ''' <summary>
    ''' hosts のストリーム (text/event-stream) を購読し、変更のあったホストごとに現在の HostInfo を流す
    ''' </summary>
    Public Function GetHostsObservable() As IObservable(Of FirebaseEvent(Of HostInfo))
        ' Each subscription opens its own stream; disposing it cancels ct, the task finishing
        ' completes the sequence, and an exception becomes OnError.
        Return Observable.Create(Of FirebaseEvent(Of HostInfo))(
            Function(observer, ct) ListenHostsAsync(observer, ct))
    End Function

    Private Async Function ListenHostsAsync(observer As IObserver(Of FirebaseEvent(Of HostInfo)), ct As CancellationToken) As Task
        Dim tree As New JObject()
        Using req As New HttpRequestMessage(HttpMethod.Get, _baseUrl & "hosts.json")
            req.Headers.Accept.ParseAdd("text/event-stream")
            ' ResponseHeadersRead returns once headers arrive, so the endless event stream is read
            ' as it comes instead of being buffered.
            Using resp = Await _http.SendAsync(req, HttpCompletionOption.ResponseHeadersRead, ct)
                resp.EnsureSuccessStatusCode()
                ' 購読解除でストリームを閉じ、読み込みを終わらせる
                Using ct.Register(Sub() resp.Dispose())
                    Using reader As New StreamReader(Await resp.Content.ReadAsStreamAsync())
                        Dim eventName As String = ""
                        Do
                            Dim line = Await reader.ReadLineAsync()
                            If line Is Nothing OrElse ct.IsCancellationRequested Then Exit Do
                            If line.StartsWith("event:") Then
                                eventName = line.Substring(6).Trim()
                            ElseIf line.StartsWith("data:") Then
                                Dim data = line.Substring(5).Trim()
                                Select Case eventName
                                    Case "put", "patch"
                                        ' Each affected host is re-read from the whole local tree,
                                        ' so a patch to one slot still yields that host's full
                                        ' HostInfo.
                                        For Each hostId In ApplyEvent(tree, eventName = "patch", JObject.Parse(data))
                                            Dim host = TryCast(tree("hosts")?(hostId), JObject)
                                            ' A host that no longer exists yields an event whose
                                            ' Object is Nothing.
                                            observer.OnNext(New FirebaseEvent(Of HostInfo)(hostId, host?.ToObject(Of HostInfo)()))
                                        Next
                                    ' Other event names, such as keep-alive, fall through and are
                                    ' ignored.
                                    Case "cancel", "auth_revoked"
                                        Throw New InvalidOperationException("Firebase stream " & eventName & ": " & data)
                                End Select
                            End If
                        Loop
                    End Using
                End Using
            End Using
        End Using
    End Function

    ''' <summary>put / patch をツリーに反映し、変更のあったホストIDを返す</summary>
    Private Shared Function ApplyEvent(tree As JObject, isPatch As Boolean, message As JObject) As List(Of String)
        ' The hosts/ prefix maps the stream path "/" to [hosts] and "/abc/Slot1" to [hosts, abc,
        ' Slot1]; segment 1 is the host id.
        Dim segs = ("hosts/" & message.Value(Of String)("path")).Split({"/"c}, StringSplitOptions.RemoveEmptyEntries)
        Dim value = message("data")
        Dim node As JObject = tree
        ' Walks to the target's parent, turning any missing or non-object step into an empty
        ' object.
        For i = 0 To segs.Length - 2
            If TypeOf node(segs(i)) IsNot JObject Then node(segs(i)) = New JObject()
            node = CType(node(segs(i)), JObject)
        Next
        Dim last = segs(segs.Length - 1)
        Dim before = TryCast(tree("hosts"), JObject)
        Dim changed As New List(Of String)
        If segs.Length > 1 Then changed.Add(segs(1))
        If isPatch Then
            If TypeOf node(last) IsNot JObject Then node(last) = New JObject()
            For Each prop In CType(value, JObject).Properties()
                SetOrRemove(CType(node(last), JObject), prop.Name, prop.Value)
                ' A patch at the hosts root changes every host it names.
                If segs.Length = 1 Then changed.Add(prop.Name)
            Next
        Else
            ' A put on the whole hosts node reports old and new ids alike, so a host absent from
            ' the new data is still reported and then reads as Nothing.
            If segs.Length = 1 AndAlso before IsNot Nothing Then changed.AddRange(before.Properties().Select(Function(p) p.Name))
            SetOrRemove(node, last, value)
            If segs.Length = 1 AndAlso TypeOf value Is JObject Then changed.AddRange(CType(value, JObject).Properties().Select(Function(p) p.Name))
        End If
        Return changed.Distinct().ToList()
    End Function

    Private Shared Sub SetOrRemove(node As JObject, key As String, value As JToken)
        If value Is Nothing OrElse value.Type = JTokenType.Null Then
            node.Remove(key)
        Else
            node(key) = value
        End If
    End Sub

    ''' <summary>指定キーに保存された文字列を返す。無ければ Nothing</summary>
    Public Async Function GetRemoteVersionAsync(key As String) As Task(Of String)
        Dim json = Await _http.GetStringAsync(_baseUrl & key & ".json")
        Dim token = JToken.Parse(json)
        ' A missing key reads as JSON null and gives Nothing.
        If token.Type = JTokenType.Null Then Return Nothing
        Return token.ToString()
    End Function

    ''' <summary>指定ホストのスロットの Player を消去する</summary>
    Public Async Function KickPlayerAsync(hostId As String, playerIndex As Integer) As Task
        ' playerIndex goes straight into SlotN, so 1 to 4 address Slot1 to Slot4; an error status
        ' throws.
        Dim resp = Await _http.DeleteAsync(_baseUrl & $"hosts/{hostId}/Slot{playerIndex}/Player.json")
        resp.EnsureSuccessStatusCode()
    End Function
End Class
