' Exercises the window's player labels, the kick buttons and the update check against the services
' process that Launcher starts. Each test writes to the database through Launcher.Db and then
' polls the window through Launcher.Ui or WaitUntil. Row turns a slot's two labels into one
' "player/spectator" string, which most assertions compare. Entries under the key 127-0-0-1 belong
' to this host, and entries under any other host key must not reach the labels.
Imports System.Net.Sockets

''' <summary>Players per slot, kick and the update check, on the database stand-in.</summary>
Public Class FirebaseTests

    Private Shared Function Row(app As Launcher, slot As Integer) As String
        ' Slot n uses labels 2(n-1) and 2(n-1)+1. For slot 3 these are indexes 4 and 5, lblP3User1
        ' and lblP3User2.
        Return app.Ui(Function()
                          Dim f = app.Form
                          Dim labels = {f.lblP1User1, f.lblP1User2, f.lblP2User1, f.lblP2User2, f.lblP3User1, f.lblP3User2, f.lblP4User1, f.lblP4User2}
                          Return labels((slot - 1) * 2).Text & "/" & labels((slot - 1) * 2 + 1).Text
                      End Function)
    End Function

    <Fact>
    Public Sub Players_OfThisHostShowAfterStartAndFollowChanges()
        Using app = Launcher.SignedIn()
            Launcher.Db("PUT", "hosts/127-0-0-1/Slot1", "{""Player"":""alice"",""Spectator"":""bob""}")
            ' Before START, nothing from the database is shown, so the row stays empty.
            Threading.Thread.Sleep(1000)
            Assert.Equal("/", Row(app, 1))

            app.Click(app.Form.btnStart)
            Launcher.Db("PUT", "hosts/127-0-0-1/Slot2", "{""Player"":""carol""}")
            ' The slot 1 data written before START appears together with the new slot 2 entry, so
            ' the program reads the tree as it stands and not only later changes.
            app.WaitUntil(Function() Row(app, 2) = "carol/" AndAlso Row(app, 1) = "alice/bob", "the players", 1)

            ' PATCH adds only a spectator, and DELETE of the Player child clears only the player.
            Launcher.Db("PATCH", "hosts/127-0-0-1/Slot4", "{""Spectator"":""eve""}")
            app.WaitUntil(Function() Row(app, 4) = "/eve", "a patched spectator", 1)
            Launcher.Db("DELETE", "hosts/127-0-0-1/Slot1/Player")
            app.WaitUntil(Function() Row(app, 1) = "/bob", "a removed player", 1)
            ' The whole tree replaced at once
            Launcher.Db("PUT", "hosts", "{""127-0-0-1"":{""Slot3"":{""Player"":""zed""}}}")
            ' Replacing the whole tree must clear every slot that is absent from the new tree, not
            ' just fill slot 3.
            app.WaitUntil(Function() Row(app, 3) = "zed/" AndAlso Row(app, 2) = "/" AndAlso Row(app, 1) = "/", "the new tree", 1)

            ' An entry under another host's key must leave this host's slot 4 empty.
            Launcher.Db("PUT", "hosts/203-0-113-7/Slot4", "{""Player"":""mallory""}")
            Threading.Thread.Sleep(1000)
            Assert.Equal("/", Row(app, 4))
        End Using
    End Sub

    <Fact>
    Public Sub Kick_SendsKickToSlotPortAndClearsPlayerButNeverTheAdministrator()
        Using app = Launcher.SignedIn(),
              slot3 As New UdpClient(New Net.IPEndPoint(Net.IPAddress.Loopback, 55009)),
              slot4 As New UdpClient(New Net.IPEndPoint(Net.IPAddress.Loopback, 55013))
            ' This test listens on the ports of slots 3 and 4 in place of their emulators
            For Each n In {3, 4}
                Dim ini = Path.Combine(Launcher.EmulatorConfig, $"Supermodel_0{n}.ini")
                ' Without a KickPort, the emulator program never binds a port and sleeps instead,
                ' which leaves the two ports free for the test's own listeners.
                File.WriteAllLines(ini, File.ReadAllLines(ini).Where(Function(l) Not l.StartsWith("KickPort")))
            Next
            app.Click(app.Form.btnStart)
            Launcher.Db("PUT", "hosts/127-0-0-1/Slot3", "{""Player"":""carol"",""Spectator"":""dave""}")
            Launcher.Db("PUT", "hosts/127-0-0-1/Slot4", "{""Player"":""Back_NorroRo""}")
            app.WaitUntil(Function() Row(app, 3) = "carol/dave" AndAlso Row(app, 4) = "Back_NorroRo/", "the players")

            app.Click(app.Form.btnKickP3)
            ' The kick must arrive as the ASCII text KICK within two seconds. The player is then
            ' removed, while the spectator stays.
            Dim received = slot3.ReceiveAsync()
            Assert.True(received.Wait(2000), "no KICK on 55009")
            Assert.Equal("KICK", Text.Encoding.ASCII.GetString(received.Result.Buffer))
            app.WaitUntil(Function() Row(app, 3) = "/dave", "the kicked player to leave", 2)

            ' ClickNoWait is used because the handler opens a modal box, and a blocking Invoke
            ' would not return until the box is answered.
            app.ClickNoWait(app.Form.btnKickP4)
            Dim box = app.WaitForBox("Access Denied")
            Assert.Equal("Administrator cannot be kicked.", Launcher.BoxText(box))
            Launcher.Answer(box, DialogResult.OK)
            ' No datagram may arrive for the administrator's slot within one second, and its row
            ' stays unchanged.
            Assert.False(slot4.ReceiveAsync().Wait(1000), "a KICK was sent for the administrator")
            Assert.Equal("Back_NorroRo/", Row(app, 4))
        End Using
    End Sub

    <Fact>
    Public Sub Update_NewerVersionAsksAndYesCloses()
        Using app As New Launcher()
            ' The remote version is set before the window opens, so the update box appears on
            ' start.
            Launcher.Db("PUT", "lunchversion", """1.0.7""")
            app.Start()
            Dim box = app.WaitForBox("Update")
            ' The sign-in goes on behind the box; it ends before the services do
            app.WaitUntil(Function() app.Printed().Contains("GET /api/users/@me/guilds"), "the sign-in")
            ' Answering Yes closes the window. This is done only after the sign-in has reached the
            ' guild check, so the sign-in ends first.
            Launcher.Answer(box, DialogResult.Yes)
            app.WaitUntil(AddressOf app.Closed, "the window to close")
        End Using
    End Sub

    <Fact>
    Public Sub Client_MissingKeyIsNothingAndUnreachableDatabaseGoesToOnError()
        Dim client As New FirebaseMatchingClient()
        ' The client is initialized before any Launcher exists, and it keeps working once the
        ' services are up.
        client.InitializeAsync().Wait()
        Using New Launcher()
            ' Asking for a key that is absent from the database gives Nothing rather than an
            ' error.
            Assert.Null(client.GetRemoteVersionAsync("nokey").Result)
        End Using

        Dim failed As New Threading.ManualResetEventSlim()
        ' The Launcher has been disposed at this point, which killed the services. The
        ' subscription's error callback, not its value callback, must run within five seconds.
        Using client.GetHostsObservable().Subscribe(Sub(e)
                                                    End Sub, Sub(ex) failed.Set())
            Assert.True(failed.Wait(5000), "no OnError")
        End Using
    End Sub

End Class
