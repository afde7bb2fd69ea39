' Option Compare Text makes the string comparisons in this file case-insensitive. The form edits
' one project's runtime settings, which are stored as "1"/"0" string preferences keyed by the
' project GUID. Load reads each preference into a checkbox and fills the device list while
' _loading is true. After that, user edits raise the public dirty or deviceDirty flags for the
' caller to read once the dialog closes. OK writes every checkbox and the selected device id back,
' then closes with DialogResult.OK.
Option Compare Text

Public Class frmRuntimeSettings
    ''' <summary>
    ''' Must be set before the form is shown, because Load looks up the project by this value.
    ''' </summary>
    Property projectGUID As String = "" 'Project Identifier String Representation
    Dim _thisProject As HTMLAssistProject = Nothing
    ''' <summary>
    ''' Stays true until the end of Load, so the CheckedChanged and SelectedIndexChanged events
    ''' raised while the controls are being filled do not count as user edits.
    ''' </summary>
    Dim _loading As Boolean = True
    Public dirty As Boolean = False
    Public deviceDirty As Boolean = False


    Private Sub frmRuntimeSettings_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        _thisProject = ModGlobals.dataAccess.loadProjectByProjectGUID(projectGUID)

        ' Runs while _loading is still true, so setting the combo's selection here does not set
        ' deviceDirty.
        loadAllDevices()

        ' This one GUID gets a fixed title instead of the project name.
        If projectGUID.ToLower = "3F32DD01-4B6F-45BA-B8CD-34D56FE9EB5A".ToLower Then
            Me.Text = "Ad-Hoc Instance - Settings"
        Else
            Me.Text = _thisProject.name & " - Settings"
        End If
        ' The third argument is the default used when the preference is absent. A box is checked
        ' only when the stored value equals "1", so clearCacheOnStartup, autoOpenDevTools and
        ' touchEvents default to unchecked and the rest to checked.
        chkLocalStorage.Checked = (ModGlobals.dataAccess.getProjectPref(_thisProject.guid, "localStorage", "1") = "1")
        chkJavaScript.Checked = (ModGlobals.dataAccess.getProjectPref(_thisProject.guid, "javaScript", "1") = "1")
        chkPlugins.Checked = (ModGlobals.dataAccess.getProjectPref(_thisProject.guid, "plugins", "1") = "1")
        chkAppCache.Checked = (ModGlobals.dataAccess.getProjectPref(_thisProject.guid, "appCache", "1") = "1")
        chkWebGL.Checked = (ModGlobals.dataAccess.getProjectPref(_thisProject.guid, "webGL", "1") = "1")
        chkAccelCanvas.Checked = (ModGlobals.dataAccess.getProjectPref(_thisProject.guid, "accelCanvas", "1") = "1")
        chkSmoothScrolling.Checked = (ModGlobals.dataAccess.getProjectPref(_thisProject.guid, "smoothScrolling", "1") = "1")
        chkWebAudio.Checked = (ModGlobals.dataAccess.getProjectPref(_thisProject.guid, "webAudio", "1") = "1")
        chkGPU.Checked = (ModGlobals.dataAccess.getProjectPref(_thisProject.guid, "gpu", "1") = "1")
        chkGeolocation.Checked = (ModGlobals.dataAccess.getProjectPref(_thisProject.guid, "geo", "1") = "1")
        chkCompactScrollbar.Checked = (ModGlobals.dataAccess.getProjectPref(_thisProject.guid, "compactScrollbar", "1") = "1")
        chkClearCache.Checked = (ModGlobals.dataAccess.getProjectPref(_thisProject.guid, "clearCacheOnStartup", "0") = "1")
        chkAutoOpenDevTools.Checked = (ModGlobals.dataAccess.getProjectPref(_thisProject.guid, "autoOpenDevTools", "0") = "1")
        chkOpenMostRecent.Checked = (ModGlobals.dataAccess.getProjectPref(_thisProject.guid, "openMostRecent", "1") = "1")
        chkTouchEvents.Checked = (ModGlobals.dataAccess.getProjectPref(_thisProject.guid, "touchEvents", "0") = "1")

        _loading = False

    End Sub

    ''' <summary>
    ''' chkClearCache, chkAutoOpenDevTools and chkOpenMostRecent are not in this list, so toggling
    ''' them never sets dirty.
    ''' </summary>
    Private Sub CheckStateChanged(sender As Object, e As EventArgs) Handles chkLocalStorage.CheckedChanged,
        chkJavaScript.CheckedChanged,
        chkPlugins.CheckedChanged,
        chkAppCache.CheckedChanged,
        chkWebGL.CheckedChanged,
        chkAccelCanvas.CheckedChanged,
        chkSmoothScrolling.CheckedChanged,
        chkWebAudio.CheckedChanged,
        chkGPU.CheckedChanged,
        chkGeolocation.CheckedChanged,
        chkCompactScrollbar.CheckedChanged,
        chkTouchEvents.CheckedChanged

        If Not _loading Then dirty = True


        ' WebGL and accelerated canvas depend on GPU. Unchecking GPU clears and disables both.
        ' Those Checked changes re-enter this handler, which finds GPU still unchecked and makes
        ' no further change. This also runs during Load, so the rule applies to the loaded values.
        If chkGPU.Checked Then
            chkWebGL.Enabled = True
            chkAccelCanvas.Enabled = True
        Else
            chkWebGL.Checked = False
            chkWebGL.Enabled = False
            chkAccelCanvas.Checked = False
            chkAccelCanvas.Enabled = False
        End If
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        ' IIf picks "1" or "0" for each box, which mirrors the format Load reads back.
        ModGlobals.dataAccess.setProjectPref(_thisProject.guid, "localStorage", IIf(chkLocalStorage.Checked, "1", "0"))
        ModGlobals.dataAccess.setProjectPref(_thisProject.guid, "javaScript", IIf(chkJavaScript.Checked, "1", "0"))
        ModGlobals.dataAccess.setProjectPref(_thisProject.guid, "plugins", IIf(chkPlugins.Checked, "1", "0"))
        ModGlobals.dataAccess.setProjectPref(_thisProject.guid, "appCache", IIf(chkAppCache.Checked, "1", "0"))
        ModGlobals.dataAccess.setProjectPref(_thisProject.guid, "webGL", IIf(chkWebGL.Checked, "1", "0"))
        ModGlobals.dataAccess.setProjectPref(_thisProject.guid, "accelCanvas", IIf(chkAccelCanvas.Checked, "1", "0"))
        ModGlobals.dataAccess.setProjectPref(_thisProject.guid, "smoothScrolling", IIf(chkSmoothScrolling.Checked, "1", "0"))
        ModGlobals.dataAccess.setProjectPref(_thisProject.guid, "webAudio", IIf(chkWebAudio.Checked, "1", "0"))
        ModGlobals.dataAccess.setProjectPref(_thisProject.guid, "gpu", IIf(chkGPU.Checked, "1", "0"))
        ModGlobals.dataAccess.setProjectPref(_thisProject.guid, "geo", IIf(chkGeolocation.Checked, "1", "0"))
        ModGlobals.dataAccess.setProjectPref(_thisProject.guid, "compactScrollbar", IIf(chkCompactScrollbar.Checked, "1", "0"))
        ModGlobals.dataAccess.setProjectPref(_thisProject.guid, "clearCacheOnStartup", IIf(chkClearCache.Checked, "1", "0"))

        ' Stores the numeric id of the selected wrapper. This relies on loadAllDevices having set
        ' a selection.
        ModGlobals.dataAccess.setProjectPref(_thisProject.guid, "activeDevice", CType(cboDevices.SelectedItem, aDevice).id)

        ModGlobals.dataAccess.setProjectPref(_thisProject.guid, "autoOpenDevTools", IIf(chkAutoOpenDevTools.Checked, "1", "0"))
        ModGlobals.dataAccess.setProjectPref(_thisProject.guid, "openMostRecent", IIf(chkOpenMostRecent.Checked, "1", "0"))
        ModGlobals.dataAccess.setProjectPref(_thisProject.guid, "touchEvents", IIf(chkTouchEvents.Checked, "1", "0"))

        ' Setting DialogResult tells the caller the settings were saved.
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()

    End Sub

    Private Sub loadAllDevices()
        ' The stored activeDevice string goes through Val and is used as the key into the device
        ' collection. For example, "3" becomes 3 and selects device key 3, and an absent
        ' preference gives "0" and key 0.
        Dim activeDevice As Device = ModGlobals.dataAccess.getAllDevices(CInt(Val(ModGlobals.dataAccess.getProjectPref(_thisProject.guid, "activeDevice", "0"))))

        Dim i As Integer = 0
        Dim selectedIndex As Integer = 0
        ' Items are added in enumeration order, and i tracks each item's combo position so
        ' selectedIndex lines up with the match. If nothing matches, index 0 is selected.
        For Each deviceEntry As KeyValuePair(Of Int32, Device) In ModGlobals.dataAccess.getAllDevices
            ' Device id 0 is listed by its description alone, while every other device gets its
            ' dimensions appended in parentheses.
            If deviceEntry.Value.id = 0 Then
                cboDevices.Items.Add(New aDevice(deviceEntry.Value.id, deviceEntry.Value.desc))
            Else
                cboDevices.Items.Add(New aDevice(deviceEntry.Value.id, deviceEntry.Value.desc & " (" & deviceEntry.Value.dimensions & ")"))
            End If

            If deviceEntry.Value.id = activeDevice.id Then
                selectedIndex = i
            End If
            i = i + 1
        Next

        cboDevices.SelectedIndex = selectedIndex
    End Sub

    ''' <summary>
    ''' Pairs a device id with its display text. The combo shows ToString, and OK reads back id.
    ''' </summary>
    Private Class aDevice
        Dim _name As String = ""
        Public id As Int32

        Public Sub New(ByVal id As Int32, ByVal name As String)
            Me.id = id
            _name = name
        End Sub

        Public Overrides Function ToString() As String
            Return _name
        End Function
    End Class

    Private Sub cboDevices_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboDevices.SelectedIndexChanged
        ' Only selection changes made after Load finishes mark the device as changed.
        If Not _loading Then deviceDirty = True
    End Sub
End Class
