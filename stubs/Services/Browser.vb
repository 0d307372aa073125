' Unlike xdg-open, which exits once a browser starts, this fetches the page and exits 1 on an
' error status, a non-loopback hop or ten redirects.
Imports System.Net.Http

' Stand-in for the user's browser: fetches the address it is given and follows redirects,
' loopback addresses only, printing each address.
Module Browser
    Public Function Open(url As String) As Integer
        Try
            Using http As New HttpClient(New HttpClientHandler With {.AllowAutoRedirect = False})
                Dim address As New Uri(url)
                For hop = 1 To 10
                    Console.WriteLine("xdg-open: " & address.ToString())
                    Dim ip As IPAddress = Nothing
                    If Not (address.IsLoopback OrElse (IPAddress.TryParse(address.Host, ip) AndAlso IPAddress.IsLoopback(ip))) Then
                        Console.WriteLine("xdg-open: not a loopback address, not opened")
                        Return 1
                    End If
                    Using resp = http.GetAsync(address).Result
                        Dim status = CInt(resp.StatusCode)
                        If status < 300 OrElse status >= 400 OrElse resp.Headers.Location Is Nothing Then
                            Console.WriteLine($"xdg-open: {status} {resp.Content.ReadAsStringAsync().Result}")
                            Return If(resp.IsSuccessStatusCode, 0, 1)
                        End If
                        address = New Uri(address, resp.Headers.Location)
                    End Using
                Next
            End Using
            Return 1
        Catch ex As Exception
            Console.WriteLine("xdg-open: " & ex.GetBaseException().Message)
            Return 1
        End Try
    End Function
End Module
