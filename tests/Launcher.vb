Imports System.Collections.Concurrent
Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' One run of the program for a test: the stand-in files laid out beside the launcher, the
''' stand-in services started, and Form1 running its own message loop.
''' </summary>
Public Class Launcher
    Implements IDisposable

    Public Shared ReadOnly AppDir As String = AppDomain.CurrentDomain.BaseDirectory
    Public Shared ReadOnly Stubs As String = FindStubs()
    Public Shared ReadOnly EmulatorConfig As String = Path.Combine(AppDir, "Supermodel3-NorroRo-Streaming-ffmpeg", "Config")
    Public Shared ReadOnly HostIni As String = Path.Combine(AppDir, "01", "Config", "Supermodel.ini")
    Public Shared ReadOnly PadDir As String = Path.Combine(Path.GetTempPath(), "tordenia-pads")

    ''' <summary>Lines printed by the stand-in services.</summary>
    Public ReadOnly Output As New ConcurrentQueue(Of String)
    Public Form As Form1
    Public Property IsShown As Boolean
    Private ReadOnly _services As Process
    Private _thread As Thread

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
        WaitUntil(Function() Output.Any(Function(l) l.Contains("listening")), "the services to start")
    End Sub

    ''' <summary>Runs Form1 on its own UI thread, as the program does, once its window exists.</summary>
    Public Sub Start()
        Dim created As New ManualResetEventSlim()
        Dim f As Form1 = Nothing
        IsShown = False
        _thread = New Thread(Sub()
                                 f = New Form1()
                                 AddHandler f.HandleCreated, Sub() created.Set()
                                 AddHandler f.Shown, Sub() IsShown = True
                                 Application.Run(f)
                             End Sub)
        _thread.SetApartmentState(ApartmentState.STA)
        _thread.IsBackground = True
        _thread.Start()
        Assert.True(created.Wait(30000), "Form1 has no window")
        Form = f
    End Sub

    ''' <summary>Starts the program and waits for the sign-in to enable START.</summary>
    Public Shared Function SignedIn(Optional servicesArgs As String = "") As Launcher
        Dim app As New Launcher(servicesArgs)
        app.Start()
        app.WaitForSignIn()
        Return app
    End Function

    Public Sub WaitForSignIn()
        WaitUntil(Function() Ui(Function() Form.btnStart.Enabled), "the sign-in")
    End Sub

    ''' <summary>Closes the window and starts the program again on the same files.</summary>
    Public Sub Restart()
        CloseWindow()
        Start()
        WaitForSignIn()
    End Sub

    Public Sub CloseWindow()
        Ui(Sub() Form.Close())
        Assert.True(_thread.Join(20000), "the window did not close")
    End Sub

    Public Function Closed() As Boolean
        Return Not _thread.IsAlive
    End Function

    ''' <summary>Clicks a button as a user does.</summary>
    Public Sub Click(button As Button)
        Ui(Sub() button.PerformClick())
    End Sub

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
            If _thread IsNot Nothing AndAlso _thread.IsAlive Then CloseWindow()
        Catch
        End Try
        For Each p In Process.GetProcessesByName("supermodel")
            Try : p.Kill() : Catch : End Try
        Next
        Try : _services.Kill() : Catch : End Try
        _services.WaitForExit(5000)
    End Sub

    Private Shared Function FindStubs() As String
        Dim dir = New DirectoryInfo(AppDir)
        Do Until Directory.Exists(Path.Combine(dir.FullName, "stubs"))
            dir = dir.Parent
        Loop
        Return Path.Combine(dir.FullName, "stubs")
    End Function
End Class
