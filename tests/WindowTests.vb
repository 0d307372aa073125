''' <summary>The window: its look, the CUDA warning, Always On Top and closing.</summary>
Public Class WindowTests

    <Fact>
    Public Sub Window_OpensWithIconTitleAndGlowBorders()
        Using app = Launcher.SignedIn()
            app.Ui(Sub()
                       Dim f = app.Form
                       Assert.NotNull(f.Icon)
                       Assert.Equal("Streaming Launcher", f.pnlMain.Title)
                       ' This draws the panel into a bitmap and checks the pixel one column in
                       ' from the left edge at mid-height against BorderColor.
                       Using bmp As New Bitmap(f.pnlMain.Width, f.pnlMain.Height)
                           f.pnlMain.DrawToBitmap(bmp, New Rectangle(Point.Empty, bmp.Size))
                           Assert.Equal(f.pnlMain.BorderColor.ToArgb(), bmp.GetPixel(1, f.pnlMain.Height \ 2).ToArgb())
                       End Using
                       ' A new GlowColor is painted at the next paint
                       f.btnStop.GlowColor = Color.FromArgb(10, 200, 30)
                       Using bmp As New Bitmap(f.btnStop.Width, f.btnStop.Height)
                           f.btnStop.DrawToBitmap(bmp, New Rectangle(Point.Empty, bmp.Size))
                           ' The left-edge pixel at mid-height must already show the new
                           ' GlowColor, so setting the property alone leads to a repaint with it.
                           Assert.Equal(Color.FromArgb(10, 200, 30).ToArgb(), bmp.GetPixel(0, f.btnStop.Height \ 2).ToArgb())
                       End Using
                   End Sub)
        End Using
    End Sub

    <Fact>
    Public Sub Cuda_WarnsWithoutToolkitAndStillOpens()
        Using app As New Launcher()
            ' This clears the variable that the constructor pointed at the temp folder, so the
            ' toolkit check fails on this start.
            Environment.SetEnvironmentVariable("CUDA_PATH_V13_3", Nothing)
            app.Start()
            Dim box = app.WaitForBox("警告")
            ' The warning comes before Shown, so IsShown stays False until OK is clicked, and only
            ' then does the window open and sign in.
            Assert.False(app.IsShown)
            Launcher.Answer(box, DialogResult.OK)
            app.WaitUntil(Function() app.IsShown, "the window")
            app.WaitForSignIn()

            ' With the toolkit folder set, no warning
            Environment.SetEnvironmentVariable("CUDA_PATH_V13_3", Path.GetTempPath())
            app.Restart()
            ' With the variable set again, no warning box may be open after the restart.
            Assert.DoesNotContain(Application.OpenForms.Cast(Of Form)().ToList(), Function(f) f.Text = "警告")
        End Using
    End Sub

    <Fact>
    Public Sub AlwaysOnTop_EachClickFlipsTextAndTopMost()
        Using app = Launcher.SignedIn()
            app.Click(app.Form.btnAlwaysOnTop)
            Assert.True(app.Ui(Function() app.Form.TopMost))
            Assert.Equal("Always On Top: ON", app.Ui(Function() app.Form.btnAlwaysOnTop.Text))
            app.Click(app.Form.btnAlwaysOnTop)
            Assert.False(app.Ui(Function() app.Form.TopMost))
            Assert.Equal("Always On Top: OFF", app.Ui(Function() app.Form.btnAlwaysOnTop.Text))
        End Using
    End Sub

    <Fact>
    Public Sub DllFolder_LoadsALibraryByNameOnceAFormExists()
        Dim dllDir = Path.Combine(Launcher.AppDir, "dll")
        Directory.CreateDirectory(dllDir)
        ' Copies the services executable into the dll folder under the library name Services.dll.
        File.Copy(Path.Combine(Launcher.Stubs, "Services", "bin", "Services.exe"), Path.Combine(dllDir, "Services.dll"), True)
        Try
            Using Launcher.SignedIn()
                ' While a form exists, loading by the bare name Services succeeds. An unknown name
                ' must still throw FileNotFoundException.
                Assert.Equal("Services", Reflection.Assembly.Load("Services").GetName().Name)
                Assert.Throws(Of FileNotFoundException)(Function() Reflection.Assembly.Load("NoSuchLibrary"))
            End Using
        Finally
            ' The folder is removed even on failure, so later tests load nothing from it.
            Directory.Delete(dllDir, True)
        End Try
    End Sub

    <Fact>
    Public Sub Closing_SavesHostNameAndStopsTimer()
        Using app = Launcher.SignedIn()
            Dim form = app.Form
            app.Ui(Sub() form.txtServerName.Text = "Room Alpha")
            app.CloseWindow()
            Assert.Equal("Room Alpha", Launcher.IniValue(Launcher.HostIni, "ServerName"))
            ' The private _ctrlTimer field is read by reflection. After closing, the timer must be
            ' disabled, so that it no longer polls the pads.
            Dim timer = CType(GetType(Form1).GetField("_ctrlTimer", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(form), Timer)
            Assert.False(timer.Enabled)
        End Using
    End Sub

End Class
