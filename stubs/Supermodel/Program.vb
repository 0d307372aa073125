' Stand-in for the streaming emulator supermodel.exe (a host program that can't be had here).
' It prints its ROM, its -ini file and that file's [Global] settings, prints each datagram
' received on the ini's KickPort, and runs until it is ended.
Module Program
    Sub Main(args As String())
        Dim rom = "", ini = ""
        For Each a In args
            If a.StartsWith("-ini=") Then
                ini = a.Substring(5)
            ElseIf Not a.StartsWith("-") Then
                rom = a
            End If
        Next

        Dim settings As New Collections.Generic.Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        Dim inGlobal = False
        For Each raw In File.ReadAllLines(Path.Combine("Config", ini))
            Dim line = raw.Trim()
            If line.StartsWith("[") Then inGlobal = line.Trim("["c, "]"c, " "c).Equals("Global", StringComparison.OrdinalIgnoreCase)
            Dim parts = line.Split({"="c}, 2)
            If inGlobal AndAlso parts.Length = 2 AndAlso Not settings.ContainsKey(parts(0).Trim()) Then settings(parts(0).Trim()) = parts(1).Trim()
        Next
        Dim value = Function(key As String) If(settings.ContainsKey(key), settings(key), "")
        Console.WriteLine($"supermodel: rom={rom} ini={ini} Streaming={value("Streaming")} ServerName={value("ServerName")} Codec={value("Codec")} VideoEncoder={value("VideoEncoder")}")

        Dim port As Integer
        If Not Integer.TryParse(value("KickPort"), port) Then
            Threading.Thread.Sleep(Threading.Timeout.Infinite)
        End If
        Using udp As New Sockets.UdpClient(New IPEndPoint(IPAddress.Loopback, port))
            Do
                Dim remote As IPEndPoint = Nothing
                Dim data = udp.Receive(remote)
                Console.WriteLine($"supermodel {ini}: received {Text.Encoding.ASCII.GetString(data)} on port {port}")
            Loop
        End Using
    End Sub
End Module
