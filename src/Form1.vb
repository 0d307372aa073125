' Runs a host launcher window. After a sign-in and server-membership check, it starts up to four
' supermodel.exe instances, one per player slot, each reading its own Supermodel_0N.ini. Before
' START it rewrites the Global section of those files from the form's state. A one-second timer
' counts connected XInput controllers and labels the first that many slots LOCAL and the rest WAN,
' and those labels drive the Streaming value. While _isRunning is True, a realtime Firebase feed
' filtered to this host's id fills the slot name labels and can mirror them to Discord. STOP or
' closing the form ends every supermodel process, posting WM_CLOSE first and killing whatever
' remains after two seconds.
Imports System.IO
Imports System.Runtime.InteropServices

Public Class Form1

    ''' <summary>
    ''' Nothing until Form1_Load creates it; Form1_Load awaits InitializeAsync before it subscribes
    ''' or reads the remote version.
    ''' </summary>
    Private _firebase As FirebaseMatchingClient

    ' Firebase Realtimeサブスクリプション
    Private _firebaseSub As IDisposable

    ' 複数コントローラー状態管理
    Private _ctrlTimer As System.Windows.Forms.Timer
    ''' <summary>
    ''' Starts False; Form1_Load applies it to TopMost, and the button flips it afterwards.
    ''' </summary>
    Private _isAlwaysOnTop As Boolean = False
    ''' <summary>
    ''' True from the start of btnStart_Click until ExecuteShutdownAsync finishes. It stops
    ''' CheckControllers from relabeling, lets UpdatePlayerDisplay accept host updates, is checked
    ''' between launches, and makes FormClosing run the shutdown first.
    ''' </summary>
    Private _isRunning As Boolean = False
    ''' <summary>
    ''' A dash plus the UI culture name, appended to ServerName in every slot ini; it stays empty
    ''' until Form1_Load fills it.
    ''' </summary>
    Private _osLanguage As String = ""

    ''' <summary>
    ''' Parsed with Version.TryParse against the remote value at load, so it must stay a dotted
    ''' numeric string or the update check is skipped.
    ''' </summary>
    Private version_s As String = "1.0.6"

    ''' <summary>
    ''' The helper also receives the public IP in Form1_Load when the lookup succeeds.
    ''' </summary>
    Private _discord As New DiscordHelper()
    ''' <summary>
    ''' Four entries, index 0 for P1. UpdatePlayerDisplay replaces the whole array on each host
    ''' update, and START resets it to four Nothing entries.
    ''' </summary>
    Private _lastSlotUsers(3) As String   ' 各スロットの最後の投稿済みユーザーリスト

    ''' <summary>
    ''' The public IP with dots turned into dashes. It stays empty if the lookup failed; then the
    ''' subscription filter passes every host and kicks send an empty id.
    ''' </summary>
    Private _myHostId As String = ""

    ' このホストに接続されているコントローラー数（全てLOCAL扱い）
    Private _connectedCount As Integer = 0

    ''' <summary>
    ''' Index 0 to 3 maps to XInput user One to Four and also to slots P1 to P4. Form1_Load creates
    ''' the array before it starts the timer that reads it.
    ''' </summary>
    Private _controllers As SharpDX.XInput.Controller()

    ''' <summary>
    ''' False stands for H265 and True for H264, as btnCodec_Click maps them.
    ''' </summary>
    Private _codecIsH264 As Boolean = False

    ''' <summary>
    ''' False stands for AUTO and True for FFMPEG, as btnVideoEncoder_Click maps them.
    ''' </summary>
    Private _videoEncoderIsFFmpeg As Boolean = False

    ''' <summary>
    ''' CUDA driver API entry. It returns 0 on success and fills the version as major*1000 +
    ''' minor*10. If nvcuda.dll is missing, the call throws DllNotFoundException, which
    ''' IsCudaVersionInstalled catches.
    ''' </summary>
    <DllImport("nvcuda.dll", EntryPoint:="cuDriverGetVersion", CallingConvention:=CallingConvention.StdCall)>
    Private Shared Function cuDriverGetVersion(ByRef driverVersion As Integer) As Integer
    End Function

    ''' <summary>
    ''' PostMessage only queues the message and returns without waiting, which is why
    ''' ExecuteShutdownAsync sleeps before its kill pass.
    ''' </summary>
    <DllImport("user32.dll", EntryPoint:="PostMessage", CharSet:=CharSet.Auto)>
    Private Shared Function PostMessage(ByVal hWnd As IntPtr, ByVal Msg As UInteger, ByVal wParam As IntPtr, ByVal lParam As IntPtr) As Boolean
    End Function

    ''' <summary>
    ''' A shared constructor runs before Form1 is first used, so the resolver is registered before
    ''' any instance code needs an assembly from the dll folder.
    ''' </summary>
    Shared Sub New()
        AddHandler AppDomain.CurrentDomain.AssemblyResolve, AddressOf ResolveAssemblies
    End Sub

    ''' <summary>dll フォルダから参照アセンブリを読み込む</summary>
    Private Shared Function ResolveAssemblies(sender As Object, args As ResolveEventArgs) As Reflection.Assembly
        ' AssemblyResolve is raised only after normal probing fails. Only the simple name is used,
        ' so "SharpDX.XInput, Version=…" maps to dll\SharpDX.XInput.dll and version or key token
        ' are ignored. Returning Nothing lets the original load failure surface.
        Dim dllDir As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "dll")
        Dim asmName As New Reflection.AssemblyName(args.Name)
        Dim dllPath As String = Path.Combine(dllDir, asmName.Name & ".dll")
        If File.Exists(dllPath) Then
            Return Reflection.Assembly.LoadFrom(dllPath)
        Else
            Return Nothing
        End If
    End Function

#Region "複数コントローラー対応"
    Private Sub btnAlwaysOnTop_Click(sender As Object, e As EventArgs) Handles btnAlwaysOnTop.Click
        _isAlwaysOnTop = Not _isAlwaysOnTop
        Me.TopMost = _isAlwaysOnTop
        btnAlwaysOnTop.Text = "Always On Top: " & If(_isAlwaysOnTop, "ON", "OFF")
    End Sub

    Private Sub btnCodec_Click(sender As Object, e As EventArgs) Handles btnCodec.Click
        ' The flag is flipped first, so the button text and every ini file get the new value in
        ' one click.
        _codecIsH264 = Not _codecIsH264
        Dim codecValue As String = If(_codecIsH264, "H264", "H265")
        btnCodec.Text = "Codec: " & codecValue

        Dim basePath As String = System.AppDomain.CurrentDomain.BaseDirectory
        ' Targets Supermodel_01.ini to Supermodel_04.ini; {i:00} pads 1 to "01". A missing file is
        ' skipped, so fewer than four may change.
        For i = 1 To 4
            Dim iniPath = Path.Combine(basePath, "Supermodel3-NorroRo-Streaming-ffmpeg", "Config", $"Supermodel_{i:00}.ini")
            If File.Exists(iniPath) Then
                SetIniValue(iniPath, "Global", "Codec", codecValue)
            End If
        Next
    End Sub

    Private Sub btnVideoEncoder_Click(sender As Object, e As EventArgs) Handles btnVideoEncoder.Click
        _videoEncoderIsFFmpeg = Not _videoEncoderIsFFmpeg
        Dim encoderValue As String = If(_videoEncoderIsFFmpeg, "FFMPEG", "AUTO")
        btnVideoEncoder.Text = "Encoder: " & encoderValue

        Dim basePath As String = System.AppDomain.CurrentDomain.BaseDirectory
        ' Same four files as the codec loop, here writing the VideoEncoder key.
        For i = 1 To 4
            Dim iniPath = Path.Combine(basePath, "Supermodel3-NorroRo-Streaming-ffmpeg", "Config", $"Supermodel_{i:00}.ini")
            If File.Exists(iniPath) Then
                SetIniValue(iniPath, "Global", "VideoEncoder", encoderValue)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Rewrites the whole file. Lines outside the target section, and other keys inside it, are
    ''' copied verbatim. Each matching key line in the section becomes "key = value" with normalized
    ''' spacing.
    ''' </summary>
    Private Sub SetIniValue(filePath As String, section As String, key As String, value As String)
        Dim lines = File.ReadAllLines(filePath)
        Dim bInSection = False
        Dim bFound = False
        Dim headerEnd = -1
        Dim sb As New System.Text.StringBuilder

        For Each line As String In lines
            Dim trimmed = line.Trim()
            If trimmed.StartsWith("[") AndAlso trimmed.EndsWith("]") Then
                ' Each bracketed line resets bInSection, so a later section with another name ends
                ' the match. The name inside the brackets is trimmed and compared
                ' case-insensitively, so "[ global ]" matches "Global".
                bInSection = (String.Compare(trimmed.Substring(1, trimmed.Length - 2).Trim(), section, StringComparison.OrdinalIgnoreCase) = 0)
            End If

            ' The prefix test is only a filter. The next check compares the whole name before '=',
            ' so a line such as "CodecMode = x" is not taken for "Codec".
            If bInSection AndAlso trimmed.StartsWith(key, StringComparison.OrdinalIgnoreCase) Then
                Dim eq = trimmed.IndexOf("="c)
                If eq >= 0 AndAlso trimmed.Substring(0, eq).Trim().Equals(key, StringComparison.OrdinalIgnoreCase) Then
                    sb.AppendLine(key & " = " & value)
                    bFound = True
                    ' The replacement is already appended, so the original line is skipped here.
                    Continue For
                End If
            End If
            sb.AppendLine(line)
            ' The first line of the section is its header.
            If bInSection AndAlso headerEnd < 0 Then headerEnd = sb.Length
        Next

        ' A missing key is inserted directly under the section header, as UpdateIniFile does. If
        ' the file has no such section, nothing is added.
        If Not bFound AndAlso headerEnd >= 0 Then sb.Insert(headerEnd, key & " = " & value & Environment.NewLine)
        ' AppendLine uses Environment.NewLine, so the written file has uniform line endings and
        ' ends with a newline whatever the input used.
        File.WriteAllText(filePath, sb.ToString())
    End Sub

    ''' <summary>
    ''' このプロセスに接続されているコントローラー数をカウントしてボタンテキストを更新
    ''' 接続数以下のスロットを local、それより上を wan として表示する
    ''' </summary>
    Private Sub CheckControllers(sender As Object, e As EventArgs)
        If _isRunning Then Return  ' 実行中はボタン状態を変更しない

        ' Counts connected pads rather than noting their positions. An exception while reading
        ' IsConnected is treated as disconnected.
        Dim connectedCount = 0
        For i = 0 To 3
            Dim isConnect As Boolean = False
            Try : isConnect = _controllers(i).IsConnected : Catch : End Try
            If isConnect Then connectedCount += 1
        Next

        ' With 2 pads connected, P1 and P2 become LOCAL and P3 and P4 become WAN. UpdateIniFile
        ' later reads this text to choose Streaming. The buttons stay disabled either way.
        For p = 1 To 4
            Dim toggleBtn = GetToggleButton(p)
            If p <= connectedCount Then
                toggleBtn.Text = "LOCAL"
                toggleBtn.GlowColor = Color.FromArgb(0, 180, 220)
            Else
                toggleBtn.Text = "WAN"
                toggleBtn.GlowColor = Color.FromArgb(0, 238, 255)
            End If
            toggleBtn.Enabled = False
        Next

        ' Kept for BuildIsLocal, which feeds the Discord posts.
        _connectedCount = connectedCount
        lblCtrlCount.Text = "Controllers: " & connectedCount.ToString()
    End Sub

    Private Sub ToggleSlot(btn As CyberButton)

    End Sub

    Private Sub btnToggleP1_Click(sender As Object, e As EventArgs) Handles btnToggleP1.Click
        ToggleSlot(btnToggleP1)
    End Sub

    Private Sub btnToggleP2_Click(sender As Object, e As EventArgs) Handles btnToggleP2.Click
        ToggleSlot(btnToggleP2)
    End Sub

    Private Sub btnToggleP3_Click(sender As Object, e As EventArgs) Handles btnToggleP3.Click
        ToggleSlot(btnToggleP3)
    End Sub

    Private Sub btnToggleP4_Click(sender As Object, e As EventArgs) Handles btnToggleP4.Click
        ToggleSlot(btnToggleP4)
    End Sub

    ''' <summary>
    ''' Maps slot numbers 1 to 4 to their buttons; any other value returns Nothing.
    ''' </summary>
    Private Function GetToggleButton(playerIndex As Integer) As CyberButton
        Select Case playerIndex
            Case 1 : Return btnToggleP1
            Case 2 : Return btnToggleP2
            Case 3 : Return btnToggleP3
            Case 4 : Return btnToggleP4
            Case Else : Return Nothing
        End Select
    End Function

    ''' <summary>
    ''' Config/Games.xml を読み込み、コンボボックスにゲーム一覧を表示
    ''' </summary>
    Private Sub LoadGamesList()
        ' Cleared first so a repeated call does not duplicate entries.
        cmbGame.Items.Clear()

        Dim xmlPath = Path.Combine(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Supermodel3-NorroRo-Streaming-ffmpeg"), "Config", "Games.xml")
        If File.Exists(xmlPath) Then
            Try
                Dim doc As New System.Xml.XmlDocument()
                doc.Load(xmlPath)
                ' Picks every game element with a name attribute at any depth; empty or repeated
                ' names are skipped. A load or parse error is swallowed and leads to the fallback
                ' list below.
                Dim nodes = doc.SelectNodes("//game[@name]")
                For Each node As System.Xml.XmlNode In nodes
                    Dim gameName = node.Attributes("name").Value
                    If Not String.IsNullOrEmpty(gameName) AndAlso Not cmbGame.Items.Contains(gameName) Then
                        cmbGame.Items.Add(gameName)
                    End If
                Next
            Catch ex As Exception
            End Try
        End If

        ' XMLが空やエラーの場合のフォールバック
        If cmbGame.Items.Count = 0 Then
            cmbGame.Items.Add("spikeofe")
            cmbGame.Items.Add("bassdx")
        End If

        ' デフォルト選択
        Dim defaultIdx = cmbGame.Items.IndexOf("spikeofe")
        ' The list is never empty here because of the fallback, so index 0 always exists when the
        ' preferred name is absent.
        If defaultIdx >= 0 Then
            cmbGame.SelectedIndex = defaultIdx
        Else
            cmbGame.SelectedIndex = 0
        End If
    End Sub

    ''' <summary>選択中のゲームのROMパスを返す</summary>
    Private Function GetSelectedGameRom() As String
        ' Falls back to the same default name when nothing is selected. The leading backslash is
        ' there because callers append the result to workDir with &, giving workDir &
        ' "\ROMs\name.zip".
        Dim gameName As String = If(cmbGame.SelectedItem IsNot Nothing, cmbGame.SelectedItem.ToString(), "spikeofe")
        Return $"\ROMs\{gameName}.zip"
    End Function

#End Region

    Private Sub LaunchInstance(slotIndex As Integer)
        Dim workDir As String = System.AppDomain.CurrentDomain.BaseDirectory & "Supermodel3-NorroRo-Streaming-ffmpeg"
        Dim exePath As String = Path.Combine(workDir, "supermodel.exe")

        ' A missing executable makes the click do nothing, with no message.
        If Not File.Exists(exePath) Then Exit Sub

        Try
            Dim romPath As String = workDir & GetSelectedGameRom()
            Dim psi As New ProcessStartInfo()
            psi.FileName = exePath
            ' "0" & slotIndex produces Supermodel_01.ini to Supermodel_04.ini for slots 1 to 4,
            ' the same files the {i:00} formatting names elsewhere.
            psi.Arguments = $"""{romPath}"" -ini=Supermodel_0{slotIndex}.ini"
            psi.WorkingDirectory = workDir

            If chkCMD.Checked Then
                ' CMD表示モード: コンソールウィンドウを表示（デバッグ用）
                psi.CreateNoWindow = False
                psi.WindowStyle = ProcessWindowStyle.Normal
                psi.UseShellExecute = True
            Else
                ' 通常モード: ウィンドウを表示せずに起動する
                psi.CreateNoWindow = True
                psi.WindowStyle = ProcessWindowStyle.Hidden
                psi.UseShellExecute = False
            End If

            ' The started process is not kept; ExecuteShutdownAsync finds it later by process
            ' name. Start failures are swallowed.
            Process.Start(psi)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub btnLunch01_Click(sender As Object, e As EventArgs) Handles btnLunch01.Click
        LaunchInstance(1)
    End Sub

    Private Sub btnLunch02_Click(sender As Object, e As EventArgs) Handles btnLunch02.Click
        LaunchInstance(2)
    End Sub

    Private Sub btnLunch03_Click(sender As Object, e As EventArgs) Handles btnLunch03.Click
        LaunchInstance(3)
    End Sub

    Private Sub btnLunch04_Click(sender As Object, e As EventArgs) Handles btnLunch04.Click
        LaunchInstance(4)
    End Sub

    ''' <summary>
    ''' Supermodel_XX.ini の Global セクションの Streaming と ServerName を更新
    ''' </summary>
    Private Sub UpdateIniFile(playerIndex As Integer)
        ' btnStart_Click calls this for all four slots inside Task.Run, and the launch waits until
        ' all four have been written.
        Dim workDir As String = Path.Combine(System.AppDomain.CurrentDomain.BaseDirectory & "Supermodel3-NorroRo-Streaming-ffmpeg", "Config")
        Dim iniPath = Path.Combine(workDir, $"Supermodel_{playerIndex:00}.ini")
        If Not File.Exists(iniPath) Then Return

        Dim iniLines = File.ReadAllLines(iniPath).ToList()
        ' The toggle text sets the default: "WAN" gives 1 and "LOCAL" gives 0.
        Dim streamingValue = If(GetToggleButton(playerIndex).Text = "WAN", "1", "0")

        ' ローカル直繋ぎの場合は常に Streaming=0
        Dim isLocal As Boolean = False
        Try
            If playerIndex >= 1 AndAlso playerIndex <= 4 Then
                ' A pad connected at the same index overrides the toggle. For example, a pad at
                ' UserIndex.Three forces Streaming = 0 in Supermodel_03.ini.
                isLocal = _controllers(playerIndex - 1).IsConnected
            End If
        Catch : End Try
        If isLocal Then streamingValue = "0"

        Dim inGlobal = False
        Dim streamingReplaced = False
        Dim serverNameReplaced = False

        ' For example, "MyHost1234" on a ja-JP system becomes "MyHost1234-ja-JP".
        Dim serverNameValue = txtServerName.Text.Trim & _osLanguage

        For i = 0 To iniLines.Count - 1
            Dim line = iniLines(i).Trim()
            If line.StartsWith("[") AndAlso line.EndsWith("]") Then
                ' Spaces are removed and the name is lowercased, so "[ Global ]" and "[GLOBAL]"
                ' both count as the global section.
                If (line.Substring(1, line.Length - 2).Replace(" ", "").ToLower() = "global") Then
                    inGlobal = True
                Else
                    inGlobal = False
                End If
            End If
            ' Matched keys are rewritten with normalized spacing; the prefix test is
            ' case-insensitive.
            If inGlobal AndAlso line.StartsWith("streaming", StringComparison.OrdinalIgnoreCase) Then
                iniLines(i) = "Streaming = " & streamingValue
                streamingReplaced = True
            End If
            If inGlobal AndAlso line.StartsWith("servername", StringComparison.OrdinalIgnoreCase) Then
                iniLines(i) = "ServerName = " & serverNameValue
                serverNameReplaced = True
            End If
            ' Stops once both keys are replaced, so later duplicates in the file are left
            ' untouched.
            If streamingReplaced AndAlso serverNameReplaced Then Exit For
        Next

        ' A missing key is inserted right after the first [Global] header. If the file has no
        ' global section, it is not added at all.
        If Not streamingReplaced Then
            For i = 0 To iniLines.Count - 1
                Dim line = iniLines(i).Trim()
                Dim secName = If(line.StartsWith("[") AndAlso line.EndsWith("]"),
                                  line.Substring(1, line.Length - 2).Replace(" ", "").ToLower(), "")
                If secName = "global" Then
                    iniLines.Insert(i + 1, "Streaming = " & streamingValue)
                    Exit For
                End If
            Next
        End If

        ' Both inserts go to the line after the header. When both keys were missing, ServerName
        ' therefore ends up above Streaming.
        If Not serverNameReplaced Then
            For i = 0 To iniLines.Count - 1
                Dim line = iniLines(i).Trim()
                Dim secName = If(line.StartsWith("[") AndAlso line.EndsWith("]"),
                                  line.Substring(1, line.Length - 2).Replace(" ", "").ToLower(), "")
                If secName = "global" Then
                    iniLines.Insert(i + 1, "ServerName = " & serverNameValue)
                    Exit For
                End If
            Next
        End If

        File.WriteAllLines(iniPath, iniLines.ToArray())
    End Sub

#Region "Firebase Realtime登録処理"

    ''' <summary>
    ''' Firebase更新時処理
    ''' </summary>
    Private Sub StartFirebaseSubscription()
        Try
            ' OnNext handles updates and the OnError handler ignores errors. The returned
            ' subscription is kept so FormClosing can dispose it.
            _firebaseSub = _firebase.GetHostsObservable().Subscribe(
                Sub(e)
                    If e.Object IsNot Nothing Then
                        ' Once the host id is known, updates for other host keys are dropped. With
                        ' an empty id, every host's update reaches the display.
                        If _myHostId.Length > 0 AndAlso
                           e.Key <> _myHostId Then Return
                        ' The feed can call back off the UI thread. BeginInvoke moves the label
                        ' work to the form without blocking the feed.
                        Me.BeginInvoke(Sub() UpdatePlayerDisplay(e.Object))
                    End If
                End Sub,
                Sub(ex)
                End Sub)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub UpdatePlayerDisplay(host As HostInfo)
        ' Updates are ignored while stopped, so the labels cleared by ExecuteShutdownAsync stay
        ' empty.
        If Not _isRunning Then Return
        UpdateSlotDisplay(1, host.Slot1)
        UpdateSlotDisplay(2, host.Slot2)
        UpdateSlotDisplay(3, host.Slot3)
        UpdateSlotDisplay(4, host.Slot4)

        ' Discord 投稿が有効ならスロット状況を投稿
        If chkDiscord.Checked AndAlso _discord.IsConfigured Then
            ' Only the player name of each slot is collected; spectators are not posted.
            Dim slotUsers(3) As String
            slotUsers(0) = If(host.Slot1 IsNot Nothing, host.Slot1.Player, Nothing)
            slotUsers(1) = If(host.Slot2 IsNot Nothing, host.Slot2.Player, Nothing)
            slotUsers(2) = If(host.Slot3 IsNot Nothing, host.Slot3.Player, Nothing)
            slotUsers(3) = If(host.Slot4 IsNot Nothing, host.Slot4.Player, Nothing)

            _lastSlotUsers = slotUsers
            Dim serverName = txtServerName.Text.Trim()
            ' The server name and local flags are read on the UI thread before Task.Run, so the
            ' background post does not touch controls. The post is not awaited.
            Dim isLocalCopy = BuildIsLocal()
            Task.Run(Async Sub() Await _discord.UpdateSlotStatusAsync(serverName, slotUsers, isLocalCopy))
        End If
    End Sub

    ''' <summary>
    ''' スロットにユーザがいれば User1/User2 をラベル表示、いなければ空白表示
    ''' (Player=Nothing → 空白, Spectator=Nothing → User2のみ空白)
    ''' </summary>
    Private Sub UpdateSlotDisplay(playerIndex As Integer, slot As SlotInfo)
        Dim lblUser1 As Label = GetUser1Label(playerIndex)
        Dim lblUser2 As Label = GetUser2Label(playerIndex)

        ' Both labels are cleared when the slot is Nothing or both names are empty; otherwise
        ' If(x, "") turns a missing name into an empty label.
        If slot IsNot Nothing AndAlso (Not String.IsNullOrEmpty(slot.Player) OrElse
                                       Not String.IsNullOrEmpty(slot.Spectator)) Then
            lblUser1.Text = If(slot.Player, "")
            lblUser2.Text = If(slot.Spectator, "")
        Else
            lblUser1.Text = ""
            lblUser2.Text = ""
        End If
    End Sub

    ''' <summary>指定スロットのユーザ表示をクリア</summary>
    Private Sub ClearPlayerNames(playerIndex As Integer)
        ' Called for every slot by ExecuteShutdownAsync.
        GetUser1Label(playerIndex).Text = ""
        GetUser2Label(playerIndex).Text = ""
    End Sub

    ''' <summary>
    ''' Slots 1 to 4 map to the first-name labels; other values return Nothing, which callers such
    ''' as KickSlotPlayer guard against.
    ''' </summary>
    Private Function GetUser1Label(playerIndex As Integer) As Label
        Select Case playerIndex
            Case 1 : Return lblP1User1
            Case 2 : Return lblP2User1
            Case 3 : Return lblP3User1
            Case 4 : Return lblP4User1
            Case Else : Return Nothing
        End Select
    End Function

    Private Function GetUser2Label(playerIndex As Integer) As Label
        Select Case playerIndex
            Case 1 : Return lblP1User2
            Case 2 : Return lblP2User2
            Case 3 : Return lblP3User2
            Case 4 : Return lblP4User2
            Case Else : Return Nothing
        End Select
    End Function

    Private Function GetKickButton(playerIndex As Integer) As CyberButton
        Select Case playerIndex
            Case 1 : Return btnKickP1
            Case 2 : Return btnKickP2
            Case 3 : Return btnKickP3
            Case 4 : Return btnKickP4
            Case Else : Return Nothing
        End Select
    End Function

#End Region

    Private Sub btnKickP1_Click(sender As Object, e As EventArgs) Handles btnKickP1.Click
        KickSlotPlayer(1)
    End Sub

    Private Sub btnKickP2_Click(sender As Object, e As EventArgs) Handles btnKickP2.Click
        KickSlotPlayer(2)
    End Sub

    Private Sub btnKickP3_Click(sender As Object, e As EventArgs) Handles btnKickP3.Click
        KickSlotPlayer(3)
    End Sub

    Private Sub btnKickP4_Click(sender As Object, e As EventArgs) Handles btnKickP4.Click
        KickSlotPlayer(4)
    End Sub

    ''' <summary>
    ''' _connectedCount から各スロットのローカル判定フラグを構築
    ''' </summary>
    Private Function BuildIsLocal() As Boolean()
        ' Mirrors CheckControllers's count. With _connectedCount = 2 the result is {True, True,
        ' False, False}.
        Dim flags(3) As Boolean
        For i = 0 To 3
            flags(i) = (i < _connectedCount)
        Next
        Return flags
    End Function

    ''' <summary>
    ''' Tries three sources in order and returns True on the first success: the driver version, then
    ''' a CUDA_PATH_V&lt;major&gt;_&lt;minor&gt; directory, then the toolkit registry keys.
    ''' </summary>
    Private Function IsCudaVersionInstalled(requiredMajor As Integer, requiredMinor As Integer) As Boolean
        Try
            Dim driverVersion As Integer = 0
            Dim err As Integer = cuDriverGetVersion(driverVersion)

            If err = 0 Then
                ' For (13, 3) the required value is 13030. A driver reporting 12080 fails this
                ' test and falls through to the other checks.
                Dim requiredVersion As Integer = (requiredMajor * 1000) + (requiredMinor * 10)

                If driverVersion >= requiredVersion Then
                    Return True
                End If
            End If
        Catch ex As DllNotFoundException
        Catch ex As Exception
        End Try

        Try
            ' For (13, 3) this reads CUDA_PATH_V13_3, which must name an existing directory.
            Dim envName = $"CUDA_PATH_V{requiredMajor}_{requiredMinor}"
            Dim cudaPath = Environment.GetEnvironmentVariable(envName)

            If Not String.IsNullOrEmpty(cudaPath) AndAlso IO.Directory.Exists(cudaPath) Then
                Return True
            End If

            ' Subkeys such as "v13.3" are parsed after the leading v. A name without a minor part,
            ' such as "v13", fails Version.TryParse and is skipped.
            Using key = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\NVIDIA Corporation\GPU Computing Toolkit\CUDA")
                If key IsNot Nothing Then
                    For Each subKeyName In key.GetSubKeyNames()
                        If subKeyName.StartsWith("v") Then
                            Dim verStr As String = subKeyName.Substring(1)
                            Dim v As Version = Nothing
                            If Version.TryParse(verStr, v) Then
                                If v.Major > requiredMajor OrElse (v.Major = requiredMajor AndAlso v.Minor >= requiredMinor) Then
                                    Return True
                                End If
                            End If
                        End If
                    Next
                End If
            End Using
        Catch ex As Exception
        End Try

        ' Reached when all three checks fail; Form1_Load only shows a warning, and launching stays
        ' possible.
        Return False
    End Function

    Private Function GetIniPath() As String
        ' This file is separate from the slot ini files under the launcher folder; it only stores
        ' the remembered server name.
        Return Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "01", "Config", "Supermodel.ini")
    End Function

    ''' <summary>Supermodel.ini から ServerName を読み込む。無ければ空文字</summary>
    Private Function ReadServerNameFromIni() As String
        Dim iniPath = GetIniPath()
        If Not File.Exists(iniPath) Then Return ""

        ' The first ServerName line containing '=' wins. Splitting into two parts keeps any
        ' further '=' inside the value.
        For Each rawLine In File.ReadAllLines(iniPath)
            Dim line = rawLine.Trim()
            If line.StartsWith("ServerName", StringComparison.OrdinalIgnoreCase) AndAlso line.Contains("=") Then
                Dim parts = line.Split({"="c}, 2)
                If parts.Length = 2 Then
                    Return parts(1).Trim()
                End If
            End If
        Next
        Return ""
    End Function

    ''' <summary>末尾4桁の数字を除いた ServerName を Supermodel.ini に書き込む</summary>
    Private Sub WriteServerNameToIni(hostName As String)
        Dim serverName As String = hostName
        ' Strips a four-digit tail. "YOUR_HOST_NAME1234" is saved as "YOUR_HOST_NAME", which
        ' Form1_Load treats as unset next time and gives a new random suffix. The length check
        ' keeps a name of exactly four digits.
        If serverName.Length > 4 Then
            Dim suffix = serverName.Substring(serverName.Length - 4)
            If suffix.All(Function(c) Char.IsDigit(c)) Then
                serverName = serverName.Substring(0, serverName.Length - 4)
            End If
        End If

        Dim iniPath = GetIniPath()
        If File.Exists(iniPath) Then
            Try
                Dim lines = File.ReadAllLines(iniPath).ToList()
                Dim found = False
                For i = 0 To lines.Count - 1
                    ' Replaces the first ServerName line, or appends one at the end of the file. A
                    ' missing file means nothing is written, and IO errors are swallowed.
                    If lines(i).Trim().StartsWith("ServerName", StringComparison.OrdinalIgnoreCase) AndAlso lines(i).Contains("=") Then
                        lines(i) = "ServerName = " & serverName
                        found = True
                        Exit For
                    End If
                Next
                If Not found Then
                    lines.Add("ServerName = " & serverName)
                End If
                File.WriteAllLines(iniPath, lines)
            Catch ex As Exception
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Places one slot row left to right, in pixels: kick at x 10, slot label at 75, toggle at 110,
    ''' player name at 195 and spectator at 355, then adds all five to the panel.
    ''' </summary>
    Private Sub SetupSlotRow(pnl As CyberPanel, btnKick As CyberButton, lblSlot As Label,
        slotName As String, btnToggle As CyberButton, lblU1 As Label, lblU2 As Label)
        ' Kick button
        btnKick.Text = "KICK"
        btnKick.GlowColor = Color.FromArgb(220, 80, 0)
        btnKick.ForeColor = Color.FromArgb(255, 120, 0)
        btnKick.Location = New Point(10, 10)
        btnKick.Size = New Size(55, 25)
        btnKick.Enabled = True

        ' Slot label
        lblSlot.Text = slotName
        lblSlot.ForeColor = Color.White
        lblSlot.Font = New Font("Consolas", 11, FontStyle.Bold)
        lblSlot.Location = New Point(75, 14)
        lblSlot.Size = New Size(25, 20)

        ' Toggle button
        btnToggle.Text = "WAN"
        btnToggle.Location = New Point(110, 10)
        btnToggle.Size = New Size(70, 25)

        ' Username labels
        lblU1.Text = ""
        lblU1.ForeColor = Color.FromArgb(0, 238, 255)
        lblU1.Font = New Font("Meiryo", 9, FontStyle.Bold)
        lblU1.Location = New Point(195, 12)
        lblU1.Size = New Size(150, 20)

        lblU2.Text = ""
        lblU2.ForeColor = Color.Gray
        lblU2.Font = New Font("Meiryo", 9, FontStyle.Regular)
        lblU2.Location = New Point(355, 12)
        lblU2.Size = New Size(150, 20)

        pnl.Controls.Add(btnKick)
        pnl.Controls.Add(lblSlot)
        pnl.Controls.Add(btnToggle)
        pnl.Controls.Add(lblU1)
        pnl.Controls.Add(lblU2)
    End Sub

    Private Async Sub Form1_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Kept disabled until Form1_Shown confirms sign-in and membership.
        Me.btnStart.Enabled = False
        Me.btnLunch01.Enabled = False
        Me.btnLunch02.Enabled = False
        Me.btnLunch03.Enabled = False
        Me.btnLunch04.Enabled = False

        ' Only warns; the form keeps loading either way.
        If Not IsCudaVersionInstalled(13, 3) Then
            MessageBox.Show("cudaが古いかインストールされていません。",
                    "警告",
                    MessageBoxButtons.OK,
                    MessageBoxIcon.Warning)
        End If

        _controllers = {
            New SharpDX.XInput.Controller(SharpDX.XInput.UserIndex.One),
            New SharpDX.XInput.Controller(SharpDX.XInput.UserIndex.Two),
            New SharpDX.XInput.Controller(SharpDX.XInput.UserIndex.Three),
            New SharpDX.XInput.Controller(SharpDX.XInput.UserIndex.Four)
        }

        _ctrlTimer = New System.Windows.Forms.Timer()
        ' A Windows Forms timer ticks on the UI thread, so CheckControllers can set button text
        ' directly.
        _ctrlTimer.Interval = 1000
        AddHandler _ctrlTimer.Tick, AddressOf CheckControllers
        _ctrlTimer.Start()

        LoadGamesList()
        Me.TopMost = _isAlwaysOnTop

        ' ── ホストIP取得 + Firebase 初期化 ──
        Try
            Dim myIpText As String
            Using wc As New System.Net.WebClient()
                ' The address comes from the PublicIpUrl app setting. Any failure here leaves
                ' _myHostId empty and the Discord host IP unset.
                myIpText = Await wc.DownloadStringTaskAsync(System.Configuration.ConfigurationManager.AppSettings("PublicIpUrl"))
            End Using
            Dim myIp As String = myIpText.Trim()
            _myHostId = myIp.Replace(".", "-")
            _discord.HostIp = myIp
        Catch ex As Exception
        End Try

        _firebase = New FirebaseMatchingClient()
        ' Awaited so the client is ready before StartFirebaseSubscription subscribes.
        Await _firebase.InitializeAsync()

        ' Realtimeサブスクリプション開始
        StartFirebaseSubscription()

        Try
            ' For example, a UI culture of "ja-JP" gives "-ja-JP"; an exception falls back to
            ' "-en".
            Dim osLang = System.Globalization.CultureInfo.CurrentUICulture.Name
            _osLanguage = "-" & osLang
        Catch ex As Exception
            _osLanguage = "-en"
        End Try

        Dim sn = ReadServerNameFromIni()
        ' Random.Next excludes its upper bound, so the suffix is a four-digit number from 1000 to
        ' 9998.
        If String.IsNullOrEmpty(sn) OrElse sn = "YOUR_HOST_NAME" Then
            Dim rnd As New Random()
            txtServerName.Text = "YOUR_HOST_NAME" & rnd.Next(1000, 9999).ToString()
        Else
            txtServerName.Text = sn
        End If

        Try
            ' A newer remote version shows the prompt, and the application exits whether or not
            ' the user chooses to download. Unparsable versions or lookup errors skip the check.
            Dim remoteVersion = Await _firebase.GetRemoteVersionAsync("lunchversion")

            If Not String.IsNullOrEmpty(remoteVersion) Then
                Dim currentVersion As System.Version = Nothing
                Dim latestVersion As System.Version = Nothing
                If Version.TryParse(version_s, currentVersion) AndAlso
                   Version.TryParse(remoteVersion, latestVersion) Then
                    If latestVersion > currentVersion Then
                        Dim result = MessageBox.Show("new version arrival. Would you like to download the latest version?",
                                                     "Update",
                                                     MessageBoxButtons.YesNo,
                                                     MessageBoxIcon.Information)
                        If result = DialogResult.Yes Then
                            DiscordAuth.OpenBrowser("https://github.com/NorvaTix/Supermodel3-NorroRo-Streaming/releases")
                        End If
                        Application.Exit()
                    End If
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Async Sub Form1_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Me.btnStart.Enabled = False
        Me.btnLunch01.Enabled = False
        Me.btnLunch02.Enabled = False
        Me.btnLunch03.Enabled = False
        Me.btnLunch04.Enabled = False
        Try
            ' Discord 認証 + サーバメンバーシップチェック
            Dim result As DiscordAuth.AuthResult =
                Await Task.Run(Function() DiscordAuth.AuthenticateAndCheckMembershipAsync(Sub(statusMsg)
                                                                                          End Sub))

            ' On a failed sign-in the error is shown and the form closes.
            If Not result.Success Then
                System.Windows.Forms.MessageBox.Show(
                    "An error occurred during Discord authentication." & vbCrLf & result.ErrorMessage,
                    "Authentication Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Me.Close()
                Return
            End If

            If Not result.UserJoined Then
                Dim inviteUrl As String = DiscordAuth.GetInviteUrl()
                Dim joinResult As DialogResult = MessageBox.Show(
                    "To launch as a host, you must join our Discord server." & vbCrLf & vbCrLf &
                    $"Current User: {result.Username}" & vbCrLf & vbCrLf &
                    "Would you like to join the server?",
                    "Not a Server Member", MessageBoxButtons.YesNo, MessageBoxIcon.Warning)
                ' The invite opens only when the user agrees and the URL starts with "http"; the
                ' form closes either way.
                If joinResult = DialogResult.Yes AndAlso
                   Not String.IsNullOrEmpty(inviteUrl) AndAlso
                   inviteUrl.StartsWith("http") Then
                    Try
                        DiscordAuth.OpenBrowser(inviteUrl)
                    Catch ex As Exception
                        MessageBox.Show("Could not open the invite URL in browser: " & ex.Message)
                    End Try
                End If
                Me.Close()
                Return
            End If

            ' Only this path enables START and the launch buttons. An exception anywhere above is
            ' swallowed and leaves them disabled.
            btnStart.Enabled = True
            btnLunch01.Enabled = True
            btnLunch02.Enabled = True
            btnLunch03.Enabled = True
            btnLunch04.Enabled = True
        Catch
        End Try
    End Sub

    Private Async Sub Form1_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' While running, the first close is cancelled, the shutdown is awaited, and Close is
        ' called again. The second pass sees _isRunning False and falls through to the cleanup
        ' below.
        If _isRunning Then
            e.Cancel = True  ' 終了をキャンセル
            Await ExecuteShutdownAsync()
            Me.Close()
            Return
        End If
        ' Saves the server name, disposes the subscription and stops the controller timer.
        WriteServerNameToIni(txtServerName.Text.Trim())
        If _firebaseSub IsNot Nothing Then _firebaseSub.Dispose()
        If _ctrlTimer IsNot Nothing Then _ctrlTimer.Stop()
    End Sub

    ''' <summary>
    ''' START: ボタン無効化 → ini 更新 → 全スロット起動 → Discord 投稿
    ''' </summary>
    Private Async Sub btnStart_Click(sender As Object, e As EventArgs) Handles btnStart.Click
        ' Set before anything else, so CheckControllers stops relabeling and UpdatePlayerDisplay
        ' starts accepting updates.
        _isRunning = True
        btnStart.Enabled = False
        btnStop.Enabled = True

        For i = 1 To 4
            GetToggleButton(i).Enabled = False
        Next

        ' The ini files are written off the UI thread and are complete before the first process
        ' starts.
        Await Task.Run(Sub()
                           For slot = 1 To 4
                               UpdateIniFile(slot)
                           Next
                       End Sub)
        Await Start4LinkStartAsync()

        ' The _isRunning check skips the post when STOP ran during the launch.
        If chkDiscord.Checked AndAlso _discord.IsConfigured AndAlso _isRunning Then
            ' ReDim leaves four Nothing entries, so the first post shows every slot as empty.
            ReDim _lastSlotUsers(3)
            Await _discord.PostSlotStatusAsync(txtServerName.Text.Trim(), _lastSlotUsers, BuildIsLocal())
        End If
    End Sub

#Region "Launch Supermodel 全スロット共通処理"
    Private Async Function Start4LinkStartAsync() As Task
        ' ── Launch Supermodel 本体 ──
        Dim workDir As String = System.AppDomain.CurrentDomain.BaseDirectory & "Supermodel3-NorroRo-Streaming-ffmpeg"
        ' The ROM is chosen once, so all four instances run the same game even if the selection
        ' changes during the delays.
        Dim romPath As String = workDir & GetSelectedGameRom()

        For slot As Integer = 1 To 4
            ' A STOP during the launch has ended the session: the remaining slots are not started.
            If Not _isRunning Then Exit For
            Dim exePath As String = System.IO.Path.Combine(workDir, "supermodel.exe")
            If IO.File.Exists(exePath) Then
                Try
                    Dim psi As New ProcessStartInfo()
                    psi.FileName = exePath
                    ' Slot N reads Supermodel_0N.ini, the file UpdateIniFile has just written for
                    ' that slot.
                    psi.Arguments = $"""{romPath}"" -ini=Supermodel_0{slot}.ini"
                    psi.WorkingDirectory = workDir

                    If chkCMD.Checked Then
                        ' CMD表示モード: コンソールウィンドウを表示（デバッグ用）
                        psi.CreateNoWindow = False
                        psi.WindowStyle = ProcessWindowStyle.Normal
                        psi.UseShellExecute = True
                    Else
                        ' 通常モード: ウィンドウを表示せずに起動
                        psi.CreateNoWindow = True
                        psi.WindowStyle = ProcessWindowStyle.Hidden
                        psi.UseShellExecute = False
                    End If

                    Process.Start(psi)
                Catch ex As Exception
                End Try
            End If

            ' 次のスロットを起動する前に1秒待機
            If slot < 4 Then
                ' Four slots mean three waits, about three seconds in all. A STOP during a wait
                ' takes effect at the next loop check.
                Await Task.Delay(1000)
            End If
        Next
    End Function
#End Region

    ''' <summary>
    ''' STOP: 子プロセス停止 → ボタン状態復元
    ''' </summary>
    Private Async Sub btnStop_Click(sender As Object, e As EventArgs) Handles btnStop.Click
        Await ExecuteShutdownAsync()
    End Sub

    ''' <summary>
    ''' 安全な停止処理（WM_CLOSE優先、タイムアウト後にKill）
    ''' UI操作を最小限にし、Taskでバックグラウンド実行
    ''' </summary>
    Private Async Function ExecuteShutdownAsync() As Task
        ' バックグラウンドで停止処理（UIスレッドをブロックしない）
        Await Task.Run(Sub()
                           Try
                               ' WM_CLOSE送信（安全な終了メッセージ）
                               Const WM_CLOSE As UInteger = &H10
                               ' Targets every running process named supermodel. A process that
                               ' reports no main window gets no message and is left to the kill
                               ' pass.
                               For Each p In Process.GetProcessesByName("supermodel")
                                   Dim hWnd = p.MainWindowHandle
                                   If hWnd <> IntPtr.Zero Then
                                       PostMessage(hWnd, WM_CLOSE, IntPtr.Zero, IntPtr.Zero)
                                   End If
                               Next

                               ' 2秒待機
                               Threading.Thread.Sleep(2000)

                               ' 未終了インスタンスを強制的に終了
                               For Each p In Process.GetProcessesByName("supermodel")
                                   ' Kill failures, such as a process that already exited after
                                   ' WM_CLOSE, are ignored.
                                   Try : p.Kill() : Catch ex As Exception : End Try
                               Next
                           Catch ex As Exception
                           End Try
                       End Sub)

        ' ボタン状態の復元
        _isRunning = False
        ' START comes back only once the sign-in has enabled it with the Lunch buttons; STOP stays
        ' enabled and the toggles stay disabled. CheckControllers resumes relabeling now that
        ' _isRunning is False.
        btnStart.Enabled = btnLunch01.Enabled : btnStop.Enabled = True
        ' Clears every slot's names, so the labels stay empty until the next START.
        For i = 1 To 4
            GetToggleButton(i).Enabled = False
            ClearPlayerNames(i)
        Next

        ' Discord に Game Over 投稿
        If chkDiscord.Checked AndAlso _discord.IsConfigured Then
            ' The Game Over post is awaited, so a close started during a run waits for it before
            ' the form closes.
            Await _discord.PostGameOverAsync(txtServerName.Text.Trim())
        End If
    End Function

    ''' <summary>
    ''' UDP KICK を送信し、Firebase で player をクリアする
    ''' </summary>
    Private Async Sub KickSlotPlayer(playerIndex As Integer)
        Try
            ' The names come from the labels, so a kick uses whatever the last host update
            ' displayed.
            Dim user1Lbl = GetUser1Label(playerIndex)
            Dim user2Lbl = GetUser2Label(playerIndex)
            Dim user1Name = If(user1Lbl IsNot Nothing, user1Lbl.Text.Trim(), "")
            Dim user2Name = If(user2Lbl IsNot Nothing, user2Lbl.Text.Trim(), "")
            ' administrator は Kick 不可
            If user1Name.Equals("back_norroro", StringComparison.OrdinalIgnoreCase) OrElse
               user2Name.Equals("back_norroro", StringComparison.OrdinalIgnoreCase) Then
                MessageBox.Show("Administrator cannot be kicked.", "Access Denied",
                                MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub
            End If

            ' KICK UDP送信
            Dim portBase = 55001
            ' Each slot's port is four above the previous one: slot 1 uses 55001 and slot 3 uses
            ' 55009.
            Dim targetPort = portBase + (playerIndex - 1) * 4
            Using udp As New Net.Sockets.UdpClient()
                Dim kickData = System.Text.Encoding.ASCII.GetBytes("KICK")
                ' Sends the ASCII text "KICK" to the loopback address. The Firebase kick that
                ' follows uses _myHostId and the slot number, and errors from either step are
                ' swallowed.
                Await udp.SendAsync(kickData, kickData.Length, "127.0.0.1", targetPort)
            End Using

            ' Firebase からも消去
            Await _firebase.KickPlayerAsync(_myHostId, playerIndex)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Post to Discord系の動作確認用
    ''' </summary>
    Private Async Sub btnDiscordTest_Click(sender As Object, e As EventArgs) Handles btnDiscordTest.Click
        ' Without a configuration, a message is shown and nothing is posted.
        If Not _discord.IsConfigured Then
            MessageBox.Show("discord.ini が見つからないか、Token/ChannelId が未設定です。",
                            "Discord", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If

        btnDiscordTest.Enabled = False
        btnDiscordTest.Text = "Posting..."

        Try
            ' Sample data: slot 2 carries a combined "player, spectator" string and only slot 1 is
            ' marked local.
            Dim testPlayers() As String = {"TestPlayer1", "TestPlayer2, TestSpectator", Nothing, Nothing}
            Dim testIsLocal() As Boolean = {True, False, False, False}
            Dim result = Await _discord.PostSlotStatusAsync(txtServerName.Text.Trim() & " [TEST]", testPlayers, testIsLocal)

            ' This code treats a Nothing result as success and any returned text as the error
            ' message.
            If result Is Nothing Then
                MessageBox.Show("投稿成功！チャンネルを確認してください。", "Discord Test",
                                MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                MessageBox.Show("投稿失敗:" & vbCrLf & result, "Discord Test",
                                MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        Catch ex As Exception
            MessageBox.Show("エラー: " & ex.Message, "Discord Test",
                            MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' Runs on every path, so the button is always re-enabled and relabeled.
            btnDiscordTest.Enabled = True
            btnDiscordTest.Text = "Discord Test Post"
        End Try
    End Sub

End Class
