<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRuntimeSettings
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmRuntimeSettings))
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.chkTouchEvents = New System.Windows.Forms.CheckBox()
        Me.chkOpenMostRecent = New System.Windows.Forms.CheckBox()
        Me.chkAutoOpenDevTools = New System.Windows.Forms.CheckBox()
        Me.chkClearCache = New System.Windows.Forms.CheckBox()
        Me.chkCompactScrollbar = New System.Windows.Forms.CheckBox()
        Me.chkGPU = New System.Windows.Forms.CheckBox()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.chkWebAudio = New System.Windows.Forms.CheckBox()
        Me.chkAccelCanvas = New System.Windows.Forms.CheckBox()
        Me.chkSmoothScrolling = New System.Windows.Forms.CheckBox()
        Me.chkWebGL = New System.Windows.Forms.CheckBox()
        Me.chkGeolocation = New System.Windows.Forms.CheckBox()
        Me.chkAppCache = New System.Windows.Forms.CheckBox()
        Me.chkPlugins = New System.Windows.Forms.CheckBox()
        Me.chkJavaScript = New System.Windows.Forms.CheckBox()
        Me.chkLocalStorage = New System.Windows.Forms.CheckBox()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.cboDevices = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Panel3.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Panel3
        '
        Me.Panel3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel3.Controls.Add(Me.chkTouchEvents)
        Me.Panel3.Controls.Add(Me.chkOpenMostRecent)
        Me.Panel3.Controls.Add(Me.chkAutoOpenDevTools)
        Me.Panel3.Controls.Add(Me.chkClearCache)
        Me.Panel3.Controls.Add(Me.chkCompactScrollbar)
        Me.Panel3.Controls.Add(Me.chkGPU)
        Me.Panel3.Controls.Add(Me.PictureBox1)
        Me.Panel3.Controls.Add(Me.chkWebAudio)
        Me.Panel3.Controls.Add(Me.chkAccelCanvas)
        Me.Panel3.Controls.Add(Me.chkSmoothScrolling)
        Me.Panel3.Controls.Add(Me.chkWebGL)
        Me.Panel3.Controls.Add(Me.chkGeolocation)
        Me.Panel3.Controls.Add(Me.chkAppCache)
        Me.Panel3.Controls.Add(Me.chkPlugins)
        Me.Panel3.Controls.Add(Me.chkJavaScript)
        Me.Panel3.Controls.Add(Me.chkLocalStorage)
        Me.Panel3.Location = New System.Drawing.Point(13, 88)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(685, 152)
        Me.Panel3.TabIndex = 17
        '
        'chkTouchEvents
        '
        Me.chkTouchEvents.AutoSize = True
        Me.chkTouchEvents.Location = New System.Drawing.Point(438, 126)
        Me.chkTouchEvents.Name = "chkTouchEvents"
        Me.chkTouchEvents.Size = New System.Drawing.Size(189, 17)
        Me.chkTouchEvents.TabIndex = 24
        Me.chkTouchEvents.Text = "Simulate JavaScript Touch Events"
        Me.chkTouchEvents.UseVisualStyleBackColor = True
        '
        'chkOpenMostRecent
        '
        Me.chkOpenMostRecent.AutoSize = True
        Me.chkOpenMostRecent.Location = New System.Drawing.Point(438, 98)
        Me.chkOpenMostRecent.Name = "chkOpenMostRecent"
        Me.chkOpenMostRecent.Size = New System.Drawing.Size(193, 17)
        Me.chkOpenMostRecent.TabIndex = 23
        Me.chkOpenMostRecent.Text = "Open Most Recent Page at Startup"
        Me.chkOpenMostRecent.UseVisualStyleBackColor = True
        '
        'chkAutoOpenDevTools
        '
        Me.chkAutoOpenDevTools.AutoSize = True
        Me.chkAutoOpenDevTools.Location = New System.Drawing.Point(438, 69)
        Me.chkAutoOpenDevTools.Name = "chkAutoOpenDevTools"
        Me.chkAutoOpenDevTools.Size = New System.Drawing.Size(150, 17)
        Me.chkAutoOpenDevTools.TabIndex = 22
        Me.chkAutoOpenDevTools.Text = "Open DevTools at Startup"
        Me.chkAutoOpenDevTools.UseVisualStyleBackColor = True
        '
        'chkClearCache
        '
        Me.chkClearCache.AutoSize = True
        Me.chkClearCache.Location = New System.Drawing.Point(438, 41)
        Me.chkClearCache.Name = "chkClearCache"
        Me.chkClearCache.Size = New System.Drawing.Size(133, 17)
        Me.chkClearCache.TabIndex = 21
        Me.chkClearCache.Text = "Clear Cache at Startup"
        Me.chkClearCache.UseVisualStyleBackColor = True
        '
        'chkCompactScrollbar
        '
        Me.chkCompactScrollbar.AutoSize = True
        Me.chkCompactScrollbar.Checked = True
        Me.chkCompactScrollbar.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkCompactScrollbar.Location = New System.Drawing.Point(438, 14)
        Me.chkCompactScrollbar.Name = "chkCompactScrollbar"
        Me.chkCompactScrollbar.Size = New System.Drawing.Size(119, 17)
        Me.chkCompactScrollbar.TabIndex = 20
        Me.chkCompactScrollbar.Text = "Minimal Scrollbar UI"
        Me.chkCompactScrollbar.UseVisualStyleBackColor = True
        '
        'chkGPU
        '
        Me.chkGPU.AutoSize = True
        Me.chkGPU.Checked = True
        Me.chkGPU.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkGPU.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkGPU.Location = New System.Drawing.Point(236, 125)
        Me.chkGPU.Name = "chkGPU"
        Me.chkGPU.Size = New System.Drawing.Size(117, 18)
        Me.chkGPU.TabIndex = 19
        Me.chkGPU.Text = "GPU Acceleration"
        Me.chkGPU.UseVisualStyleBackColor = True
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(631, 7)
        Me.PictureBox1.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Padding = New System.Windows.Forms.Padding(0, 1, 0, 0)
        Me.PictureBox1.Size = New System.Drawing.Size(44, 72)
        Me.PictureBox1.TabIndex = 18
        Me.PictureBox1.TabStop = False
        '
        'chkWebAudio
        '
        Me.chkWebAudio.AutoSize = True
        Me.chkWebAudio.Checked = True
        Me.chkWebAudio.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkWebAudio.Enabled = False
        Me.chkWebAudio.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkWebAudio.Location = New System.Drawing.Point(236, 97)
        Me.chkWebAudio.Name = "chkWebAudio"
        Me.chkWebAudio.Size = New System.Drawing.Size(85, 18)
        Me.chkWebAudio.TabIndex = 17
        Me.chkWebAudio.Text = "Web Audio"
        Me.chkWebAudio.UseVisualStyleBackColor = True
        '
        'chkAccelCanvas
        '
        Me.chkAccelCanvas.AutoSize = True
        Me.chkAccelCanvas.Checked = True
        Me.chkAccelCanvas.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkAccelCanvas.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkAccelCanvas.Location = New System.Drawing.Point(236, 69)
        Me.chkAccelCanvas.Name = "chkAccelCanvas"
        Me.chkAccelCanvas.Size = New System.Drawing.Size(145, 18)
        Me.chkAccelCanvas.TabIndex = 16
        Me.chkAccelCanvas.Text = "Accelerated 2D Canvas"
        Me.chkAccelCanvas.UseVisualStyleBackColor = True
        '
        'chkSmoothScrolling
        '
        Me.chkSmoothScrolling.AutoSize = True
        Me.chkSmoothScrolling.Checked = True
        Me.chkSmoothScrolling.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkSmoothScrolling.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkSmoothScrolling.Location = New System.Drawing.Point(236, 41)
        Me.chkSmoothScrolling.Name = "chkSmoothScrolling"
        Me.chkSmoothScrolling.Size = New System.Drawing.Size(111, 18)
        Me.chkSmoothScrolling.TabIndex = 15
        Me.chkSmoothScrolling.Text = "Smooth Scrolling"
        Me.chkSmoothScrolling.UseVisualStyleBackColor = True
        '
        'chkWebGL
        '
        Me.chkWebGL.AutoSize = True
        Me.chkWebGL.Checked = True
        Me.chkWebGL.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkWebGL.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkWebGL.Location = New System.Drawing.Point(236, 13)
        Me.chkWebGL.Name = "chkWebGL"
        Me.chkWebGL.Size = New System.Drawing.Size(69, 18)
        Me.chkWebGL.TabIndex = 14
        Me.chkWebGL.Text = "WebGL"
        Me.chkWebGL.UseVisualStyleBackColor = True
        '
        'chkGeolocation
        '
        Me.chkGeolocation.AutoSize = True
        Me.chkGeolocation.Checked = True
        Me.chkGeolocation.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkGeolocation.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkGeolocation.Location = New System.Drawing.Point(13, 125)
        Me.chkGeolocation.Name = "chkGeolocation"
        Me.chkGeolocation.Size = New System.Drawing.Size(89, 18)
        Me.chkGeolocation.TabIndex = 13
        Me.chkGeolocation.Text = "Geolocation"
        Me.chkGeolocation.UseVisualStyleBackColor = True
        '
        'chkAppCache
        '
        Me.chkAppCache.AutoSize = True
        Me.chkAppCache.Checked = True
        Me.chkAppCache.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkAppCache.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkAppCache.Location = New System.Drawing.Point(13, 97)
        Me.chkAppCache.Name = "chkAppCache"
        Me.chkAppCache.Size = New System.Drawing.Size(124, 18)
        Me.chkAppCache.TabIndex = 12
        Me.chkAppCache.Text = "HTML5 App Cache"
        Me.chkAppCache.UseVisualStyleBackColor = True
        '
        'chkPlugins
        '
        Me.chkPlugins.AutoSize = True
        Me.chkPlugins.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkPlugins.Location = New System.Drawing.Point(13, 69)
        Me.chkPlugins.Name = "chkPlugins"
        Me.chkPlugins.Size = New System.Drawing.Size(176, 18)
        Me.chkPlugins.TabIndex = 11
        Me.chkPlugins.Text = "Plugins (Flash, SilverLight etc.)"
        Me.chkPlugins.UseVisualStyleBackColor = True
        '
        'chkJavaScript
        '
        Me.chkJavaScript.AutoSize = True
        Me.chkJavaScript.Checked = True
        Me.chkJavaScript.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkJavaScript.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkJavaScript.Location = New System.Drawing.Point(13, 41)
        Me.chkJavaScript.Name = "chkJavaScript"
        Me.chkJavaScript.Size = New System.Drawing.Size(82, 18)
        Me.chkJavaScript.TabIndex = 10
        Me.chkJavaScript.Text = "JavaScript"
        Me.chkJavaScript.UseVisualStyleBackColor = True
        '
        'chkLocalStorage
        '
        Me.chkLocalStorage.AutoSize = True
        Me.chkLocalStorage.Checked = True
        Me.chkLocalStorage.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkLocalStorage.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkLocalStorage.Location = New System.Drawing.Point(13, 13)
        Me.chkLocalStorage.Name = "chkLocalStorage"
        Me.chkLocalStorage.Size = New System.Drawing.Size(159, 18)
        Me.chkLocalStorage.TabIndex = 9
        Me.chkLocalStorage.Text = "HTML5 Storage/Database"
        Me.chkLocalStorage.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnCancel.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.btnCancel.Location = New System.Drawing.Point(354, 257)
        Me.btnCancel.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(98, 33)
        Me.btnCancel.TabIndex = 26
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnOK.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.btnOK.Location = New System.Drawing.Point(250, 257)
        Me.btnOK.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(98, 33)
        Me.btnOK.TabIndex = 25
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'cboDevices
        '
        Me.cboDevices.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboDevices.Font = New System.Drawing.Font("Arial", 10.0!)
        Me.cboDevices.FormattingEnabled = True
        Me.cboDevices.Location = New System.Drawing.Point(13, 29)
        Me.cboDevices.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.cboDevices.Name = "cboDevices"
        Me.cboDevices.Size = New System.Drawing.Size(687, 24)
        Me.cboDevices.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(228, Byte), Integer), CType(CType(77, Byte), Integer), CType(CType(38, Byte), Integer))
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(63, 16)
        Me.Label1.TabIndex = 25
        Me.Label1.Text = "Simulate:"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(228, Byte), Integer), CType(CType(77, Byte), Integer), CType(CType(38, Byte), Integer))
        Me.Label4.Location = New System.Drawing.Point(9, 68)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(240, 16)
        Me.Label4.TabIndex = 26
        Me.Label4.Text = "Browser Runtime Environment Settings:"
        '
        'frmRuntimeSettings
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(712, 304)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.cboDevices)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.Panel3)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmRuntimeSettings"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Settings"
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents chkWebAudio As System.Windows.Forms.CheckBox
    Friend WithEvents chkAccelCanvas As System.Windows.Forms.CheckBox
    Friend WithEvents chkSmoothScrolling As System.Windows.Forms.CheckBox
    Friend WithEvents chkWebGL As System.Windows.Forms.CheckBox
    Friend WithEvents chkGeolocation As System.Windows.Forms.CheckBox
    Friend WithEvents chkAppCache As System.Windows.Forms.CheckBox
    Friend WithEvents chkPlugins As System.Windows.Forms.CheckBox
    Friend WithEvents chkJavaScript As System.Windows.Forms.CheckBox
    Friend WithEvents chkLocalStorage As System.Windows.Forms.CheckBox
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents chkGPU As System.Windows.Forms.CheckBox
    Friend WithEvents chkCompactScrollbar As System.Windows.Forms.CheckBox
    Friend WithEvents chkClearCache As System.Windows.Forms.CheckBox
    Friend WithEvents cboDevices As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents chkAutoOpenDevTools As System.Windows.Forms.CheckBox
    Friend WithEvents chkOpenMostRecent As System.Windows.Forms.CheckBox
    Friend WithEvents chkTouchEvents As System.Windows.Forms.CheckBox
End Class
