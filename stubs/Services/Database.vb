' Stand-in for the Firebase Realtime Database REST API: GET (JSON or text/event-stream),
' PUT, PATCH and DELETE on /<path>.json, the tree held in memory.
Public Class Database
    Private ReadOnly _root As JObject
    Private ReadOnly _lock As New Object()
    Private ReadOnly _streams As New List(Of KeyValuePair(Of String(), StreamWriter))

    Public Sub New(seed As JObject)
        _root = New JObject(New JProperty("root", seed))
    End Sub

    Public Sub Handle(ctx As HttpListenerContext, path As String)
        ' Only the path is used; query parameters such as auth, shallow or print, which Firebase
        ' honors, have no effect, and no security rules are checked.
        Dim segs = {"root"}.Concat(path.Split({"/"c}, StringSplitOptions.RemoveEmptyEntries).Select(AddressOf Uri.UnescapeDataString)).ToArray()
        Dim method = ctx.Request.HttpMethod
        SyncLock _lock
            If method = "GET" AndAlso If(ctx.Request.AcceptTypes, {}).Contains("text/event-stream") Then
                ctx.Response.ContentType = "text/event-stream"
                ctx.Response.SendChunked = True
                Dim writer As New StreamWriter(ctx.Response.OutputStream)
                Send(writer, "put", "/", Find(segs))
                ' Unlike Firebase, which sends keep-alive events on idle streams, this stream
                ' carries only the initial put and later changes.
                _streams.Add(New KeyValuePair(Of String(), StreamWriter)(segs, writer))
                Return
            End If
            Dim value As JToken = Nothing
            Select Case method
                Case "GET"
                    value = Find(segs)
                Case "PUT", "PATCH"
                    value = JToken.Parse(ReadBody(ctx))
                    Change(segs, value, method = "PATCH")
                Case "DELETE"
                    Change(segs, JValue.CreateNull(), False)
                Case Else
                    ' POST, which Firebase accepts to push a child under a generated key, gets 405
                    ' here.
                    Reply(ctx, 405, "{""error"":""method not allowed""}")
                    Return
            End Select
            Reply(ctx, 200, If(value, JValue.CreateNull()).ToString(Newtonsoft.Json.Formatting.None))
        End SyncLock
    End Sub

    Private Function Find(segs As String()) As JToken
        Dim node As JToken = _root
        For Each s In segs
            node = TryCast(node, JObject)?(s)
            If node Is Nothing Then Return JValue.CreateNull()
        Next
        Return node
    End Function

    Private Sub Change(segs As String(), value As JToken, isPatch As Boolean)
        Dim node As JObject = _root
        For Each s In segs.Take(segs.Length - 1)
            If TypeOf node(s) IsNot JObject Then node(s) = New JObject()
            node = CType(node(s), JObject)
        Next
        Dim last = segs.Last()
        If isPatch Then
            If TypeOf node(last) IsNot JObject Then node(last) = New JObject()
            For Each p In CType(value, JObject).Properties().ToList()
                SetOrRemove(CType(node(last), JObject), p.Name, p.Value)
            Next
        Else
            SetOrRemove(node, last, value)
        End If

        ' 変更を購読中のストリームに流す
        For Each stream In _streams.ToList()
            Dim watched = stream.Key
            Dim common = Math.Min(watched.Length, segs.Length)
            If Not watched.Take(common).SequenceEqual(segs.Take(common)) Then Continue For
            Try
                If segs.Length >= watched.Length Then
                    Send(stream.Value, If(isPatch, "patch", "put"), "/" & String.Join("/", segs.Skip(watched.Length)), value)
                Else
                    Send(stream.Value, "put", "/", Find(watched))
                End If
            Catch
                _streams.Remove(stream)
            End Try
        Next
    End Sub

    Private Shared Sub SetOrRemove(node As JObject, key As String, value As JToken)
        If value.Type = JTokenType.Null Then node.Remove(key) Else node(key) = value.DeepClone()
    End Sub

    Private Shared Sub Send(writer As StreamWriter, eventName As String, path As String, data As JToken)
        Dim message As New JObject(New JProperty("path", path), New JProperty("data", data.DeepClone()))
        writer.Write($"event: {eventName}{vbLf}data: {message.ToString(Newtonsoft.Json.Formatting.None)}{vbLf}{vbLf}")
        writer.Flush()
    End Sub
End Class
