''' <summary>Pads, games, host name, codec and encoder, and the emulator instances.</summary>
Public Class EmulatorTests

    Private Shared Function Ini(slot As Integer) As String
        ' This builds the path of a slot's ini in the emulator Config folder, with the slot padded
        ' to two digits: slot 2 gives Supermodel_02.ini.
        Return Path.Combine(Launcher.EmulatorConfig, $"Supermodel_{slot:00}.ini")
    End Function

    Private Shared Function Toggles(app As Launcher) As String
        ' The four toggle captions are read on the UI thread and joined with commas, so a single
        ' comparison covers every slot.
        Return app.Ui(Function() String.Join(",", {app.Form.btnToggleP1, app.Form.btnToggleP2, app.Form.btnToggleP3, app.Form.btnToggleP4}.Select(Function(b) b.Text)))
    End Function

    <Fact>
    Public Sub Controllers_CountFollowsPlugAndUnplug()
        Using app = Launcher.SignedIn()
            app.WaitUntil(Function() app.Ui(Function() app.Form.lblCtrlCount.Text) = "Controllers: 0", "no pad")
            Assert.Equal("WAN,WAN,WAN,WAN", Toggles(app))

            ' This writes js0 and js1 into PadDir, the folder the constructor exported through
            ' XINPUT_DEVICE_DIR. Slots 1 and 2 then turn LOCAL, and the plugged slots glow in this
            ' color.
            app.PlugPads(2)
            Assert.Equal("LOCAL,LOCAL,WAN,WAN", Toggles(app))
            Assert.Equal(Color.FromArgb(0, 180, 220), app.Ui(Function() app.Form.btnToggleP2.GlowColor))

            File.Delete(Path.Combine(Launcher.PadDir, "js0"))
            File.Delete(Path.Combine(Launcher.PadDir, "js1"))
            ' Removing the pad files must be noticed within two seconds, after which every toggle
            ' goes back to WAN.
            app.WaitUntil(Function() app.Ui(Function() app.Form.lblCtrlCount.Text) = "Controllers: 0", "the pads to go", 2)
            Assert.Equal("WAN,WAN,WAN,WAN", Toggles(app))
        End Using
    End Sub

    <Fact>
    Public Sub Games_ListedFromGamesXmlElseBuiltIn()
        Using app = Launcher.SignedIn()
            ' Returns the listed games and the selected one as a single string: "a,b,c|selected".
            Dim items = Function() app.Ui(Function() String.Join(",", app.Form.cmbGame.Items.Cast(Of String)()) & "|" & CStr(app.Form.cmbGame.SelectedItem))
            ' The Games.xml laid out by the constructor lists four games, and spikeofe is
            ' preselected even though it is not first in the list.
            Assert.Equal("bassdx,spikeofe,vf3,scud|spikeofe", items())

            ' Without spikeofe the first game is selected; duplicates are listed once
            Dim xml = Path.Combine(Launcher.EmulatorConfig, "Games.xml")
            ' vf3 appears twice in the file but must be listed once. With no spikeofe in the file,
            ' the first listed game, vf3, is selected.
            File.WriteAllText(xml, "<games><game name=""vf3""/><game name=""scud""/><game name=""vf3""/></games>")
            app.Restart()
            Assert.Equal("vf3,scud|vf3", items())

            ' Without Games.xml, the program falls back to its built-in pair of games, again with
            ' spikeofe selected.
            File.Delete(xml)
            app.Restart()
            Assert.Equal("spikeofe,bassdx|spikeofe", items())
        End Using
    End Sub

    <Fact>
    Public Sub HostName_RandomSuffixUntilEditedThenSavedWithoutDigits()
        Using app = Launcher.SignedIn()
            ' On first start the default name gets a random suffix of exactly four digits.
            Assert.Matches("^YOUR_HOST_NAME\d{4}$", app.Ui(Function() app.Form.txtServerName.Text))
            ' The name is saved when the window closes, with its trailing digits stripped.
            ' Lounge1234 is saved as Lounge, and that is reopened as is, with no new suffix.
            app.Ui(Sub() app.Form.txtServerName.Text = "Lounge1234")
            app.Restart()
            Assert.Equal("Lounge", Launcher.IniValue(Launcher.HostIni, "ServerName"))
            Assert.Equal("Lounge", app.Ui(Function() app.Form.txtServerName.Text))

            ' Saved unchanged: the random suffix is stripped again, so the next start draws a new one
            app.Ui(Sub() app.Form.txtServerName.Text = "YOUR_HOST_NAME4821")
            app.Restart()
            Assert.Equal("YOUR_HOST_NAME", Launcher.IniValue(Launcher.HostIni, "ServerName"))
            Assert.Matches("^YOUR_HOST_NAME\d{4}$", app.Ui(Function() app.Form.txtServerName.Text))
        End Using
    End Sub

    <Fact>
    Public Sub CodecAndEncoder_ClickFlipsAndWritesGlobalOfAllFour()
        Using app = Launcher.SignedIn()
            ' Slot 2's [Global] lacks both keys, and another section follows it
            File.WriteAllLines(Ini(2), File.ReadAllLines(Ini(2)).Where(Function(l) Not l.StartsWith("Codec") AndAlso Not l.StartsWith("VideoEncoder")))

            ' One click on each button gives H264 and FFMPEG, and all four ini files get both
            ' values.
            app.Click(app.Form.btnCodec)
            app.Click(app.Form.btnVideoEncoder)
            Assert.Equal("Codec: H264", app.Ui(Function() app.Form.btnCodec.Text))
            Assert.Equal("Encoder: FFMPEG", app.Ui(Function() app.Form.btnVideoEncoder.Text))
            For slot = 1 To 4
                Assert.Equal("H264", Launcher.IniValue(Ini(slot), "Codec"))
                Assert.Equal("FFMPEG", Launcher.IniValue(Ini(slot), "VideoEncoder"))
            Next
            ' Slot 2 ends up with exactly one Codec line, so the key was added once and not
            ' duplicated.
            Assert.Single(File.ReadAllLines(Ini(2)), Function(l) l.StartsWith("Codec"))

            ' A second click gives H265, which is written to the fourth slot's ini as well.
            app.Click(app.Form.btnCodec)
            Assert.Equal("Codec: H265", app.Ui(Function() app.Form.btnCodec.Text))
            Assert.Equal("H265", Launcher.IniValue(Ini(4), "Codec"))
        End Using
    End Sub

    <Fact>
    Public Sub Lunch_StartsOneInstanceWithSelectedRomAndItsIni()
        Using app = Launcher.SignedIn()
            app.Ui(Sub() app.Form.cmbGame.SelectedItem = "vf3")
            ' Launching slot 2 starts exactly one emulator. Instances reads each process's /proc
            ' cmdline and turns the NUL separators into spaces, which is why a trailing space
            ' follows the ini argument.
            app.Click(app.Form.btnLunch02)
            app.WaitUntil(Function() Launcher.Instances().Count = 1, "one instance")
            Assert.EndsWith("Supermodel3-NorroRo-Streaming-ffmpeg\ROMs\vf3.zip -ini=Supermodel_02.ini ", Launcher.Instances().Single())

            ' CMD Window starts it through the shell
            app.Ui(Sub() app.Form.chkCMD.Checked = True)
            ' With CMD Window checked, the launch goes through the shell. The emulator's own
            ' command line must still end with the same ROM and ini arguments.
            app.Click(app.Form.btnLunch04)
            app.WaitUntil(Function() Launcher.Instances().Count = 2, "a second instance")
            Assert.Contains(Launcher.Instances(), Function(c) c.EndsWith("vf3.zip -ini=Supermodel_04.ini "))
        End Using
    End Sub

    <Fact>
    Public Sub Start_RewritesIniFilesThenStartsFourInstances()
        Using app = Launcher.SignedIn()
            app.PlugPads(1)
            app.Ui(Sub() app.Form.txtServerName.Text = "Arcade")

            ' START first rewrites all four ini files and then starts one instance per slot. Ten
            ' seconds are allowed for all four.
            app.Click(app.Form.btnStart)
            app.WaitUntil(Function() Launcher.Instances().Count = 4, "four instances", 10)
            ' Each ServerName is the typed name plus a hyphen and the current UI culture name, for
            ' example Arcade-en-US.
            Dim suffix = "-" & Globalization.CultureInfo.CurrentUICulture.Name
            For slot = 1 To 4
                ' Streaming is 0 only for slot 1, the one LOCAL slot when a single pad is plugged,
                ' and 1 for the other three.
                Assert.Equal(If(slot = 1, "0", "1"), Launcher.IniValue(Ini(slot), "Streaming"))
                Assert.Equal("Arcade" & suffix, Launcher.IniValue(Ini(slot), "ServerName"))
                Dim args = $"spikeofe.zip -ini=Supermodel_0{slot}.ini "
                Assert.Contains(Launcher.Instances(), Function(c) c.EndsWith(args))
            Next
            Assert.False(app.Ui(Function() app.Form.btnStart.Enabled OrElse app.Form.btnToggleP1.Enabled OrElse app.Form.btnToggleP4.Enabled))
        End Using
    End Sub

    <Fact>
    Public Sub Stop_EndsEveryInstanceAndClearsPlayers()
        Using app = Launcher.SignedIn()
            app.Click(app.Form.btnStart)
            app.WaitUntil(Function() Launcher.Instances().Count = 4, "four instances", 10)
            ' A player and a spectator are written for slot 1 while the game runs, so that the
            ' stop can be shown to clear them.
            Launcher.Db("PUT", "hosts/127-0-0-1/Slot1", "{""Player"":""alice"",""Spectator"":""bob""}")
            app.WaitUntil(Function() app.Ui(Function() app.Form.lblP1User1.Text) = "alice", "the player")

            app.Click(app.Form.btnStop)
            app.WaitUntil(Function() app.Ui(Function() app.Form.btnStart.Enabled), "START", 10)
            Assert.Empty(Launcher.Instances())
            Assert.Equal("", app.Ui(Function() app.Form.lblP1User1.Text & app.Form.lblP1User2.Text))

            ' STOP during the launch: the slots not yet started stay stopped and no slot post follows the game over
            app.Click(app.Form.btnStart)
            ' This half second lets START begin launching, so that STOP lands in the middle of the
            ' launch.
            Threading.Thread.Sleep(500)
            app.Click(app.Form.btnStop)
            app.WaitUntil(Function() app.Ui(Function() app.Form.btnStart.Enabled), "START", 10)
            ' The extra wait gives any slot that was still pending time to start. None may start,
            ' and the last printed line must be the game over.
            Threading.Thread.Sleep(1500)
            Assert.Empty(Launcher.Instances())
            Assert.EndsWith("game over", app.Printed())
        End Using
    End Sub

    <Fact>
    Public Sub Close_WhileRunningEndsInstancesThenSavesHostName()
        Using app = Launcher.SignedIn()
            app.Ui(Sub() app.Form.txtServerName.Text = "Night Room")
            app.Click(app.Form.btnStart)
            app.WaitUntil(Function() Launcher.Instances().Count = 4, "four instances", 10)

            ' Closing while the game runs must first end all four instances and then save the host
            ' name, including its space.
            app.Ui(Sub() app.Form.Close())
            app.WaitUntil(AddressOf app.Closed, "the window to close", 10)
            Assert.Empty(Launcher.Instances())
            Assert.Equal("Night Room", Launcher.IniValue(Launcher.HostIni, "ServerName"))
        End Using
    End Sub

End Class
