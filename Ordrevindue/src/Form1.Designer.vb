Partial Class Form1
    Inherits System.Windows.Forms.Form

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents timerStatusBarUpdate As System.Windows.Forms.Timer
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents TimerOrder As System.Windows.Forms.Timer
    Friend WithEvents SerialPort1 As System.IO.Ports.SerialPort
    Friend WithEvents msTop As System.Windows.Forms.MenuStrip
    Friend WithEvents OrdrevindueToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents IndstillingerToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LogToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AfslutToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents panelOrder As System.Windows.Forms.Panel
    Friend WithEvents wbOrder As System.Windows.Forms.WebBrowser
    Friend WithEvents btReject As System.Windows.Forms.Button
    Friend WithEvents btConfirm As System.Windows.Forms.Button
    Friend WithEvents panelSettings As System.Windows.Forms.Panel
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents buttonTestPrint As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cbPrintPort As System.Windows.Forms.ComboBox
    Friend WithEvents cbSound As System.Windows.Forms.CheckBox
    Friend WithEvents cbDiamond As System.Windows.Forms.CheckBox
    Friend WithEvents cbUdskrivKopi As System.Windows.Forms.CheckBox
    Friend WithEvents cbAutoConfirm As System.Windows.Forms.CheckBox
    Friend WithEvents tbPassword As System.Windows.Forms.TextBox
    Friend WithEvents tbUsername As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents panelLog As System.Windows.Forms.Panel
    Friend WithEvents tbLog As System.Windows.Forms.TextBox
    Friend WithEvents panelWeb As System.Windows.Forms.Panel
    Friend WithEvents wbWeb As System.Windows.Forms.WebBrowser
    Friend WithEvents StartToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cbAutoStart As System.Windows.Forms.CheckBox
    Friend WithEvents StatusBar1 As System.Windows.Forms.StatusBar
    Friend WithEvents StatusBarPanel2 As System.Windows.Forms.StatusBarPanel
    Friend WithEvents sbState As System.Windows.Forms.StatusBarPanel
    Friend WithEvents timerLogUpdate As System.Timers.Timer
    Friend WithEvents timerSaveSettings As System.Windows.Forms.Timer
    Friend WithEvents timerServer As System.Timers.Timer
    Friend WithEvents taskbar As System.Windows.Forms.NotifyIcon
    Friend WithEvents taskbar_menu As System.Windows.Forms.ContextMenu
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem3 As System.Windows.Forms.MenuItem

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.StatusBar1 = New System.Windows.Forms.StatusBar()
        Me.sbState = New System.Windows.Forms.StatusBarPanel()
        Me.StatusBarPanel2 = New System.Windows.Forms.StatusBarPanel()
        Me.timerLogUpdate = New System.Timers.Timer()
        Me.timerSaveSettings = New System.Windows.Forms.Timer(Me.components)
        Me.timerServer = New System.Timers.Timer()
        Me.taskbar = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.taskbar_menu = New System.Windows.Forms.ContextMenu()
        Me.MenuItem1 = New System.Windows.Forms.MenuItem()
        Me.MenuItem2 = New System.Windows.Forms.MenuItem()
        Me.MenuItem3 = New System.Windows.Forms.MenuItem()
        Me.timerStatusBarUpdate = New System.Windows.Forms.Timer(Me.components)
        Me.Button1 = New System.Windows.Forms.Button()
        Me.TimerOrder = New System.Windows.Forms.Timer(Me.components)
        Me.SerialPort1 = New System.IO.Ports.SerialPort(Me.components)
        Me.msTop = New System.Windows.Forms.MenuStrip()
        Me.OrdrevindueToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.StartToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.IndstillingerToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LogToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AfslutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.panelSettings = New System.Windows.Forms.Panel()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.buttonTestPrint = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.cbPrintPort = New System.Windows.Forms.ComboBox()
        Me.cbSound = New System.Windows.Forms.CheckBox()
        Me.cbDiamond = New System.Windows.Forms.CheckBox()
        Me.cbUdskrivKopi = New System.Windows.Forms.CheckBox()
        Me.cbAutoConfirm = New System.Windows.Forms.CheckBox()
        Me.tbPassword = New System.Windows.Forms.TextBox()
        Me.tbUsername = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.panelOrder = New System.Windows.Forms.Panel()
        Me.wbOrder = New System.Windows.Forms.WebBrowser()
        Me.btReject = New System.Windows.Forms.Button()
        Me.btConfirm = New System.Windows.Forms.Button()
        Me.panelLog = New System.Windows.Forms.Panel()
        Me.tbLog = New System.Windows.Forms.TextBox()
        Me.panelWeb = New System.Windows.Forms.Panel()
        Me.wbWeb = New System.Windows.Forms.WebBrowser()
        Me.cbAutoStart = New System.Windows.Forms.CheckBox()
        CType(Me.sbState, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.StatusBarPanel2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.timerLogUpdate, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.timerServer, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.msTop.SuspendLayout()
        Me.panelSettings.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.panelOrder.SuspendLayout()
        Me.panelLog.SuspendLayout()
        Me.panelWeb.SuspendLayout()
        Me.SuspendLayout()
        '
        'StatusBar1
        '
        Me.StatusBar1.Location = New System.Drawing.Point(0, 619)
        Me.StatusBar1.Name = "StatusBar1"
        Me.StatusBar1.Panels.AddRange(New System.Windows.Forms.StatusBarPanel() {Me.sbState, Me.StatusBarPanel2})
        Me.StatusBar1.ShowPanels = True
        Me.StatusBar1.Size = New System.Drawing.Size(776, 24)
        Me.StatusBar1.SizingGrip = False
        Me.StatusBar1.TabIndex = 1
        '
        'sbState
        '
        Me.sbState.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Spring
        Me.sbState.Name = "sbState"
        Me.sbState.Text = "Starter..."
        Me.sbState.Width = 388
        '
        'StatusBarPanel2
        '
        Me.StatusBarPanel2.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Spring
        Me.StatusBarPanel2.Name = "StatusBarPanel2"
        Me.StatusBarPanel2.Text = "(C) 2006-2012"
        Me.StatusBarPanel2.Width = 388
        '
        'timerLogUpdate
        '
        Me.timerLogUpdate.SynchronizingObject = Me
        '
        'timerSaveSettings
        '
        Me.timerSaveSettings.Interval = 1000
        '
        'timerServer
        '
        Me.timerServer.Enabled = True
        Me.timerServer.Interval = 1000.0R
        Me.timerServer.SynchronizingObject = Me
        '
        'taskbar
        '
        Me.taskbar.ContextMenu = Me.taskbar_menu
        Me.taskbar.Icon = CType(resources.GetObject("taskbar.Icon"), System.Drawing.Icon)
        Me.taskbar.Text = "Veldatec.dk"
        Me.taskbar.Visible = True
        '
        'taskbar_menu
        '
        Me.taskbar_menu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem1, Me.MenuItem2, Me.MenuItem3})
        '
        'MenuItem1
        '
        Me.MenuItem1.DefaultItem = True
        Me.MenuItem1.Index = 0
        Me.MenuItem1.Text = "Vis Ordrevindue"
        '
        'MenuItem2
        '
        Me.MenuItem2.Index = 1
        Me.MenuItem2.Text = "Indstillinger"
        '
        'MenuItem3
        '
        Me.MenuItem3.Index = 2
        Me.MenuItem3.Text = "Afslut Ordrevindue"
        '
        'timerStatusBarUpdate
        '
        Me.timerStatusBarUpdate.Enabled = True
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(313, 341)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(112, 24)
        Me.Button1.TabIndex = 4
        Me.Button1.Text = "Indlæs igen"
        '
        'TimerOrder
        '
        Me.TimerOrder.Interval = 1000
        '
        'msTop
        '
        Me.msTop.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.OrdrevindueToolStripMenuItem})
        Me.msTop.Location = New System.Drawing.Point(0, 0)
        Me.msTop.Name = "msTop"
        Me.msTop.Size = New System.Drawing.Size(776, 24)
        Me.msTop.TabIndex = 2
        Me.msTop.Text = "MenuStrip1"
        '
        'OrdrevindueToolStripMenuItem
        '
        Me.OrdrevindueToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.StartToolStripMenuItem, Me.IndstillingerToolStripMenuItem, Me.LogToolStripMenuItem, Me.AfslutToolStripMenuItem})
        Me.OrdrevindueToolStripMenuItem.Name = "OrdrevindueToolStripMenuItem"
        Me.OrdrevindueToolStripMenuItem.Size = New System.Drawing.Size(85, 20)
        Me.OrdrevindueToolStripMenuItem.Text = "Ordrevindue"
        '
        'StartToolStripMenuItem
        '
        Me.StartToolStripMenuItem.Name = "StartToolStripMenuItem"
        Me.StartToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.StartToolStripMenuItem.Text = "Start"
        '
        'IndstillingerToolStripMenuItem
        '
        Me.IndstillingerToolStripMenuItem.Name = "IndstillingerToolStripMenuItem"
        Me.IndstillingerToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.IndstillingerToolStripMenuItem.Text = "Indstillinger"
        '
        'LogToolStripMenuItem
        '
        Me.LogToolStripMenuItem.Name = "LogToolStripMenuItem"
        Me.LogToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.LogToolStripMenuItem.Text = "Log"
        '
        'AfslutToolStripMenuItem
        '
        Me.AfslutToolStripMenuItem.Name = "AfslutToolStripMenuItem"
        Me.AfslutToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.AfslutToolStripMenuItem.Text = "Afslut"
        '
        'panelSettings
        '
        Me.panelSettings.Controls.Add(Me.GroupBox2)
        Me.panelSettings.Controls.Add(Me.tbPassword)
        Me.panelSettings.Controls.Add(Me.tbUsername)
        Me.panelSettings.Controls.Add(Me.Label2)
        Me.panelSettings.Controls.Add(Me.Label1)
        Me.panelSettings.Controls.Add(Me.GroupBox1)
        Me.panelSettings.Location = New System.Drawing.Point(12, 281)
        Me.panelSettings.Name = "panelSettings"
        Me.panelSettings.Size = New System.Drawing.Size(687, 290)
        Me.panelSettings.TabIndex = 3
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.cbAutoStart)
        Me.GroupBox2.Controls.Add(Me.buttonTestPrint)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Controls.Add(Me.cbPrintPort)
        Me.GroupBox2.Controls.Add(Me.cbSound)
        Me.GroupBox2.Controls.Add(Me.cbDiamond)
        Me.GroupBox2.Controls.Add(Me.cbUdskrivKopi)
        Me.GroupBox2.Controls.Add(Me.cbAutoConfirm)
        Me.GroupBox2.Location = New System.Drawing.Point(298, 22)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(372, 245)
        Me.GroupBox2.TabIndex = 11
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Ordrehåndtering"
        '
        'buttonTestPrint
        '
        Me.buttonTestPrint.Location = New System.Drawing.Point(260, 200)
        Me.buttonTestPrint.Name = "buttonTestPrint"
        Me.buttonTestPrint.Size = New System.Drawing.Size(75, 23)
        Me.buttonTestPrint.TabIndex = 8
        Me.buttonTestPrint.Text = "Test print"
        Me.buttonTestPrint.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(27, 203)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(56, 13)
        Me.Label3.TabIndex = 7
        Me.Label3.Text = "Udskriv til:"
        '
        'cbPrintPort
        '
        Me.cbPrintPort.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbPrintPort.FormattingEnabled = True
        Me.cbPrintPort.Items.AddRange(New Object() {"standard", "bonprint"})
        Me.cbPrintPort.Location = New System.Drawing.Point(89, 200)
        Me.cbPrintPort.Name = "cbPrintPort"
        Me.cbPrintPort.Size = New System.Drawing.Size(165, 21)
        Me.cbPrintPort.TabIndex = 6
        '
        'cbSound
        '
        Me.cbSound.AutoSize = True
        Me.cbSound.Location = New System.Drawing.Point(32, 130)
        Me.cbSound.Name = "cbSound"
        Me.cbSound.Size = New System.Drawing.Size(105, 17)
        Me.cbSound.TabIndex = 4
        Me.cbSound.Text = "Lyd ved ny ordre"
        Me.cbSound.UseVisualStyleBackColor = True
        '
        'cbDiamond
        '
        Me.cbDiamond.AutoSize = True
        Me.cbDiamond.Location = New System.Drawing.Point(32, 98)
        Me.cbDiamond.Name = "cbDiamond"
        Me.cbDiamond.Size = New System.Drawing.Size(140, 17)
        Me.cbDiamond.TabIndex = 3
        Me.cbDiamond.Text = "Overfør data til Diamond"
        Me.cbDiamond.UseVisualStyleBackColor = True
        '
        'cbUdskrivKopi
        '
        Me.cbUdskrivKopi.Location = New System.Drawing.Point(32, 66)
        Me.cbUdskrivKopi.Name = "cbUdskrivKopi"
        Me.cbUdskrivKopi.Size = New System.Drawing.Size(168, 16)
        Me.cbUdskrivKopi.TabIndex = 2
        Me.cbUdskrivKopi.Text = "Udskriv kopi af ordrer"
        '
        'cbAutoConfirm
        '
        Me.cbAutoConfirm.Location = New System.Drawing.Point(32, 32)
        Me.cbAutoConfirm.Name = "cbAutoConfirm"
        Me.cbAutoConfirm.Size = New System.Drawing.Size(184, 24)
        Me.cbAutoConfirm.TabIndex = 0
        Me.cbAutoConfirm.Text = "Godkend ordre automatisk"
        '
        'tbPassword
        '
        Me.tbPassword.Location = New System.Drawing.Point(114, 86)
        Me.tbPassword.Name = "tbPassword"
        Me.tbPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.tbPassword.Size = New System.Drawing.Size(120, 20)
        Me.tbPassword.TabIndex = 7
        '
        'tbUsername
        '
        Me.tbUsername.Location = New System.Drawing.Point(114, 54)
        Me.tbUsername.Name = "tbUsername"
        Me.tbUsername.Size = New System.Drawing.Size(120, 20)
        Me.tbUsername.TabIndex = 6
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(42, 86)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(88, 16)
        Me.Label2.TabIndex = 9
        Me.Label2.Text = "Password:"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(42, 54)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(80, 16)
        Me.Label1.TabIndex = 8
        Me.Label1.Text = "Brugernavn:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'GroupBox1
        '
        Me.GroupBox1.Location = New System.Drawing.Point(18, 22)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(256, 112)
        Me.GroupBox1.TabIndex = 10
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Brugerindstillinger"
        '
        'panelOrder
        '
        Me.panelOrder.Controls.Add(Me.wbOrder)
        Me.panelOrder.Controls.Add(Me.btReject)
        Me.panelOrder.Controls.Add(Me.btConfirm)
        Me.panelOrder.Location = New System.Drawing.Point(12, 33)
        Me.panelOrder.Name = "panelOrder"
        Me.panelOrder.Size = New System.Drawing.Size(336, 239)
        Me.panelOrder.TabIndex = 4
        '
        'wbOrder
        '
        Me.wbOrder.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.wbOrder.Location = New System.Drawing.Point(3, 3)
        Me.wbOrder.MinimumSize = New System.Drawing.Size(20, 20)
        Me.wbOrder.Name = "wbOrder"
        Me.wbOrder.ScriptErrorsSuppressed = True
        Me.wbOrder.Size = New System.Drawing.Size(330, 167)
        Me.wbOrder.TabIndex = 6
        '
        'btReject
        '
        Me.btReject.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.btReject.BackColor = System.Drawing.SystemColors.Control
        Me.btReject.Enabled = False
        Me.btReject.Font = New System.Drawing.Font("Microsoft Sans Serif", 20.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btReject.ForeColor = System.Drawing.Color.Red
        Me.btReject.Location = New System.Drawing.Point(169, 176)
        Me.btReject.Name = "btReject"
        Me.btReject.Size = New System.Drawing.Size(152, 56)
        Me.btReject.TabIndex = 5
        Me.btReject.Text = "Afvis"
        Me.btReject.UseVisualStyleBackColor = False
        '
        'btConfirm
        '
        Me.btConfirm.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.btConfirm.BackColor = System.Drawing.SystemColors.Control
        Me.btConfirm.Enabled = False
        Me.btConfirm.Font = New System.Drawing.Font("Microsoft Sans Serif", 20.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btConfirm.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btConfirm.Location = New System.Drawing.Point(11, 176)
        Me.btConfirm.Name = "btConfirm"
        Me.btConfirm.Size = New System.Drawing.Size(152, 56)
        Me.btConfirm.TabIndex = 4
        Me.btConfirm.Text = "Bekræft"
        Me.btConfirm.UseVisualStyleBackColor = False
        '
        'panelLog
        '
        Me.panelLog.Controls.Add(Me.tbLog)
        Me.panelLog.Location = New System.Drawing.Point(354, 33)
        Me.panelLog.Name = "panelLog"
        Me.panelLog.Size = New System.Drawing.Size(345, 239)
        Me.panelLog.TabIndex = 5
        '
        'tbLog
        '
        Me.tbLog.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tbLog.Location = New System.Drawing.Point(0, 0)
        Me.tbLog.Multiline = True
        Me.tbLog.Name = "tbLog"
        Me.tbLog.Size = New System.Drawing.Size(345, 239)
        Me.tbLog.TabIndex = 1
        '
        'panelWeb
        '
        Me.panelWeb.Controls.Add(Me.wbWeb)
        Me.panelWeb.Location = New System.Drawing.Point(354, 278)
        Me.panelWeb.Name = "panelWeb"
        Me.panelWeb.Size = New System.Drawing.Size(344, 225)
        Me.panelWeb.TabIndex = 6
        '
        'wbWeb
        '
        Me.wbWeb.Dock = System.Windows.Forms.DockStyle.Fill
        Me.wbWeb.Location = New System.Drawing.Point(0, 0)
        Me.wbWeb.MinimumSize = New System.Drawing.Size(20, 20)
        Me.wbWeb.Name = "wbWeb"
        Me.wbWeb.ScriptErrorsSuppressed = True
        Me.wbWeb.Size = New System.Drawing.Size(344, 225)
        Me.wbWeb.TabIndex = 7
        '
        'cbAutoStart
        '
        Me.cbAutoStart.AutoSize = True
        Me.cbAutoStart.Location = New System.Drawing.Point(32, 162)
        Me.cbAutoStart.Name = "cbAutoStart"
        Me.cbAutoStart.Size = New System.Drawing.Size(163, 17)
        Me.cbAutoStart.TabIndex = 9
        Me.cbAutoStart.Text = "Start Ordrevindue automatisk"
        Me.cbAutoStart.UseVisualStyleBackColor = True
        '
        'Form1
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(776, 643)
        Me.Controls.Add(Me.panelSettings)
        Me.Controls.Add(Me.panelWeb)
        Me.Controls.Add(Me.panelLog)
        Me.Controls.Add(Me.panelOrder)
        Me.Controls.Add(Me.StatusBar1)
        Me.Controls.Add(Me.msTop)
        Me.MainMenuStrip = Me.msTop
        Me.MinimumSize = New System.Drawing.Size(775, 500)
        Me.Name = "Form1"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Ordrevindue"
        Me.WindowState = System.Windows.Forms.FormWindowState.Minimized
        CType(Me.sbState, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.StatusBarPanel2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.timerLogUpdate, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.timerServer, System.ComponentModel.ISupportInitialize).EndInit()
        Me.msTop.ResumeLayout(False)
        Me.msTop.PerformLayout()
        Me.panelSettings.ResumeLayout(False)
        Me.panelSettings.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.panelOrder.ResumeLayout(False)
        Me.panelLog.ResumeLayout(False)
        Me.panelLog.PerformLayout()
        Me.panelWeb.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
