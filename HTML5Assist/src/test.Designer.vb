Partial Class test
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(test))
        Me.pnlWebHost = New System.Windows.Forms.Panel()
        Me.PlumCEFBrowser1 = New Electrichromium1916.PlumCEFBrowser()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.tmrAdminCheck = New System.Windows.Forms.Timer(Me.components)
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuShowAddressBar = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuBack = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuForward = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuReload = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuReloadStartPage = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuRestart = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuClearCache = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPrint = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSaveScreenShot = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuViewSource = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEditPage = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuSimulate = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuNewInstance = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuChromeDisplayMode = New System.Windows.Forms.ToolStripMenuItem()
        Me.ShowAllChromeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ShowCompactChromeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.NoChromeFullScreenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuRotate = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuRotateAll = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFullScreenDesktop = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuGeolocation = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.ShowDeveloperToolsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.InspectElementMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FindMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.BrowserRuntimeSettingsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator()
        Me.HTML5AssistSettingsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
        Me.CloseToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.tmrStartup = New System.Windows.Forms.Timer(Me.components)
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.pnlWebHost.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlWebHost
        '
        Me.pnlWebHost.Controls.Add(Me.PlumCEFBrowser1)
        Me.pnlWebHost.Controls.Add(Me.Panel1)
        Me.pnlWebHost.Location = New System.Drawing.Point(28, 112)
        Me.pnlWebHost.Name = "pnlWebHost"
        Me.pnlWebHost.Size = New System.Drawing.Size(320, 564)
        Me.pnlWebHost.TabIndex = 0
        '
        'PlumCEFBrowser1
        '
        Me.PlumCEFBrowser1.AllowDrop = True
        Me.PlumCEFBrowser1.BackColor = System.Drawing.Color.White
        Me.PlumCEFBrowser1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PlumCEFBrowser1.Location = New System.Drawing.Point(0, 32)
        Me.PlumCEFBrowser1.Name = "PlumCEFBrowser1"
        Me.PlumCEFBrowser1.shrinkToFit = False
        Me.PlumCEFBrowser1.simulateTouchEvents = False
        Me.PlumCEFBrowser1.Size = New System.Drawing.Size(320, 532)
        Me.PlumCEFBrowser1.TabIndex = 0
        Me.PlumCEFBrowser1.userAgent = ""
        Me.PlumCEFBrowser1.userStyles = Nothing
        Me.PlumCEFBrowser1.useSecuritySandbox = False
        Me.PlumCEFBrowser1.zoomLevel = "1"
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.Black
        Me.Panel1.Controls.Add(Me.TextBox1)
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(320, 32)
        Me.Panel1.TabIndex = 1
        Me.Panel1.Visible = False
        '
        'TextBox1
        '
        Me.TextBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBox1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TextBox1.Font = New System.Drawing.Font("Segoe UI", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBox1.Location = New System.Drawing.Point(0, 3)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(320, 27)
        Me.TextBox1.TabIndex = 4
        Me.TextBox1.Visible = False
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label1.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.White
        Me.Label1.Location = New System.Drawing.Point(0, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(320, 32)
        Me.Label1.TabIndex = 6
        Me.Label1.Text = "Browser Chrome"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'tmrAdminCheck
        '
        Me.tmrAdminCheck.Interval = 50
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuShowAddressBar, Me.ToolStripSeparator4, Me.mnuBack, Me.mnuForward, Me.mnuReload, Me.mnuReloadStartPage, Me.ToolStripSeparator1, Me.mnuRestart, Me.mnuClearCache, Me.mnuPrint, Me.mnuSaveScreenShot, Me.mnuViewSource, Me.mnuEditPage, Me.ToolStripSeparator3, Me.mnuSimulate, Me.mnuNewInstance, Me.mnuChromeDisplayMode, Me.mnuRotate, Me.mnuRotateAll, Me.mnuFullScreenDesktop, Me.mnuGeolocation, Me.ToolStripSeparator2, Me.ShowDeveloperToolsToolStripMenuItem, Me.InspectElementMenuItem, Me.FindMenuItem, Me.ToolStripSeparator5, Me.BrowserRuntimeSettingsToolStripMenuItem, Me.ToolStripSeparator7, Me.HTML5AssistSettingsToolStripMenuItem, Me.ToolStripSeparator6, Me.CloseToolStripMenuItem})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(510, 596)
        Me.ContextMenuStrip1.Text = "HTML5.Assist()"
        '
        'mnuShowAddressBar
        '
        Me.mnuShowAddressBar.Name = "mnuShowAddressBar"
        Me.mnuShowAddressBar.ShortcutKeyDisplayString = "Alt+D"
        Me.mnuShowAddressBar.Size = New System.Drawing.Size(509, 22)
        Me.mnuShowAddressBar.Text = "Show address bar"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(506, 6)
        '
        'mnuBack
        '
        Me.mnuBack.Name = "mnuBack"
        Me.mnuBack.ShortcutKeyDisplayString = "Backspace"
        Me.mnuBack.Size = New System.Drawing.Size(509, 22)
        Me.mnuBack.Text = "Back"
        '
        'mnuForward
        '
        Me.mnuForward.Name = "mnuForward"
        Me.mnuForward.ShortcutKeyDisplayString = "Shift+Backspace"
        Me.mnuForward.Size = New System.Drawing.Size(509, 22)
        Me.mnuForward.Text = "Forward"
        '
        'mnuReload
        '
        Me.mnuReload.Name = "mnuReload"
        Me.mnuReload.ShortcutKeyDisplayString = "F5"
        Me.mnuReload.Size = New System.Drawing.Size(509, 22)
        Me.mnuReload.Text = "Reload"
        '
        'mnuReloadStartPage
        '
        Me.mnuReloadStartPage.Name = "mnuReloadStartPage"
        Me.mnuReloadStartPage.ShortcutKeyDisplayString = "Ctrl+Shift+F5"
        Me.mnuReloadStartPage.Size = New System.Drawing.Size(509, 22)
        Me.mnuReloadStartPage.Text = "Reload project start page"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(506, 6)
        '
        'mnuRestart
        '
        Me.mnuRestart.Name = "mnuRestart"
        Me.mnuRestart.Size = New System.Drawing.Size(509, 22)
        Me.mnuRestart.Text = "Restart simulator"
        '
        'mnuClearCache
        '
        Me.mnuClearCache.Name = "mnuClearCache"
        Me.mnuClearCache.Size = New System.Drawing.Size(509, 22)
        Me.mnuClearCache.Text = "Clear cache (Requires automated simulator restart)"
        '
        'mnuPrint
        '
        Me.mnuPrint.Name = "mnuPrint"
        Me.mnuPrint.ShortcutKeyDisplayString = "Ctrl+P"
        Me.mnuPrint.Size = New System.Drawing.Size(509, 22)
        Me.mnuPrint.Text = "Print..."
        '
        'mnuSaveScreenShot
        '
        Me.mnuSaveScreenShot.Name = "mnuSaveScreenShot"
        Me.mnuSaveScreenShot.ShortcutKeyDisplayString = "Ctrl+Shift+P"
        Me.mnuSaveScreenShot.Size = New System.Drawing.Size(509, 22)
        Me.mnuSaveScreenShot.Text = "Save screen shot"
        '
        'mnuViewSource
        '
        Me.mnuViewSource.Name = "mnuViewSource"
        Me.mnuViewSource.Size = New System.Drawing.Size(509, 22)
        Me.mnuViewSource.Text = "View page source"
        '
        'mnuEditPage
        '
        Me.mnuEditPage.Name = "mnuEditPage"
        Me.mnuEditPage.ShortcutKeyDisplayString = "Ctrl+Shift+E"
        Me.mnuEditPage.Size = New System.Drawing.Size(509, 22)
        Me.mnuEditPage.Text = "Edit Page"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(506, 6)
        '
        'mnuSimulate
        '
        Me.mnuSimulate.Name = "mnuSimulate"
        Me.mnuSimulate.Size = New System.Drawing.Size(509, 22)
        Me.mnuSimulate.Text = "Simulate"
        '
        'mnuNewInstance
        '
        Me.mnuNewInstance.Name = "mnuNewInstance"
        Me.mnuNewInstance.Size = New System.Drawing.Size(509, 22)
        Me.mnuNewInstance.Text = "New linked instance"
        '
        'mnuChromeDisplayMode
        '
        Me.mnuChromeDisplayMode.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ShowAllChromeToolStripMenuItem, Me.ShowCompactChromeToolStripMenuItem, Me.NoChromeFullScreenToolStripMenuItem})
        Me.mnuChromeDisplayMode.Name = "mnuChromeDisplayMode"
        Me.mnuChromeDisplayMode.Size = New System.Drawing.Size(509, 22)
        Me.mnuChromeDisplayMode.Text = "Browser chrome display mode"
        '
        'ShowAllChromeToolStripMenuItem
        '
        Me.ShowAllChromeToolStripMenuItem.Checked = True
        Me.ShowAllChromeToolStripMenuItem.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ShowAllChromeToolStripMenuItem.Name = "ShowAllChromeToolStripMenuItem"
        Me.ShowAllChromeToolStripMenuItem.ShortcutKeyDisplayString = "Ctrl+Shift+F1"
        Me.ShowAllChromeToolStripMenuItem.Size = New System.Drawing.Size(280, 22)
        Me.ShowAllChromeToolStripMenuItem.Text = "Show all chrome"
        '
        'ShowCompactChromeToolStripMenuItem
        '
        Me.ShowCompactChromeToolStripMenuItem.Name = "ShowCompactChromeToolStripMenuItem"
        Me.ShowCompactChromeToolStripMenuItem.ShortcutKeyDisplayString = "Ctrl+Shift+F2"
        Me.ShowCompactChromeToolStripMenuItem.Size = New System.Drawing.Size(280, 22)
        Me.ShowCompactChromeToolStripMenuItem.Text = "Show compact chrome"
        '
        'NoChromeFullScreenToolStripMenuItem
        '
        Me.NoChromeFullScreenToolStripMenuItem.Name = "NoChromeFullScreenToolStripMenuItem"
        Me.NoChromeFullScreenToolStripMenuItem.ShortcutKeyDisplayString = "Ctrl+Shift+F3"
        Me.NoChromeFullScreenToolStripMenuItem.Size = New System.Drawing.Size(280, 22)
        Me.NoChromeFullScreenToolStripMenuItem.Text = "No chrome (Full Screen)"
        '
        'mnuRotate
        '
        Me.mnuRotate.Name = "mnuRotate"
        Me.mnuRotate.ShortcutKeyDisplayString = "Ctrl+Right, Ctrl-Left"
        Me.mnuRotate.Size = New System.Drawing.Size(509, 22)
        Me.mnuRotate.Text = "Rotate 90 degrees (This simulator)"
        '
        'mnuRotateAll
        '
        Me.mnuRotateAll.Name = "mnuRotateAll"
        Me.mnuRotateAll.ShortcutKeyDisplayString = "Ctrl+Shift+Right, Ctrl+Shift+Left"
        Me.mnuRotateAll.Size = New System.Drawing.Size(509, 22)
        Me.mnuRotateAll.Text = "Rotate 90 degress (This and all linked simulators)"
        '
        'mnuFullScreenDesktop
        '
        Me.mnuFullScreenDesktop.Name = "mnuFullScreenDesktop"
        Me.mnuFullScreenDesktop.ShortcutKeyDisplayString = "F11"
        Me.mnuFullScreenDesktop.Size = New System.Drawing.Size(509, 22)
        Me.mnuFullScreenDesktop.Text = "Toggle full screen desktop mode"
        '
        'mnuGeolocation
        '
        Me.mnuGeolocation.Name = "mnuGeolocation"
        Me.mnuGeolocation.Size = New System.Drawing.Size(509, 22)
        Me.mnuGeolocation.Text = "Geolocation coordinates..."
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(506, 6)
        '
        'ShowDeveloperToolsToolStripMenuItem
        '
        Me.ShowDeveloperToolsToolStripMenuItem.Name = "ShowDeveloperToolsToolStripMenuItem"
        Me.ShowDeveloperToolsToolStripMenuItem.ShortcutKeyDisplayString = "Ctrl+Shift+C, F12"
        Me.ShowDeveloperToolsToolStripMenuItem.Size = New System.Drawing.Size(509, 22)
        Me.ShowDeveloperToolsToolStripMenuItem.Text = "Developer tools"
        '
        'InspectElementMenuItem
        '
        Me.InspectElementMenuItem.Name = "InspectElementMenuItem"
        Me.InspectElementMenuItem.Size = New System.Drawing.Size(509, 22)
        Me.InspectElementMenuItem.Text = "Inspect element"
        '
        'FindMenuItem
        '
        Me.FindMenuItem.Name = "FindMenuItem"
        Me.FindMenuItem.ShortcutKeyDisplayString = "Ctrl-F"
        Me.FindMenuItem.Size = New System.Drawing.Size(509, 22)
        Me.FindMenuItem.Text = "Find text..."
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(506, 6)
        '
        'BrowserRuntimeSettingsToolStripMenuItem
        '
        Me.BrowserRuntimeSettingsToolStripMenuItem.Name = "BrowserRuntimeSettingsToolStripMenuItem"
        Me.BrowserRuntimeSettingsToolStripMenuItem.Size = New System.Drawing.Size(509, 22)
        Me.BrowserRuntimeSettingsToolStripMenuItem.Text = "Project settings..."
        '
        'ToolStripSeparator7
        '
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        Me.ToolStripSeparator7.Size = New System.Drawing.Size(506, 6)
        '
        'HTML5AssistSettingsToolStripMenuItem
        '
        Me.HTML5AssistSettingsToolStripMenuItem.Name = "HTML5AssistSettingsToolStripMenuItem"
        Me.HTML5AssistSettingsToolStripMenuItem.Size = New System.Drawing.Size(509, 22)
        Me.HTML5AssistSettingsToolStripMenuItem.Text = "HTML5.Assist Global preferences..."
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(506, 6)
        '
        'CloseToolStripMenuItem
        '
        Me.CloseToolStripMenuItem.Name = "CloseToolStripMenuItem"
        Me.CloseToolStripMenuItem.ShortcutKeyDisplayString = "Alt+F4"
        Me.CloseToolStripMenuItem.Size = New System.Drawing.Size(509, 22)
        Me.CloseToolStripMenuItem.Text = "Close"
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'test
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(233, Byte), Integer), CType(CType(233, Byte), Integer), CType(CType(233, Byte), Integer))
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.ClientSize = New System.Drawing.Size(377, 794)
        Me.ControlBox = False
        Me.Controls.Add(Me.pnlWebHost)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "test"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.TransparencyKey = System.Drawing.Color.FromArgb(CType(CType(233, Byte), Integer), CType(CType(233, Byte), Integer), CType(CType(233, Byte), Integer))
        Me.pnlWebHost.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlWebHost As System.Windows.Forms.Panel
    Friend WithEvents PlumCEFBrowser1 As Electrichromium1916.PlumCEFBrowser
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents tmrAdminCheck As System.Windows.Forms.Timer
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuShowAddressBar As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuBack As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuForward As System.Windows.Forms.ToolStripMenuItem
End Class
