Imports System.Collections.Concurrent
Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' One run of the program for a test: the stand-in files laid out beside the launcher, the
''' stand-in services started, and Form1 running its own message loop.
''' </summary>
Public Class Launcher
    Implements IDisposable

    Public Shared ReadOnly AppDir As String = ProgramBaseDirectory()
    Public Shared ReadOnly Stubs As String = FindStubs()
    Public Shared ReadOnly EmulatorConfig As String = Path.Combine(AppDir, "Supermodel3-NorroRo-Streaming-ffmpeg", "Config")
    Public Shared ReadOnly HostIni As String = Path.Combine(AppDir, "01", "Config", "Supermodel.ini")
    Public Shared ReadOnly PadDir As String = Path.Combine(Path.GetTempPath(), "tordenia-pads")

    ''' <summary>Lines printed by the stand-in services.</summary>
    Public ReadOnly Output As New ConcurrentQueue(Of String)
    Public Form As Form1
    Public Property IsShown As Boolean
    Private ReadOnly _services As Process
    Private _closed As Boolean = True

    ''' <summary>Lays out the stand-in files and starts the services; Start runs the program.</summary>
    Public Sub New(Optional servicesArgs As String = "")
        For Each folder In {"Supermodel3-NorroRo-Streaming-ffmpeg", "01"}
            If Directory.Exists(Path.Combine(AppDir, folder)) Then Directory.Delete(Path.Combine(AppDir, folder), True)
            FileIO.FileSystem.CopyDirectory(Path.Combine(Stubs, folder), Path.Combine(AppDir, folder))
        Next
        File.Copy(Path.Combine(Stubs, "discord.ini"), Path.Combine(AppDir, "discord.ini"), True)
        Dim emulator = Path.Combine(AppDir, "Supermodel3-NorroRo-Streaming-ffmpeg", "supermodel.exe")
        File.Copy(Path.Combine(Stubs, "Supermodel", "bin", "supermodel.exe"), emulator)
        Process.Start("chmod", "+x """ & emulator & """").WaitForExit()
        If Directory.Exists(PadDir) Then Directory.Delete(PadDir, True)
        Directory.CreateDirectory(PadDir)
        Environment.SetEnvironmentVariable("XINPUT_DEVICE_DIR", PadDir)
        Environment.SetEnvironmentVariable("CUDA_PATH_V13_3", Path.GetTempPath())
        Dim bin = Path.Combine(Stubs, "bin")
        Dim pathVar = Environment.GetEnvironmentVariable("PATH")
        If Not pathVar.StartsWith(bin) Then Environment.SetEnvironmentVariable("PATH", bin & ":" & pathVar)

        Dim psi As New ProcessStartInfo("mono", """" & Path.Combine(Stubs, "Services", "bin", "Services.exe") & """ " & servicesArgs) With {
            .UseShellExecute = False, .RedirectStandardOutput = True}
        _services = Process.Start(psi)
        AddHandler _services.OutputDataReceived, Sub(s, e) If e.Data IsNot Nothing Then Output.Enqueue(e.Data)
        _services.BeginOutputReadLine()
        WaitUntil(Function() _services.HasExited OrElse Output.Any(Function(l) l.Contains("listening")), "the services to start")
        Assert.False(_services.HasExited, "the services did not start")
    End Sub

    ''' <summary>
    ''' The UI thread that runs every Form1 of the test run: under Mono, awaits in a form resume
    ''' on the first thread that ran a message loop. Application.Exit ends a loop, so it runs again.
    ''' </summary>
    Private Shared ReadOnly UiThread As Control = StartUiThread()

    Private Shared Function StartUiThread() As Control
        Dim ready As New ManualResetEventSlim()
        Dim pump As Control = Nothing
        Dim t As New Thread(Sub()
                                pump = New Control()
                                pump.CreateControl()
                                ready.Set()
                                Do
                                    Application.Run()
                                Loop
                            End Sub)
        t.SetApartmentState(ApartmentState.STA)
        t.IsBackground = True
        t.Start()
        ready.Wait()
        Return pump
    End Function

    ''' <summary>Opens a new Form1 as the program does, and waits until its window exists.</summary>
    Public Sub Start()
        IsShown = False
        _closed = False
        Dim f = CType(UiThread.Invoke(Function() New Form1()), Form1)
        AddHandler f.Shown, Sub() IsShown = True
        AddHandler f.FormClosed, Sub() _closed = True
        UiThread.BeginInvoke(Sub() f.Show())
        Form = f
        WaitUntil(Function() f.IsHandleCreated, "Form1's window")
    End Sub

    ''' <summary>Starts the program and waits for the sign-in to enable START.</summary>
    Public Shared Function SignedIn(Optional servicesArgs As String = "") As Launcher
        Dim app As New Launcher(servicesArgs)
        Try
            app.Start()
            app.WaitForSignIn()
        Catch
            app.Dispose()
            Throw
        End Try
        Return app
    End Function

    ''' <summary>Waits until Form1_Load has set the host name and the sign-in has enabled START.</summary>
    Public Sub WaitForSignIn()
        WaitUntil(Function() IsShown AndAlso Ui(Function() Form.btnStart.Enabled AndAlso Form.txtServerName.Text <> "NorroRo"), "the sign-in")
    End Sub

    ''' <summary>Closes the window and starts the program again on the same files.</summary>
    Public Sub Restart()
        CloseWindow()
        Start()
        WaitForSignIn()
    End Sub

    Public Sub CloseWindow()
        Ui(Sub() Form.Close())
        WaitUntil(AddressOf Closed, "the window to close")
    End Sub

    ''' <summary>Closed, or disposed by Application.Exit, which raises no FormClosed under Mono.</summary>
    Public Function Closed() As Boolean
        Return _closed OrElse Form.IsDisposed
    End Function

    ''' <summary>Clicks a button as a user does.</summary>
    Public Sub Click(button As Button)
        Ui(Sub() button.PerformClick())
    End Sub

    ''' <summary>Clicks a button whose handler opens a modal box, without waiting for it.</summary>
    Public Sub ClickNoWait(button As Button)
        Form.BeginInvoke(New Action(Sub() button.PerformClick()))
    End Sub

    ''' <summary>The text that the services printed.</summary>
    Public Function Printed() As String
        Return String.Join(vbLf, Output)
    End Function

    Public Function Ui(Of T)(f As Func(Of T)) As T
        Return CType(Form.Invoke(f), T)
    End Function

    Public Sub Ui(a As Action)
        Form.Invoke(a)
    End Sub

    Public Sub WaitUntil(condition As Func(Of Boolean), what As String, Optional seconds As Integer = 15)
        Dim deadline = DateTime.Now.AddSeconds(seconds)
        Do Until condition()
            If DateTime.Now > deadline Then Throw New TimeoutException("Timed out waiting for " & what)
            Thread.Sleep(100)
        Loop
    End Sub

    ''' <summary>Plugs pads js0 to js(count - 1) and waits until the window counts them.</summary>
    Public Sub PlugPads(count As Integer)
        For i = 0 To count - 1
            File.WriteAllText(Path.Combine(PadDir, "js" & i), "")
        Next
        WaitUntil(Function() Ui(Function() Form.lblCtrlCount.Text) = "Controllers: " & count, count & " pads", 2)
    End Sub

    ''' <summary>Waits for a visible message box with this caption.</summary>
    Public Function WaitForBox(caption As String) As Form
        Dim box As Form = Nothing
        WaitUntil(Function()
                      box = Application.OpenForms.Cast(Of Form)().ToList().FirstOrDefault(Function(f) f.Visible AndAlso f.Text = caption AndAlso TypeOf f IsNot Form1)
                      Return box IsNot Nothing
                  End Function, "the box " & caption)
        Return box
    End Function

    Public Shared Function BoxText(box As Form) As String
        Return CStr(box.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(box))
    End Function

    ''' <summary>Clicks the box's button that gives this result.</summary>
    Public Shared Sub Answer(box As Form, result As DialogResult)
        Dim buttons = CType(box.GetType().GetField("buttons", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(box), Button())
        box.Invoke(Sub() buttons.First(Function(b) b IsNot Nothing AndAlso b.Text.Replace("&", "") = result.ToString()).PerformClick())
    End Sub

    ''' <summary>The command lines of the running emulator instances.</summary>
    Public Shared Function Instances() As List(Of String)
        Dim lines As New List(Of String)
        For Each p In Process.GetProcessesByName("supermodel")
            Try : lines.Add(File.ReadAllText($"/proc/{p.Id}/cmdline").Replace(ChrW(0), " "c)) : Catch : End Try
        Next
        Return lines
    End Function

    ''' <summary>The [Global] value of a key in an ini file.</summary>
    Public Shared Function IniValue(iniPath As String, key As String) As String
        Dim inGlobal = False
        For Each raw In File.ReadAllLines(iniPath)
            Dim line = raw.Trim()
            If line.StartsWith("[") Then inGlobal = line.Trim("["c, "]"c, " "c) = "Global"
            If inGlobal AndAlso line.StartsWith(key & " ") Then Return line.Split("="c)(1).Trim()
        Next
        Return Nothing
    End Function

    ''' <summary>Sends a request to the database stand-in at the launcher's own address.</summary>
    Public Shared Sub Db(method As String, dbPath As String, Optional json As String = Nothing)
        Using http As New Net.Http.HttpClient()
            Dim req As New Net.Http.HttpRequestMessage(New Net.Http.HttpMethod(method), System.Configuration.ConfigurationManager.AppSettings("FirebaseDatabaseUrl") & dbPath & ".json")
            If json IsNot Nothing Then req.Content = New Net.Http.StringContent(json)
            http.SendAsync(req).Result.EnsureSuccessStatusCode()
        End Using
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Try
            If Not Closed() Then CloseWindow()
            WaitUntil(AddressOf CallbackPortFree, "the sign-in to end")
        Catch
        End Try
        For Each p In Process.GetProcessesByName("supermodel")
            Try : p.Kill() : Catch : End Try
        Next
        Try : _services.Kill() : Catch : End Try
        _services.WaitForExit(5000)
    End Sub

    ''' <summary>
    ''' The program's base directory ends with a separator, which LaunchInstance relies on; the
    ''' test domain's has none, so it is given the program's form.
    ''' </summary>
    Private Shared Function ProgramBaseDirectory() As String
        Dim setup = CType(GetType(AppDomain).GetMethod("getSetup", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(AppDomain.CurrentDomain, Nothing), AppDomainSetup)
        If Not setup.ApplicationBase.EndsWith("/") Then setup.ApplicationBase &= "/"
        Return AppDomain.CurrentDomain.BaseDirectory
    End Function

    ''' <summary>True once no sign-in holds the launcher's callback port.</summary>
    Private Shared Function CallbackPortFree() As Boolean
        Dim port = New Uri(System.Configuration.ConfigurationManager.AppSettings("DiscordRedirectUri")).Port
        Try
            Dim probe As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, port)
            probe.Start()
            probe.Stop()
            Return True
        Catch
            Return False
        End Try
    End Function

    Private Shared Function FindStubs() As String
        Dim dir = New DirectoryInfo(AppDir)
        Do Until Directory.Exists(Path.Combine(dir.FullName, "stubs"))
            dir = dir.Parent
        Loop
        Return Path.Combine(dir.FullName, "stubs")
    End Function
End Class
