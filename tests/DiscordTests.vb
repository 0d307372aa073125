''' <summary>The Discord sign-in gate and the channel posts, on the Discord stand-in.</summary>
Public Class DiscordTests

    ''' <summary>
    ''' Before the sign-in ends, START is disabled. WaitForSignIn polls until START is enabled and
    ''' the host name has left its first value, and only then are the four launch buttons checked
    ''' together on the UI thread.
    ''' </summary>
    <Fact>
    Public Sub Member_SignInEnablesStartAndLunch()
        Using app As New Launcher()
            app.Start()
            Assert.False(app.Ui(Function() app.Form.btnStart.Enabled))
            app.WaitForSignIn()
            Assert.True(app.Ui(Function() {app.Form.btnLunch01, app.Form.btnLunch02, app.Form.btnLunch03, app.Form.btnLunch04}.All(Function(b) b.Enabled)))
        End Using
    End Sub

    ''' <summary>
    ''' The services are started with a guild list and user name that fail the membership check, so
    ''' the program offers to join. Answering Yes opens the invite, which the services print as a
    ''' GET, and the window then closes.
    ''' </summary>
    <Fact>
    Public Sub NonMember_IsAskedToJoinAndTheWindowCloses()
        Using app As New Launcher("--guilds 999 --user visitor")
            app.Start()
            Dim box = app.WaitForBox("Not a Server Member")
            Assert.Contains("Current User: visitor", Launcher.BoxText(box))
            Launcher.Answer(box, DialogResult.Yes)
            ' No failure box holds the close: the browser stand-in opened the invite
            app.WaitUntil(AddressOf app.Closed, "the window to close")
            app.WaitUntil(Function() app.Printed().Contains("discord: GET /invite"), "the invite in the browser")
            Assert.False(app.Form.btnStart.Enabled)
        End Using
    End Sub

    ''' <summary>
    ''' The services refuse the approval, so the error box must carry the refusal wording. The
    ''' second argument prints the whole box text if the phrase is missing.
    ''' </summary>
    <Fact>
    Public Sub RefusedSignIn_ShowsReasonAndTheWindowCloses()
        Using app As New Launcher("--approve no")
            app.Start()
            Dim box = app.WaitForBox("Authentication Error")
            Assert.True(Launcher.BoxText(box).Contains("denied the request"), Launcher.BoxText(box))
            Launcher.Answer(box, DialogResult.OK)
            app.WaitUntil(AddressOf app.Closed, "the window to close")
        End Using
    End Sub

    <Fact>
    Public Sub Stop_WhileTheSignInWaitsLeavesStartDisabled()
        Using app As New Launcher("--client-id other")
            app.Start()
            ' With a client id the services do not accept, the sign-in stops at the authorize page
            ' and keeps waiting for a callback.
            app.WaitUntil(Function() app.Printed().Contains("discord: GET /oauth2/authorize"), "the sign-in page")
            app.Click(app.Form.btnStop)
            ' The pause gives STOP time to take effect. START must still be disabled because the
            ' sign-in is still pending.
            Threading.Thread.Sleep(3000)
            Assert.False(app.Ui(Function() app.Form.btnStart.Enabled))
            ' The user refuses in the browser: the sign-in ends and the window closes
            Using http As New Net.Http.HttpClient()
                ' A GET on the configured redirect URI with error=access_denied reaches the
                ' program's callback listener the way a refusal in the browser would, and this
                ' ends the pending sign-in with an error box.
                http.GetAsync(System.Configuration.ConfigurationManager.AppSettings("DiscordRedirectUri") & "?error=access_denied").Wait()
            End Using
            Launcher.Answer(app.WaitForBox("Authentication Error"), DialogResult.OK)
            app.WaitUntil(AddressOf app.Closed, "the window to close")
        End Using
    End Sub

    <Fact>
    Public Sub TokenRefused_GivesTheHttpError()
        Using New Launcher("--client-secret other")
            Dim steps As New List(Of String)
            ' The method is called directly, with no window. Because the services refuse the
            ' client secret, ErrorMessage carries both the 401 status and the invalid_client code,
            ' and the progress callback runs exactly twice.
            Dim result = DiscordAuth.AuthenticateAndCheckMembershipAsync(Sub(s) steps.Add(s)).Result
            Assert.False(result.Success)
            Assert.Contains("401", result.ErrorMessage)
            Assert.Contains("invalid_client", result.ErrorMessage)
            Assert.Equal(2, steps.Count)
        End Using
    End Sub

    <Fact>
    Public Sub Posts_SlotsOnStartEditOnJoinGameOverOnStop_OnlyWhenCheckedAndConfigured()
        Using app = Launcher.SignedIn()
            app.PlugPads(1)
            app.Ui(Sub() app.Form.txtServerName.Text = "Arcade")
            app.Click(app.Form.btnStart)
            app.WaitUntil(Function() app.Printed().Contains("posted"), "the slot post")
            ' The slot post starts with the server name in bold and the loopback address, followed
            ' by one line per slot. P1 shows LOCAL because one pad is plugged, and the other slots
            ' show open.
            Assert.Contains("**Arcade** (127.0.0.1)" & vbLf & "P1: LOCAL" & vbLf & "P2: open" & vbLf & "P3: open" & vbLf & "P4: open", app.Printed())

            ' Writing a player into slot 2 of this host's database entry must make the program
            ' edit its existing post rather than add a new one.
            Launcher.Db("PUT", "hosts/127-0-0-1/Slot2", "{""Player"":""carol""}")
            app.WaitUntil(Function() app.Printed().Contains("edited"), "the edit")
            Assert.Contains("P2: carol", app.Printed())
            app.Click(app.Form.btnStop)
            app.WaitUntil(Function() app.Printed().Contains("**Arcade** (127.0.0.1): game over"), "the game over")

            ' Unchecked, then without discord.ini: nothing is posted
            Dim posts = Function() app.Output.Where(Function(l) l.StartsWith("discord: message")).Count()
            ' These are the message lines so far. The unchecked run and the run without
            ' discord.ini must not add to this count.
            Dim count = posts()
            app.Ui(Sub() app.Form.chkDiscord.Checked = False)
            app.Click(app.Form.btnStart)
            app.Click(app.Form.btnStop)
            ' Waiting for START to be enabled again makes sure the stop has finished before
            ' discord.ini is deleted.
            app.WaitUntil(Function() app.Ui(Function() app.Form.btnStart.Enabled), "STOP", 10)
            File.Delete(Path.Combine(Launcher.AppDir, "discord.ini"))
            ' The program is reopened on the same files, so the new window starts without
            ' discord.ini.
            app.Restart()
            app.Click(app.Form.btnStart)
            app.Click(app.Form.btnStop)
            app.WaitUntil(Function() app.Ui(Function() app.Form.btnStart.Enabled), "STOP", 10)
            Assert.Equal(count, posts())
        End Using
    End Sub

    <Fact>
    Public Sub Helper_ReturnsErrorTextWhenTheBotTokenIsRefused()
        Using New Launcher()
            ' A wrong bot token together with a channel id still counts as configured.
            ' IsConfigured only needs both keys to be present.
            File.WriteAllText(Path.Combine(Launcher.AppDir, "discord.ini"), "Token = wrong" & vbLf & "ChannelId = 500000000000000005")
            Dim helper As New DiscordHelper()
            Assert.True(helper.IsConfigured)
            ' Four empty names and four False flags are passed in. The refused token comes back as
            ' error text that starts with the HTTP status.
            Dim result = helper.UpdateSlotStatusAsync("Arcade", New String(3) {}, New Boolean(3) {}).Result
            Assert.StartsWith("401", result)
        End Using
    End Sub

End Class
