<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmGlobalPrefs
    Inherits System.Windows.Forms.Form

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

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtCodeEditor = New System.Windows.Forms.TextBox()
        Me.btnBrowse = New System.Windows.Forms.Button()
        Me.chkUseSkins = New System.Windows.Forms.CheckBox()
        Me.chkScreenShotOpen = New System.Windows.Forms.CheckBox()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 15)
        Me.Label1.Name = "Label1"
        Me.Label1.Text = "Code editor:"
        '
        'txtCodeEditor
        '
        Me.txtCodeEditor.Location = New System.Drawing.Point(90, 12)
        Me.txtCodeEditor.Name = "txtCodeEditor"
        Me.txtCodeEditor.Size = New System.Drawing.Size(250, 20)
        Me.txtCodeEditor.TabIndex = 0
        '
        'btnBrowse
        '
        Me.btnBrowse.Location = New System.Drawing.Point(346, 10)
        Me.btnBrowse.Name = "btnBrowse"
        Me.btnBrowse.Size = New System.Drawing.Size(30, 23)
        Me.btnBrowse.TabIndex = 1
        Me.btnBrowse.Text = "..."
        '
        'chkUseSkins
        '
        Me.chkUseSkins.AutoSize = True
        Me.chkUseSkins.Location = New System.Drawing.Point(15, 45)
        Me.chkUseSkins.Name = "chkUseSkins"
        Me.chkUseSkins.TabIndex = 2
        Me.chkUseSkins.Text = "Show device skins"
        '
        'chkScreenShotOpen
        '
        Me.chkScreenShotOpen.AutoSize = True
        Me.chkScreenShotOpen.Location = New System.Drawing.Point(15, 70)
        Me.chkScreenShotOpen.Name = "chkScreenShotOpen"
        Me.chkScreenShotOpen.TabIndex = 3
        Me.chkScreenShotOpen.Text = "Open screen shots after saving them"
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(220, 105)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 25)
        Me.btnOK.TabIndex = 4
        Me.btnOK.Text = "OK"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(301, 105)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 25)
        Me.btnCancel.TabIndex = 5
        Me.btnCancel.Text = "Cancel"
        '
        'frmGlobalPrefs
        '
        Me.AcceptButton = Me.btnOK
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(390, 142)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txtCodeEditor)
        Me.Controls.Add(Me.btnBrowse)
        Me.Controls.Add(Me.chkUseSkins)
        Me.Controls.Add(Me.chkScreenShotOpen)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmGlobalPrefs"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "HTML5.Assist Global preferences"
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtCodeEditor As System.Windows.Forms.TextBox
    Friend WithEvents btnBrowse As System.Windows.Forms.Button
    Friend WithEvents chkUseSkins As System.Windows.Forms.CheckBox
    Friend WithEvents chkScreenShotOpen As System.Windows.Forms.CheckBox
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
End Class
