' Issues GUID identifiers called FOIDs and saves full-screen captures as JPG files named after
' them under the active road's Export folder. Load may first import a settings file named by a
' "/name" command-line argument. It then either runs server mode and closes, or loads settings and
' starts polling for hotkeys. The buttons and the Ctrl+Shift+F and Ctrl+Shift+S hotkeys run the
' same two routines. Those routines share _sNextFoid and _bSnapTaken, so a capture needs a FOID
' first, and a new FOID can warn that the previous one has no photo. Paths and IDs are handed to
' other programs through the clipboard.
Imports valviTro.pelritoUtils
Imports System.Drawing.Imaging
Imports System.IO
Imports Ionic.Zip

Public Class frmMainSnap
  Dim _sTridentUser As String = ""
  ''' <summary>
  ''' Empty until the first FOID is generated, and capture refuses to run while it is empty; it is
  ''' never cleared afterwards, so a second capture for the same FOID reaches the overwrite prompt.
  ''' </summary>
  Dim _sNextFoid As String = ""
  Dim _sActiveRoad As String = ""
  Dim _sRootFolder As String = ""
  Dim _sRootPhotoFolder As String
  Dim _sJPGRes As String
  ''' <summary>
  ''' Starts True so that the very first FOID is never met with the missing-photo warning.
  ''' </summary>
  Dim _bSnapTaken As Boolean = True
  ''' <summary>
  ''' Latch that makes a held hotkey fire once; only releasing Ctrl or Shift resets it.
  ''' </summary>
  Dim _bHotKeyDown As Boolean = False
  ''' <summary>
  ''' Window that was in front when a hotkey fired, raised again after the action's dialogs close.
  ''' </summary>
  Dim _iActiveHandle As IntPtr
  Dim _bFORCEPhotos As Boolean = False

  ''' <summary>
  ''' Reads the settings into the fields and recreates the working folders; it runs at Load outside
  ''' server mode and again after the options dialog closes.
  ''' </summary>
  Private Sub RestoreSetting()
    _sTridentUser = GetConfigSetting("MXUSER")
    _sActiveRoad = GetConfigSetting("MXACTIVEROAD")
    _sRootFolder = GetConfigSetting("MXACTIVEPHOTOFOLDER")
    ' Example: with root "D:\Job" and road "R1", photos go under "D:\Job\Extraction Data
    ' Repository\Wards\R1".
    _sRootPhotoFolder = GetConfigSetting("MXACTIVEPHOTOFOLDER") & "\Extraction Data Repository\Wards"
    _sJPGRes = GetConfigSetting("MXCAPRES")

    If _sRootFolder = "" Then
      _sRootPhotoFolder = GetMyDaldarixDesktopImageLibraryFolder()
    End If
    If _sActiveRoad = "" Then
      _sActiveRoad = "No Active Road"
    End If
    ' The default is written back so that later reads of MXCAPRES return it too.
    If _sJPGRes = "" Then
      _sJPGRes = "800x600"
      SetConfigSetting("MXCAPRES", _sJPGRes)
    End If
    Me.Text = _sActiveRoad
    ' Directory.CreateDirectory does nothing for folders that already exist; with an empty root
    ' the first call throws, so the message shows and the other two folders are not created here.
    Try
      System.IO.Directory.CreateDirectory(_sRootFolder)
      System.IO.Directory.CreateDirectory(_sRootPhotoFolder & "\" & _sActiveRoad)
      System.IO.Directory.CreateDirectory(GetTempFolder)
    Catch
      MessageBox.Show("Unable to Create Folders " & Environment.NewLine & _sRootPhotoFolder & "\" & _sActiveRoad & Environment.NewLine & GetTempFolder)
    End Try
  End Sub

  ''' <summary>
  ''' Copies the primary screen's full bounds, starting at its top-left corner, into a bitmap. A
  ''' failed save is swallowed, and the bitmap is disposed either way.
  ''' </summary>
  Private Sub TakeScreenCapture(sFile As String)
    Dim imageSize As New Size(My.Computer.Screen.Bounds.Width, My.Computer.Screen.Bounds.Height)
    Dim myImage As New Bitmap(My.Computer.Screen.Bounds.Width, My.Computer.Screen.Bounds.Height)
    Dim g As Graphics = Graphics.FromImage(myImage)

    g.CopyFromScreen(New Point(0, 0), New Point(0, 0), imageSize)
    g.Dispose()

    Try
      myImage.Save(sFile, System.Drawing.Imaging.ImageFormat.Bmp)
    Catch
    End Try
    myImage.Dispose()
  End Sub

  Private Sub StartCapture(sJPG As String)
    ' The same temp file name is overwritten by every capture.
    Dim sBMP As String = GetTempFolder() & "\ScreenSnap.bmp"
    ' The form is hidden and given a short pause before the shot so that it does not appear in the
    ' image.
    Me.Visible = False
    pauseForSecs(0.1)
    TakeScreenCapture(sBMP)
    Dim frm As New frmSelect
    ' frmSelect gets the bitmap path, the target JPG path and the resolution string, and is shown
    ' modally. This form comes back only after that dialog closes.
    frm.loadImage(sBMP, sJPG, _sJPGRes)
    frm.ShowDialog()
    pauseForSecs(0.1)
    Me.Visible = True
  End Sub

  Public Shared Sub ShowBalloon(ByRef myNotifyIcon As NotifyIcon, sTitle As String, sMsg As String)
    ' Keeps the tail, so the text fits NotifyIcon.Text's 63-character limit: a 70-character
    ' message becomes "..." plus its last 60 characters, 63 in all.
    If sMsg.Length > 63 Then sMsg = "..." & sMsg.Substring(sMsg.Length - 60)
    If sTitle.Length > 64 Then sTitle = "..." & sTitle.Substring(sTitle.Length - 60)
    myNotifyIcon.BalloonTipTitle = sTitle
    myNotifyIcon.Text = sMsg
    myNotifyIcon.BalloonTipText = sMsg
    myNotifyIcon.ShowBalloonTip(1000)
  End Sub

  ''' <summary>
  ''' Returns True only when the target JPG exists after the selection dialog. A missing FOID, a
  ''' refused overwrite (Exit Function leaves the default False), or no file all give False.
  ''' </summary>
  Private Function StartFullScreenCapRoutine() As Boolean
    Dim bApplied As Boolean = False
    If _sNextFoid = "" Then
      My.Computer.Audio.Play(My.Resources.Splat, AudioPlayMode.Background)
      MessageBox.Show("A FOID must be generated before capture", "K-Capture", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error, System.Windows.Forms.MessageBoxDefaultButton.Button1)
      Return False
    End If
    Dim sNewFoid As String = _sNextFoid
    ' Example: photo folder "W", road "R1" and FOID g give "W\R1\Export\g.jpg"; the folder is
    ' created before the existence check.
    Dim sFullFileName As String = _sRootPhotoFolder & "\" & _sActiveRoad & "\Export\" & sNewFoid & ".jpg"
    Directory.CreateDirectory(Path.GetDirectoryName(sFullFileName))
    If File.Exists(sFullFileName) Then
      My.Computer.Audio.Play(My.Resources.Splat, AudioPlayMode.Background)
      If MessageBox.Show("WARNING ! - Photo for this FOID already exists." & Environment.NewLine & "Replace Image?", "K-Capture", System.Windows.Forms.MessageBoxButtons.OKCancel, System.Windows.Forms.MessageBoxIcon.Warning, System.Windows.Forms.MessageBoxDefaultButton.Button1) <> System.Windows.Forms.DialogResult.OK Then
        Exit Function
      End If
    End If
    My.Computer.Audio.Play(My.Resources.camera_focus, AudioPlayMode.Background)
    StartCapture(sFullFileName)
    ' File existence is the only success signal from frmSelect; when an existing photo was kept in
    ' place, this check still passes.
    If Not File.Exists(sFullFileName) Then
      Return False
    End If
    Dim sOnlyName As String = Path.GetFileName(sFullFileName)
    btnNewFoid.Text = "Generate New FOID"
    ' Stopping timerClearFoid here keeps its pending clear from wiping the file name placed on
    ' the clipboard below.
    timerClearFoid.Enabled = False

    Clipboard.Clear()
    Clipboard.SetText(sOnlyName)
    ShowBalloon(Me.myNotifyIcon, _sActiveRoad, "File:" & sNewFoid)
    ' Marks the current FOID as photographed, which suppresses the missing-photo warning on the
    ' next new FOID.
    _bSnapTaken = True
    Return True

  End Function

  Private Sub btnCapture_Click(sender As Object, e As EventArgs) Handles btnCapture.Click
    StartFullScreenCapRoutine()
  End Sub

  ''' <summary>
  ''' Reads the file miniconfigs\&lt;name&gt; under the application path, removes line breaks, and
  ''' stores every JSON field under a setting of the same name. It returns False only when the file
  ''' is missing.
  ''' </summary>
  Private Function CopySpecificSettingsInPlace(sSpecificCompany As String) As Boolean
    Dim sFileNAME As String
    Dim sJSON As String
    Dim lNames As List(Of String)
    sFileNAME = getAppPath() & "\miniconfigs\" & sSpecificCompany
    If Not System.IO.File.Exists(sFileNAME) Then Return False
    sJSON = System.IO.File.ReadAllText(sFileNAME)
    sJSON = sJSON.Replace(Environment.NewLine, "")
    lNames = ExtractJSONFieldNames(sJSON)
    For Each sFieldName As String In lNames
      Dim sEachConfigData As String = ExtractJSONfield(sFieldName, sJSON)
      SetConfigSetting(sFieldName, sEachConfigData)
    Next

    Return True

  End Function

  Private Sub frmMainSnap_Load(sender As Object, e As EventArgs) Handles MyBase.Load
    Try
      ' Places the form at the bottom-left of the primary screen's working area.
      Me.Top = Screen.PrimaryScreen.WorkingArea.Height - Me.Height
      Me.Left = 0
    Catch
    End Try
    ' Example: the argument "/site1" loads miniconfigs\site1; if that file is missing, the form
    ' closes before any setting is restored.
    Dim sCommandLine As String = Command()
    If sCommandLine.StartsWith("/") Then
      If Not CopySpecificSettingsInPlace(sCommandLine.Substring(1)) Then
        Me.Close()
        Exit Sub
      End If
    End If
    If GetConfigSetting("CHKSERVERMODE") = "1" Then
      ' After the modal server form closes, the close is left to timerClose's tick rather than
      ' made inside Load.
      ActivateServerMode()
    Else
      RestoreSetting()
      timerHotKey.Enabled = True
    End If
    ' Read after either branch, so it is set in server mode as well.
    If GetConfigSetting("CHKFORCESNAPCAPTURE") = "1" Then
      _bFORCEPhotos = True
    End If
  End Sub

  Private Sub chkMonitor_CheckedChanged(sender As Object, e As EventArgs)
    Me.Text = "K-Snap"
    btnCapture.BackColor = Color.FromArgb(192, 255, 192)
  End Sub

  Private Sub ShowSetup()
    Dim frm As New frmOptions
    frm.ShowDialog()
    'restore after closing the options form
    RestoreSetting()
  End Sub

  Private Sub lnkConfig_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lnkConfig.LinkClicked
    ShowSetup()
  End Sub

  Private Sub TimerValidate_Tick(sender As Object, e As EventArgs)

  End Sub

  Private Sub lnkDiscard_LinkClicked(sender As System.Object, e As System.Windows.Forms.LinkLabelLinkClickedEventArgs)

  End Sub

  Private Sub StartFullNewFoidRoutine()
    ' The warning needs all three conditions: forced photos on, a FOID already issued, and no
    ' capture since it was issued.
    If Not _bSnapTaken And _sNextFoid <> "" And _bFORCEPhotos Then
      My.Computer.Audio.Play(My.Resources.Splat, AudioPlayMode.Background)
      If MessageBox.Show("WARNING ! - No Photo for this FOID." & Environment.NewLine & "Do you want to generate a new FOID anyway?", "K-Capture", System.Windows.Forms.MessageBoxButtons.OKCancel, System.Windows.Forms.MessageBoxIcon.Warning, System.Windows.Forms.MessageBoxDefaultButton.Button1) <> System.Windows.Forms.DialogResult.OK Then
        Exit Sub
      End If
    End If
    My.Computer.Audio.Play(My.Resources.Store, AudioPlayMode.Background)
    ' A fresh GUID every time; its default string form is 36 characters with hyphens.
    Dim foid As System.Guid = System.Guid.NewGuid
    _sNextFoid = foid.ToString
    btnNewFoid.Text = _sNextFoid
    Clipboard.Clear()
    ' The clipboard gets "<guid>/<road>"; timerClearFoid clears it and resets the button after
    ' its 5000 ms interval.
    Clipboard.SetText(_sNextFoid & "/" & _sActiveRoad)
    timerClearFoid.Enabled = True
    ' The new FOID counts as unphotographed until a capture succeeds.
    _bSnapTaken = False

  End Sub
  Private Sub btnNewFoid_Click(sender As Object, e As EventArgs) Handles btnNewFoid.Click
    StartFullNewFoidRoutine()
  End Sub

  ''' <summary>
  ''' One-shot: it disables itself, and it clears the clipboard whatever was copied since.
  ''' </summary>
  Private Sub timerClearFoid_Tick(sender As System.Object, e As System.EventArgs) Handles timerClearFoid.Tick
    Clipboard.Clear()
    btnNewFoid.Text = "Generate New FOID"
    timerClearFoid.Enabled = False
  End Sub

  Private Sub btnSetup_Click(sender As System.Object, e As System.EventArgs) Handles btnSetup.Click
    ShowSetup()
  End Sub

  Private Sub btnPathManagement_Click(sender As System.Object, e As System.EventArgs) Handles btnPathManagement.Click
    ' Opens the menu 70 pixels above the button's top-left corner.
    MyContextMenu.Show(btnPathManagement, New Point(0, -70))
  End Sub

  Private Sub PathToActiveRoadCentreLineToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles PathToActiveRoadCentreLineToolStripMenuItem.Click
    ' The balloon trims long paths to their last 60 characters.
    Dim fileLine As String = _sRootPhotoFolder & "\" & _sActiveRoad
    Clipboard.SetText(fileLine)
    ShowBalloon(Me.myNotifyIcon, "Clipboard Copy", _sRootPhotoFolder & "\" & _sActiveRoad)
  End Sub

  Private Sub PathToL3DTemplatesToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles PathToL3DTemplatesToolStripMenuItem.Click
    Dim fileLine As String = _sRootFolder & "\Files - L3D"
    Clipboard.SetText(fileLine)
    ShowBalloon(Me.myNotifyIcon, "Clipboard Copy", fileLine)
  End Sub

  Private Sub PathToSupplementarySHPsToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles PathToSupplementarySHPsToolStripMenuItem.Click
    Dim fileLine As String = _sRootFolder & "\Files - SHP"
    Clipboard.SetText(fileLine)
    ShowBalloon(Me.myNotifyIcon, "Clipboard Copy", fileLine)
  End Sub

  Private Sub SetupToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles SetupToolStripMenuItem.Click
    ShowSetup()
  End Sub


  Private Declare Function GetAsyncKeyState Lib "user32" (ByVal vkey As Integer) As Integer
  Private Declare Function GetActiveWindow Lib "user32" () As IntPtr
  Private Declare Function BringWindowToTop Lib "user32" (hWnd As IntPtr) As Boolean
  Private Declare Function AttachThreadInput Lib "user32" (ByVal idAttach As Integer, ByVal idAttachTo As Integer, ByVal fAttach As Integer) As Integer
  Private Declare Function GetForegroundWindow Lib "user32" () As IntPtr
  Private Declare Function GetFocus Lib "user32" () As IntPtr
  Private Declare Function GetWindowThreadProcessId Lib "user32" (ByVal hwnd As IntPtr, ByVal lpdwProcessId As IntPtr) As Integer
  Private Declare Function GetCurrentThreadId Lib "kernel32" () As Integer

  ''' <summary>
  ''' GetFocus only sees focus in this thread's input queue. When it returns zero, the code briefly
  ''' attaches this thread's input to the foreground window's thread, reads that thread's focus,
  ''' then detaches. CInt(True) is -1, which is nonzero and counts as attach.
  ''' </summary>
  Private Function myGetActiveControl() As Long
    Dim iWindow As Long
    Dim iControl As Long


    ' direct route (simple but works!)
    iControl = GetFocus()
    If iControl = 0 Then GoTo indirect

    myGetActiveControl = iControl
    Exit Function
    ' indirect route
