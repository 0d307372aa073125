<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class Form1
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.pnlMain = New TordeNia.CyberPanel()
        Me.btnAlwaysOnTop = New TordeNia.CyberButton()
        Me.lblCtrlCount = New System.Windows.Forms.Label()
        Me.txtServerName = New System.Windows.Forms.TextBox()
        Me.lblHostName = New System.Windows.Forms.Label()
        Me.cmbGame = New System.Windows.Forms.ComboBox()
        Me.pnlP1 = New TordeNia.CyberPanel()
        Me.pnlP2 = New TordeNia.CyberPanel()
        Me.pnlP3 = New TordeNia.CyberPanel()
        Me.pnlP4 = New TordeNia.CyberPanel()
        Me.btnStart = New TordeNia.CyberButton()
        Me.btnStop = New TordeNia.CyberButton()
        Me.btnVideoEncoder = New TordeNia.CyberButton()
        Me.btnCodec = New TordeNia.CyberButton()
        Me.chkDiscord = New System.Windows.Forms.CheckBox()
        Me.btnDiscordTest = New TordeNia.CyberButton()
        Me.chkCMD = New System.Windows.Forms.CheckBox()
        Me.btnLunch01 = New TordeNia.CyberButton()
        Me.btnLunch02 = New TordeNia.CyberButton()
        Me.btnLunch03 = New TordeNia.CyberButton()
        Me.btnLunch04 = New TordeNia.CyberButton()
        Me.lblTitle = New System.Windows.Forms.Label()
        Me.btnKickP1 = New TordeNia.CyberButton()
        Me.lblP1 = New System.Windows.Forms.Label()
        Me.btnToggleP1 = New TordeNia.CyberButton()
        Me.lblP1User1 = New System.Windows.Forms.Label()
        Me.lblP1User2 = New System.Windows.Forms.Label()
        Me.btnKickP2 = New TordeNia.CyberButton()
        Me.lblP2 = New System.Windows.Forms.Label()
        Me.btnToggleP2 = New TordeNia.CyberButton()
        Me.lblP2User1 = New System.Windows.Forms.Label()
        Me.lblP2User2 = New System.Windows.Forms.Label()
        Me.btnKickP3 = New TordeNia.CyberButton()
        Me.lblP3 = New System.Windows.Forms.Label()
        Me.btnToggleP3 = New TordeNia.CyberButton()
        Me.lblP3User1 = New System.Windows.Forms.Label()
        Me.lblP3User2 = New System.Windows.Forms.Label()
        Me.btnKickP4 = New TordeNia.CyberButton()
        Me.lblP4 = New System.Windows.Forms.Label()
        Me.btnToggleP4 = New TordeNia.CyberButton()
        Me.lblP4User1 = New System.Windows.Forms.Label()
        Me.lblP4User2 = New System.Windows.Forms.Label()
        Me.pnlMain.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlMain
        '
        Me.pnlMain.BackColor = System.Drawing.Color.FromArgb(CType(CType(5, Byte), Integer), CType(CType(10, Byte), Integer), CType(CType(25, Byte), Integer))
        Me.pnlMain.BorderColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(180, Byte), Integer), CType(CType(220, Byte), Integer))
        Me.pnlMain.Controls.Add(Me.btnAlwaysOnTop)
        Me.pnlMain.Controls.Add(Me.lblCtrlCount)
        Me.pnlMain.Controls.Add(Me.cmbGame)
        Me.pnlMain.Controls.Add(Me.txtServerName)
        Me.pnlMain.Controls.Add(Me.lblHostName)
        Me.pnlMain.Controls.Add(Me.pnlP1)
        Me.pnlMain.Controls.Add(Me.pnlP2)
        Me.pnlMain.Controls.Add(Me.pnlP3)
        Me.pnlMain.Controls.Add(Me.pnlP4)
        Me.pnlMain.Controls.Add(Me.btnStart)
        Me.pnlMain.Controls.Add(Me.btnStop)
        Me.pnlMain.Controls.Add(Me.btnVideoEncoder)
        Me.pnlMain.Controls.Add(Me.btnCodec)
        Me.pnlMain.Controls.Add(Me.chkDiscord)
        Me.pnlMain.Controls.Add(Me.btnDiscordTest)
        Me.pnlMain.Controls.Add(Me.chkCMD)
        Me.pnlMain.Controls.Add(Me.btnLunch01)
        Me.pnlMain.Controls.Add(Me.btnLunch02)
        Me.pnlMain.Controls.Add(Me.btnLunch03)
        Me.pnlMain.Controls.Add(Me.btnLunch04)
        Me.pnlMain.Location = New System.Drawing.Point(10, 10)
        Me.pnlMain.Name = "pnlMain"
        Me.pnlMain.Size = New System.Drawing.Size(564, 480)
        Me.pnlMain.TabIndex = 0
        Me.pnlMain.Title = "Streaming Launcher"
        '
        'btnAlwaysOnTop
        '
        Me.btnAlwaysOnTop.BackColor = System.Drawing.Color.FromArgb(CType(CType(10, Byte), Integer), CType(CType(14, Byte), Integer), CType(CType(26, Byte), Integer))
        Me.btnAlwaysOnTop.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnAlwaysOnTop.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnAlwaysOnTop.Font = New System.Drawing.Font("Consolas", 9.0!, System.Drawing.FontStyle.Bold)
        Me.btnAlwaysOnTop.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.btnAlwaysOnTop.GlowColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.btnAlwaysOnTop.Location = New System.Drawing.Point(20, 25)
        Me.btnAlwaysOnTop.Name = "btnAlwaysOnTop"
        Me.btnAlwaysOnTop.Size = New System.Drawing.Size(150, 30)
        Me.btnAlwaysOnTop.TabIndex = 0
        Me.btnAlwaysOnTop.Text = "Always On Top: OFF"
        Me.btnAlwaysOnTop.UseVisualStyleBackColor = False
        '
        'lblCtrlCount
        '
        Me.lblCtrlCount.Font = New System.Drawing.Font("Consolas", 10.0!, System.Drawing.FontStyle.Bold)
        Me.lblCtrlCount.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.lblCtrlCount.Location = New System.Drawing.Point(175, 30)
        Me.lblCtrlCount.Name = "lblCtrlCount"
        Me.lblCtrlCount.Size = New System.Drawing.Size(120, 20)
        Me.lblCtrlCount.TabIndex = 1
        Me.lblCtrlCount.Text = "Controllers: 0"
        '
        'cmbGame
        '
        Me.cmbGame.BackColor = System.Drawing.Color.FromArgb(CType(CType(10, Byte), Integer), CType(CType(15, Byte), Integer), CType(CType(30, Byte), Integer))
        Me.cmbGame.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbGame.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmbGame.Font = New System.Drawing.Font("Consolas", 9.0!, System.Drawing.FontStyle.Bold)
        Me.cmbGame.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.cmbGame.FormattingEnabled = True
        Me.cmbGame.Location = New System.Drawing.Point(295, 27)
        Me.cmbGame.Name = "cmbGame"
        Me.cmbGame.Size = New System.Drawing.Size(110, 23)
        Me.cmbGame.TabIndex = 21
        '
        'txtServerName
        '
        Me.txtServerName.BackColor = System.Drawing.Color.FromArgb(CType(CType(10, Byte), Integer), CType(CType(15, Byte), Integer), CType(CType(30, Byte), Integer))
        Me.txtServerName.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtServerName.Font = New System.Drawing.Font("Consolas", 10.0!, System.Drawing.FontStyle.Bold)
        Me.txtServerName.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtServerName.Location = New System.Drawing.Point(415, 27)
        Me.txtServerName.Name = "txtServerName"
        Me.txtServerName.Size = New System.Drawing.Size(129, 23)
        Me.txtServerName.TabIndex = 2
        Me.txtServerName.Text = "NorroRo"
        '
        'lblHostName
        '
        Me.lblHostName.Font = New System.Drawing.Font("Consolas", 9.0!, System.Drawing.FontStyle.Bold)
        Me.lblHostName.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.lblHostName.Location = New System.Drawing.Point(350, 8)
        Me.lblHostName.Name = "lblHostName"
        Me.lblHostName.Size = New System.Drawing.Size(150, 16)
        Me.lblHostName.TabIndex = 15
        Me.lblHostName.Text = "HostName"
        '
        'pnlP1
        '
        Me.pnlP1.BackColor = System.Drawing.Color.FromArgb(CType(CType(5, Byte), Integer), CType(CType(15, Byte), Integer), CType(CType(30, Byte), Integer))
        Me.pnlP1.BorderColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(180, Byte), Integer), CType(CType(220, Byte), Integer))
        Me.pnlP1.Location = New System.Drawing.Point(20, 65)
        Me.pnlP1.Name = "pnlP1"
        Me.pnlP1.Size = New System.Drawing.Size(524, 45)
        Me.pnlP1.TabIndex = 3
        Me.pnlP1.Title = ""
        '
        'pnlP2
        '
        Me.pnlP2.BackColor = System.Drawing.Color.FromArgb(CType(CType(5, Byte), Integer), CType(CType(15, Byte), Integer), CType(CType(30, Byte), Integer))
        Me.pnlP2.BorderColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(180, Byte), Integer), CType(CType(220, Byte), Integer))
        Me.pnlP2.Location = New System.Drawing.Point(20, 115)
        Me.pnlP2.Name = "pnlP2"
        Me.pnlP2.Size = New System.Drawing.Size(524, 45)
        Me.pnlP2.TabIndex = 4
        Me.pnlP2.Title = ""
        '
        'pnlP3
        '
        Me.pnlP3.BackColor = System.Drawing.Color.FromArgb(CType(CType(5, Byte), Integer), CType(CType(15, Byte), Integer), CType(CType(30, Byte), Integer))
        Me.pnlP3.BorderColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(180, Byte), Integer), CType(CType(220, Byte), Integer))
        Me.pnlP3.Location = New System.Drawing.Point(20, 165)
        Me.pnlP3.Name = "pnlP3"
        Me.pnlP3.Size = New System.Drawing.Size(524, 45)
        Me.pnlP3.TabIndex = 5
        Me.pnlP3.Title = ""
        '
        'pnlP4
        '
        Me.pnlP4.BackColor = System.Drawing.Color.FromArgb(CType(CType(5, Byte), Integer), CType(CType(15, Byte), Integer), CType(CType(30, Byte), Integer))
        Me.pnlP4.BorderColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(180, Byte), Integer), CType(CType(220, Byte), Integer))
        Me.pnlP4.Location = New System.Drawing.Point(20, 215)
        Me.pnlP4.Name = "pnlP4"
        Me.pnlP4.Size = New System.Drawing.Size(524, 45)
        Me.pnlP4.TabIndex = 6
        Me.pnlP4.Title = ""
        '
        'btnStart
        '
        Me.btnStart.BackColor = System.Drawing.Color.FromArgb(CType(CType(10, Byte), Integer), CType(CType(14, Byte), Integer), CType(CType(26, Byte), Integer))
        Me.btnStart.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnStart.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnStart.Font = New System.Drawing.Font("Consolas", 14.0!, System.Drawing.FontStyle.Bold)
        Me.btnStart.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(120, Byte), Integer))
        Me.btnStart.GlowColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(220, Byte), Integer), CType(CType(100, Byte), Integer))
        Me.btnStart.Location = New System.Drawing.Point(20, 280)
        Me.btnStart.Name = "btnStart"
        Me.btnStart.Size = New System.Drawing.Size(240, 45)
        Me.btnStart.TabIndex = 7
        Me.btnStart.Text = "START"
        Me.btnStart.UseVisualStyleBackColor = False
        '
        'btnStop
        '
        Me.btnStop.BackColor = System.Drawing.Color.FromArgb(CType(CType(10, Byte), Integer), CType(CType(14, Byte), Integer), CType(CType(26, Byte), Integer))
        Me.btnStop.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnStop.Enabled = True
        Me.btnStop.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnStop.Font = New System.Drawing.Font("Consolas", 14.0!, System.Drawing.FontStyle.Bold)
        Me.btnStop.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(100, Byte), Integer), CType(CType(100, Byte), Integer))
        Me.btnStop.GlowColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(50, Byte), Integer), CType(CType(50, Byte), Integer))
        Me.btnStop.Location = New System.Drawing.Point(304, 280)
        Me.btnStop.Name = "btnStop"
        Me.btnStop.Size = New System.Drawing.Size(240, 45)
        Me.btnStop.TabIndex = 8
        Me.btnStop.Text = "STOP"
        Me.btnStop.UseVisualStyleBackColor = False
        '
        'btnVideoEncoder
        '
        Me.btnVideoEncoder.BackColor = System.Drawing.Color.FromArgb(CType(CType(10, Byte), Integer), CType(CType(14, Byte), Integer), CType(CType(26, Byte), Integer))
        Me.btnVideoEncoder.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnVideoEncoder.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnVideoEncoder.Font = New System.Drawing.Font("Consolas", 10.0!, System.Drawing.FontStyle.Bold)
        Me.btnVideoEncoder.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.btnVideoEncoder.GlowColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.btnVideoEncoder.Location = New System.Drawing.Point(304, 335)
        Me.btnVideoEncoder.Name = "btnVideoEncoder"
        Me.btnVideoEncoder.Size = New System.Drawing.Size(240, 35)
        Me.btnVideoEncoder.TabIndex = 20
        Me.btnVideoEncoder.Text = "Encoder: AUTO"
        Me.btnVideoEncoder.UseVisualStyleBackColor = False
        '
        'btnCodec
        '
        Me.btnCodec.BackColor = System.Drawing.Color.FromArgb(CType(CType(10, Byte), Integer), CType(CType(14, Byte), Integer), CType(CType(26, Byte), Integer))
        Me.btnCodec.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnCodec.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnCodec.Font = New System.Drawing.Font("Consolas", 10.0!, System.Drawing.FontStyle.Bold)
        Me.btnCodec.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.btnCodec.GlowColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.btnCodec.Location = New System.Drawing.Point(20, 335)
        Me.btnCodec.Name = "btnCodec"
        Me.btnCodec.Size = New System.Drawing.Size(240, 35)
        Me.btnCodec.TabIndex = 19
        Me.btnCodec.Text = "Codec: H265"
        Me.btnCodec.UseVisualStyleBackColor = False
        '
        'lblTitle
        '
        Me.lblTitle.Location = New System.Drawing.Point(0, 0)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Size = New System.Drawing.Size(100, 23)
        Me.lblTitle.TabIndex = 0
        '
        'btnKickP1
        '
        Me.btnKickP1.BackColor = System.Drawing.Color.FromArgb(CType(CType(10, Byte), Integer), CType(CType(14, Byte), Integer), CType(CType(26, Byte), Integer))
        Me.btnKickP1.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnKickP1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnKickP1.Font = New System.Drawing.Font("Consolas", 9.0!, System.Drawing.FontStyle.Bold)
        Me.btnKickP1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.btnKickP1.GlowColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.btnKickP1.Location = New System.Drawing.Point(0, 0)
        Me.btnKickP1.Name = "btnKickP1"
        Me.btnKickP1.Size = New System.Drawing.Size(75, 23)
        Me.btnKickP1.TabIndex = 0
        Me.btnKickP1.UseVisualStyleBackColor = False
        '
        'lblP1
        '
        Me.lblP1.Location = New System.Drawing.Point(0, 0)
        Me.lblP1.Name = "lblP1"
        Me.lblP1.Size = New System.Drawing.Size(100, 23)
        Me.lblP1.TabIndex = 0
        '
        'btnToggleP1
        '
        Me.btnToggleP1.BackColor = System.Drawing.Color.FromArgb(CType(CType(10, Byte), Integer), CType(CType(14, Byte), Integer), CType(CType(26, Byte), Integer))
        Me.btnToggleP1.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnToggleP1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnToggleP1.Font = New System.Drawing.Font("Consolas", 9.0!, System.Drawing.FontStyle.Bold)
        Me.btnToggleP1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.btnToggleP1.GlowColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.btnToggleP1.Location = New System.Drawing.Point(0, 0)
        Me.btnToggleP1.Name = "btnToggleP1"
        Me.btnToggleP1.Size = New System.Drawing.Size(75, 23)
        Me.btnToggleP1.TabIndex = 0
        Me.btnToggleP1.UseVisualStyleBackColor = False
        '
        'lblP1User1
        '
        Me.lblP1User1.Location = New System.Drawing.Point(0, 0)
        Me.lblP1User1.Name = "lblP1User1"
        Me.lblP1User1.Size = New System.Drawing.Size(100, 23)
        Me.lblP1User1.TabIndex = 0
        '
        'lblP1User2
        '
        Me.lblP1User2.Location = New System.Drawing.Point(0, 0)
        Me.lblP1User2.Name = "lblP1User2"
        Me.lblP1User2.Size = New System.Drawing.Size(100, 23)
        Me.lblP1User2.TabIndex = 0
        '
        'btnKickP2
        '
        Me.btnKickP2.BackColor = System.Drawing.Color.FromArgb(CType(CType(10, Byte), Integer), CType(CType(14, Byte), Integer), CType(CType(26, Byte), Integer))
        Me.btnKickP2.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnKickP2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnKickP2.Font = New System.Drawing.Font("Consolas", 9.0!, System.Drawing.FontStyle.Bold)
        Me.btnKickP2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.btnKickP2.GlowColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.btnKickP2.Location = New System.Drawing.Point(0, 0)
        Me.btnKickP2.Name = "btnKickP2"
        Me.btnKickP2.Size = New System.Drawing.Size(75, 23)
        Me.btnKickP2.TabIndex = 0
        Me.btnKickP2.UseVisualStyleBackColor = False
        '
        'lblP2
        '
        Me.lblP2.Location = New System.Drawing.Point(0, 0)
        Me.lblP2.Name = "lblP2"
        Me.lblP2.Size = New System.Drawing.Size(100, 23)
        Me.lblP2.TabIndex = 0
        '
        'btnToggleP2
        '
        Me.btnToggleP2.BackColor = System.Drawing.Color.FromArgb(CType(CType(10, Byte), Integer), CType(CType(14, Byte), Integer), CType(CType(26, Byte), Integer))
        Me.btnToggleP2.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnToggleP2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnToggleP2.Font = New System.Drawing.Font("Consolas", 9.0!, System.Drawing.FontStyle.Bold)
        Me.btnToggleP2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.btnToggleP2.GlowColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.btnToggleP2.Location = New System.Drawing.Point(0, 0)
        Me.btnToggleP2.Name = "btnToggleP2"
        Me.btnToggleP2.Size = New System.Drawing.Size(75, 23)
        Me.btnToggleP2.TabIndex = 0
        Me.btnToggleP2.UseVisualStyleBackColor = False
        '
        'lblP2User1
        '
        Me.lblP2User1.Location = New System.Drawing.Point(0, 0)
        Me.lblP2User1.Name = "lblP2User1"
        Me.lblP2User1.Size = New System.Drawing.Size(100, 23)
        Me.lblP2User1.TabIndex = 0
        '
        'lblP2User2
        '
        Me.lblP2User2.Location = New System.Drawing.Point(0, 0)
        Me.lblP2User2.Name = "lblP2User2"
        Me.lblP2User2.Size = New System.Drawing.Size(100, 23)
        Me.lblP2User2.TabIndex = 0
        '
        'btnKickP3
        '
        Me.btnKickP3.BackColor = System.Drawing.Color.FromArgb(CType(CType(10, Byte), Integer), CType(CType(14, Byte), Integer), CType(CType(26, Byte), Integer))
        Me.btnKickP3.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnKickP3.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnKickP3.Font = New System.Drawing.Font("Consolas", 9.0!, System.Drawing.FontStyle.Bold)
        Me.btnKickP3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.btnKickP3.GlowColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.btnKickP3.Location = New System.Drawing.Point(0, 0)
        Me.btnKickP3.Name = "btnKickP3"
        Me.btnKickP3.Size = New System.Drawing.Size(75, 23)
        Me.btnKickP3.TabIndex = 0
        Me.btnKickP3.UseVisualStyleBackColor = False
        '
        'lblP3
        '
        Me.lblP3.Location = New System.Drawing.Point(0, 0)
        Me.lblP3.Name = "lblP3"
        Me.lblP3.Size = New System.Drawing.Size(100, 23)
        Me.lblP3.TabIndex = 0
        '
        'btnToggleP3
        '
        Me.btnToggleP3.BackColor = System.Drawing.Color.FromArgb(CType(CType(10, Byte), Integer), CType(CType(14, Byte), Integer), CType(CType(26, Byte), Integer))
        Me.btnToggleP3.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnToggleP3.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnToggleP3.Font = New System.Drawing.Font("Consolas", 9.0!, System.Drawing.FontStyle.Bold)
        Me.btnToggleP3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.btnToggleP3.GlowColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.btnToggleP3.Location = New System.Drawing.Point(0, 0)
        Me.btnToggleP3.Name = "btnToggleP3"
        Me.btnToggleP3.Size = New System.Drawing.Size(75, 23)
        Me.btnToggleP3.TabIndex = 0
        Me.btnToggleP3.UseVisualStyleBackColor = False
        '
        'lblP3User1
        '
        Me.lblP3User1.Location = New System.Drawing.Point(0, 0)
        Me.lblP3User1.Name = "lblP3User1"
        Me.lblP3User1.Size = New System.Drawing.Size(100, 23)
        Me.lblP3User1.TabIndex = 0
        '
        'lblP3User2
        '
        Me.lblP3User2.Location = New System.Drawing.Point(0, 0)
        Me.lblP3User2.Name = "lblP3User2"
        Me.lblP3User2.Size = New System.Drawing.Size(100, 23)
        Me.lblP3User2.TabIndex = 0
        '
        'btnKickP4
        '
        Me.btnKickP4.BackColor = System.Drawing.Color.FromArgb(CType(CType(10, Byte), Integer), CType(CType(14, Byte), Integer), CType(CType(26, Byte), Integer))
        Me.btnKickP4.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnKickP4.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnKickP4.Font = New System.Drawing.Font("Consolas", 9.0!, System.Drawing.FontStyle.Bold)
        Me.btnKickP4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.btnKickP4.GlowColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.btnKickP4.Location = New System.Drawing.Point(0, 0)
        Me.btnKickP4.Name = "btnKickP4"
        Me.btnKickP4.Size = New System.Drawing.Size(75, 23)
        Me.btnKickP4.TabIndex = 0
        Me.btnKickP4.UseVisualStyleBackColor = False
        '
        'lblP4
        '
        Me.lblP4.Location = New System.Drawing.Point(0, 0)
        Me.lblP4.Name = "lblP4"
        Me.lblP4.Size = New System.Drawing.Size(100, 23)
        Me.lblP4.TabIndex = 0
        '
        'btnToggleP4
        '
        Me.btnToggleP4.BackColor = System.Drawing.Color.FromArgb(CType(CType(10, Byte), Integer), CType(CType(14, Byte), Integer), CType(CType(26, Byte), Integer))
        Me.btnToggleP4.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnToggleP4.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnToggleP4.Font = New System.Drawing.Font("Consolas", 9.0!, System.Drawing.FontStyle.Bold)
        Me.btnToggleP4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.btnToggleP4.GlowColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.btnToggleP4.Location = New System.Drawing.Point(0, 0)
        Me.btnToggleP4.Name = "btnToggleP4"
        Me.btnToggleP4.Size = New System.Drawing.Size(75, 23)
        Me.btnToggleP4.TabIndex = 0
        Me.btnToggleP4.UseVisualStyleBackColor = False
        '
        'lblP4User1
        '
        Me.lblP4User1.Location = New System.Drawing.Point(0, 0)
        Me.lblP4User1.Name = "lblP4User1"
        Me.lblP4User1.Size = New System.Drawing.Size(100, 23)
        Me.lblP4User1.TabIndex = 0
        '
        'lblP4User2
        '
        Me.lblP4User2.Location = New System.Drawing.Point(0, 0)
        Me.lblP4User2.Name = "lblP4User2"
        Me.lblP4User2.Size = New System.Drawing.Size(100, 23)
        Me.lblP4User2.TabIndex = 0
        '
        'スロット行
        '
        Me.SetupSlotRow(Me.pnlP1, Me.btnKickP1, Me.lblP1, "P1", Me.btnToggleP1, Me.lblP1User1, Me.lblP1User2)
        Me.SetupSlotRow(Me.pnlP2, Me.btnKickP2, Me.lblP2, "P2", Me.btnToggleP2, Me.lblP2User1, Me.lblP2User2)
        Me.SetupSlotRow(Me.pnlP3, Me.btnKickP3, Me.lblP3, "P3", Me.btnToggleP3, Me.lblP3User1, Me.lblP3User2)
        Me.SetupSlotRow(Me.pnlP4, Me.btnKickP4, Me.lblP4, "P4", Me.btnToggleP4, Me.lblP4User1, Me.lblP4User2)
        '
        'chkDiscord
        '
        Me.chkDiscord.AutoSize = False
        Me.chkDiscord.BackColor = System.Drawing.Color.Transparent
        Me.chkDiscord.Checked = True
        Me.chkDiscord.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkDiscord.Font = New System.Drawing.Font("Consolas", 9.0!, System.Drawing.FontStyle.Bold)
        Me.chkDiscord.ForeColor = System.Drawing.Color.FromArgb(CType(CType(114, Byte), Integer), CType(CType(137, Byte), Integer), CType(CType(218, Byte), Integer))
        Me.chkDiscord.Location = New System.Drawing.Point(20, 262)
        Me.chkDiscord.Name = "chkDiscord"
        Me.chkDiscord.Size = New System.Drawing.Size(200, 18)
        Me.chkDiscord.TabIndex = 10
        Me.chkDiscord.Text = "Post to Discord"
        Me.chkDiscord.UseVisualStyleBackColor = False
        '
        'btnDiscordTest
        '
        Me.btnDiscordTest.BackColor = System.Drawing.Color.FromArgb(CType(CType(10, Byte), Integer), CType(CType(14, Byte), Integer), CType(CType(26, Byte), Integer))
        Me.btnDiscordTest.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnDiscordTest.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnDiscordTest.Font = New System.Drawing.Font("Consolas", 10.0!, System.Drawing.FontStyle.Bold)
        Me.btnDiscordTest.ForeColor = System.Drawing.Color.FromArgb(CType(CType(114, Byte), Integer), CType(CType(137, Byte), Integer), CType(CType(218, Byte), Integer))
        Me.btnDiscordTest.GlowColor = System.Drawing.Color.FromArgb(CType(CType(114, Byte), Integer), CType(CType(137, Byte), Integer), CType(CType(218, Byte), Integer))
        Me.btnDiscordTest.Location = New System.Drawing.Point(20, 338)
        Me.btnDiscordTest.Name = "btnDiscordTest"
        Me.btnDiscordTest.Size = New System.Drawing.Size(524, 35)
        Me.btnDiscordTest.TabIndex = 9
        Me.btnDiscordTest.Text = "Discord Test Post"
        Me.btnDiscordTest.UseVisualStyleBackColor = False
        Me.btnDiscordTest.Visible = False
        '
        'chkCMD
        '
        Me.chkCMD.AutoSize = False
        Me.chkCMD.BackColor = System.Drawing.Color.Transparent
        Me.chkCMD.Font = New System.Drawing.Font("Consolas", 9.0!, System.Drawing.FontStyle.Bold)
        Me.chkCMD.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.chkCMD.Location = New System.Drawing.Point(20, 375)
        Me.chkCMD.Name = "chkCMD"
        Me.chkCMD.Size = New System.Drawing.Size(150, 18)
        Me.chkCMD.TabIndex = 20
        Me.chkCMD.Text = "CMD Window"
        Me.chkCMD.UseVisualStyleBackColor = False
        '
        'btnLunch01
        '
        Me.btnLunch01.BackColor = System.Drawing.Color.FromArgb(CType(CType(10, Byte), Integer), CType(CType(14, Byte), Integer), CType(CType(26, Byte), Integer))
        Me.btnLunch01.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnLunch01.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnLunch01.Font = New System.Drawing.Font("Consolas", 11.0!, System.Drawing.FontStyle.Bold)
        Me.btnLunch01.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(120, Byte), Integer))
        Me.btnLunch01.GlowColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(200, Byte), Integer), CType(CType(100, Byte), Integer))
        Me.btnLunch01.Location = New System.Drawing.Point(20, 398)
        Me.btnLunch01.Name = "btnLunch01"
        Me.btnLunch01.Size = New System.Drawing.Size(240, 35)
        Me.btnLunch01.TabIndex = 21
        Me.btnLunch01.Text = "Lunch_01"
        Me.btnLunch01.UseVisualStyleBackColor = False
        '
        'btnLunch02
        '
        Me.btnLunch02.BackColor = System.Drawing.Color.FromArgb(CType(CType(10, Byte), Integer), CType(CType(14, Byte), Integer), CType(CType(26, Byte), Integer))
        Me.btnLunch02.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnLunch02.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnLunch02.Font = New System.Drawing.Font("Consolas", 11.0!, System.Drawing.FontStyle.Bold)
        Me.btnLunch02.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(120, Byte), Integer))
        Me.btnLunch02.GlowColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(200, Byte), Integer), CType(CType(100, Byte), Integer))
        Me.btnLunch02.Location = New System.Drawing.Point(304, 398)
        Me.btnLunch02.Name = "btnLunch02"
        Me.btnLunch02.Size = New System.Drawing.Size(240, 35)
        Me.btnLunch02.TabIndex = 22
        Me.btnLunch02.Text = "Lunch_02"
        Me.btnLunch02.UseVisualStyleBackColor = False
        '
        'btnLunch03
        '
        Me.btnLunch03.BackColor = System.Drawing.Color.FromArgb(CType(CType(10, Byte), Integer), CType(CType(14, Byte), Integer), CType(CType(26, Byte), Integer))
        Me.btnLunch03.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnLunch03.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnLunch03.Font = New System.Drawing.Font("Consolas", 11.0!, System.Drawing.FontStyle.Bold)
        Me.btnLunch03.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(120, Byte), Integer))
        Me.btnLunch03.GlowColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(200, Byte), Integer), CType(CType(100, Byte), Integer))
        Me.btnLunch03.Location = New System.Drawing.Point(20, 438)
        Me.btnLunch03.Name = "btnLunch03"
        Me.btnLunch03.Size = New System.Drawing.Size(240, 35)
        Me.btnLunch03.TabIndex = 23
        Me.btnLunch03.Text = "Lunch_03"
        Me.btnLunch03.UseVisualStyleBackColor = False
        '
        'btnLunch04
        '
        Me.btnLunch04.BackColor = System.Drawing.Color.FromArgb(CType(CType(10, Byte), Integer), CType(CType(14, Byte), Integer), CType(CType(26, Byte), Integer))
        Me.btnLunch04.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnLunch04.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnLunch04.Font = New System.Drawing.Font("Consolas", 11.0!, System.Drawing.FontStyle.Bold)
        Me.btnLunch04.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(120, Byte), Integer))
        Me.btnLunch04.GlowColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(200, Byte), Integer), CType(CType(100, Byte), Integer))
        Me.btnLunch04.Location = New System.Drawing.Point(304, 438)
        Me.btnLunch04.Name = "btnLunch04"
        Me.btnLunch04.Size = New System.Drawing.Size(240, 35)
        Me.btnLunch04.TabIndex = 24
        Me.btnLunch04.Text = "Lunch_04"
        Me.btnLunch04.UseVisualStyleBackColor = False
        '
        'Form1
        '
        Me.ClientSize = New System.Drawing.Size(584, 520)
        Me.Controls.Add(Me.pnlMain)
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(5, Byte), Integer), CType(CType(10, Byte), Integer), CType(CType(25, Byte), Integer))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "Form1"
        Me.Text = "TordeNia v1.0.5"
        Me.pnlMain.ResumeLayout(False)
        Me.pnlMain.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents pnlMain As CyberPanel
    Friend WithEvents lblTitle As System.Windows.Forms.Label
    Friend WithEvents btnAlwaysOnTop As CyberButton
    Friend WithEvents lblCtrlCount As System.Windows.Forms.Label
    Friend WithEvents txtServerName As System.Windows.Forms.TextBox
    Friend WithEvents lblHostName As System.Windows.Forms.Label
    Friend WithEvents btnStart As CyberButton
    Friend WithEvents btnStop As CyberButton
    Friend WithEvents chkDiscord As System.Windows.Forms.CheckBox
    Friend WithEvents btnDiscordTest As CyberButton
    Friend WithEvents pnlP1 As CyberPanel
    Friend WithEvents btnKickP1 As CyberButton
    Friend WithEvents lblP1 As System.Windows.Forms.Label
    Friend WithEvents btnToggleP1 As CyberButton
    Friend WithEvents lblP1User1 As System.Windows.Forms.Label
    Friend WithEvents lblP1User2 As System.Windows.Forms.Label
    Friend WithEvents pnlP2 As CyberPanel
    Friend WithEvents btnKickP2 As CyberButton
    Friend WithEvents lblP2 As System.Windows.Forms.Label
    Friend WithEvents btnToggleP2 As CyberButton
    Friend WithEvents lblP2User1 As System.Windows.Forms.Label
    Friend WithEvents lblP2User2 As System.Windows.Forms.Label
    Friend WithEvents pnlP3 As CyberPanel
    Friend WithEvents btnKickP3 As CyberButton
    Friend WithEvents lblP3 As System.Windows.Forms.Label
    Friend WithEvents btnToggleP3 As CyberButton
    Friend WithEvents lblP3User1 As System.Windows.Forms.Label
    Friend WithEvents lblP3User2 As System.Windows.Forms.Label
    Friend WithEvents pnlP4 As CyberPanel
    Friend WithEvents btnKickP4 As CyberButton
    Friend WithEvents lblP4 As System.Windows.Forms.Label
    Friend WithEvents btnToggleP4 As CyberButton
    Friend WithEvents lblP4User1 As System.Windows.Forms.Label
    Friend WithEvents lblP4User2 As System.Windows.Forms.Label
    Friend WithEvents chkCMD As System.Windows.Forms.CheckBox
    Friend WithEvents btnLunch01 As CyberButton
    Friend WithEvents btnLunch02 As CyberButton
    Friend WithEvents btnLunch03 As CyberButton
    Friend WithEvents btnLunch04 As CyberButton
    Friend WithEvents btnVideoEncoder As CyberButton
    Friend WithEvents btnCodec As CyberButton
    Friend WithEvents cmbGame As System.Windows.Forms.ComboBox
End Class