indirect:
    iWindow = GetForegroundWindow()

    AttachThreadInput(GetWindowThreadProcessId(iWindow, 0), GetCurrentThreadId(), CInt(True))
    iControl = GetFocus()

    AttachThreadInput(GetWindowThreadProcessId(iWindow, 0), GetCurrentThreadId(), CInt(False))

    myGetActiveControl = iControl
  End Function

  ''' <summary>
  ''' Polls the key states on each tick instead of registering a system hotkey.
  ''' </summary>
  Private Sub timerHotKey_Tick(sender As System.Object, e As System.EventArgs) Handles timerHotKey.Tick
    ' Only bit &H8000 means down now; the low bit (pressed since the previous call) is ignored.
    Dim bCtrl As Boolean = ((GetAsyncKeyState(Keys.ControlKey) And &H8000) <> 0)
    Dim bShift As Boolean = ((GetAsyncKeyState(Keys.ShiftKey) And &H8000) <> 0)
    Dim bF As Boolean
    Dim bS As Boolean
    If bCtrl And bShift Then
      ' Stopped while a hotkey's dialogs are open, so that a new press cannot run them again inside.
      timerHotKey.Enabled = False
      bF = ((GetAsyncKeyState(Keys.F) And &H8000) <> 0)
      bS = ((GetAsyncKeyState(Keys.S) And &H8000) <> 0)
      ' F and S share one latch, so holding Ctrl+Shift after F and then pressing S does nothing
      ' until Ctrl or Shift is released.
      If bF And Not _bHotKeyDown Then
        _bHotKeyDown = True
        _iActiveHandle = GetForegroundWindow
        StartFullNewFoidRoutine()
        ' The window that was in front before the FOID dialogs is raised again after the new FOID.
        BringWindowToTop(_iActiveHandle)
      End If
      If bS And Not _bHotKeyDown Then
        _bHotKeyDown = True
        _iActiveHandle = GetForegroundWindow
        ' The previous window is raised again only after a successful capture.
        If StartFullScreenCapRoutine() Then
          BringWindowToTop(_iActiveHandle)
        End If
      End If
      timerHotKey.Enabled = True
    Else
      ' Releasing Ctrl or Shift is the only thing that clears the latch.
      _bHotKeyDown = False
    End If
  End Sub

  Private Sub PathToActiveRoadExportFolderToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles PathToActiveRoadExportFolderToolStripMenuItem.Click
    Dim fileLine As String = _sRootPhotoFolder & "\" & _sActiveRoad & "\Export"
    Clipboard.SetText(fileLine)
    ShowBalloon(Me.myNotifyIcon, "Clipboard Copy", _sRootPhotoFolder & "\" & _sActiveRoad & "\Export")

  End Sub

  Private Sub QACheckActiveRoadToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles QACheckActiveRoadToolStripMenuItem.Click
    Dim frm As New frmQA
    frm.Show()
    ' The QA form is shown first, then given the Export folder and the forced-photo flag.
    frm.AnalysisNow(_sRootPhotoFolder & "\" & _sActiveRoad & "\Export", _bFORCEPhotos)
  End Sub

  Private Sub ActivateServerMode()
    Dim frm As New frmSnapServer
    frm.ShowDialog()
    timerClose.Enabled = True

  End Sub

  Private Sub timerClose_Tick(sender As System.Object, e As System.EventArgs) Handles timerClose.Tick
    ' One-shot: it disables itself before closing so that the tick cannot repeat.
    timerClose.Enabled = False
    Me.Close()
  End Sub

  Private Sub Label1_Click(sender As System.Object, e As System.EventArgs) Handles Label1.Click

  End Sub
End Class
