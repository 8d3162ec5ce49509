''' <summary>
''' The toolbar's client-mode jobs, through frmMainSnap as the program shows it.
''' </summary>
Public Class ToolbarTests
    Implements IDisposable

    ''' <summary>
    ''' Each test instance gets its own root from FreshRoot, so photos, shapefiles and reports
    ''' written by one test are not seen by another.
    ''' </summary>
    Private ReadOnly _sRoot As String = FreshRoot()
    ''' <summary>
    ''' The W1\Main St-S01 export folder: the capture tests expect the FOID jpgs here, and the QA
    ''' test writes its shapefile here and reads the report and marker from it.
    ''' </summary>
    Private ReadOnly _sExport As String = ExportFolder(_sRoot, "W1", "Main St-S01")
    ''' <summary>
    ''' Kept in a field so Dispose can close the toolbar after each test.
    ''' </summary>
    Private _oToolbar As frmMainSnap

    ''' <summary>
    ''' The settings are written before the form is built; the active road is given as ward\road,
    ''' the same text that follows the FOID on the clipboard.
    ''' </summary>
    Private Function OpenToolbar() As frmMainSnap
        SetConfigSetting("MXACTIVEPHOTOFOLDER", _sRoot)
        SetConfigSetting("MXACTIVEROAD", "W1\Main St-S01")
        _oToolbar = New frmMainSnap
        _oToolbar.Show()
        Return _oToolbar
    End Function

    ''' <summary>
    ''' Only the toolbar is closed here; other forms a test opens, such as frmQA, are closed by that
    ''' test.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        If _oToolbar IsNot Nothing Then _oToolbar.Close()
    End Sub

    ''' <summary>
    ''' Runs the external xdotool and waits for it to exit, so each synthetic key event has been
    ''' sent before the next step; the Ctrl+Shift hotkey tests need this because PerformClick cannot
    ''' press keys.
    ''' </summary>
    Private Sub Xdotool(ByVal sArguments As String)
        Process.Start("xdotool", sArguments).WaitForExit()
    End Sub

    ''' <summary>
    ''' Answers the next frmSelect with Enter, as a user placing the crop box would.
    ''' </summary>
    Private Sub PressEnterInCropView()
        ' Queued before the capture click or hotkey, so the answer is already in place when
        ' frmSelect opens.
        AnswerNextDialog(Sub(oForm) Raise(oForm, "OnKeyPress", New KeyPressEventArgs(ChrW(13))))
    End Sub

    <Fact>
    Public Sub GenerateNewFoidByButtonAndCtrlShiftF()
        Dim oToolbar As frmMainSnap = OpenToolbar()

        ' A click puts a GUID on the button and copies FOID/ward\road, for example "<guid>/W1\Main
        ' St-S01"; within 6 seconds the caption comes back and the clipboard is emptied.
        oToolbar.btnNewFoid.PerformClick()
        Dim sFoid As String = oToolbar.btnNewFoid.Text
        Assert.True(Guid.TryParse(sFoid, Nothing))
        Assert.Equal(sFoid & "/W1\Main St-S01", Clipboard.GetText())
        Assert.True(WaitFor(Function() oToolbar.btnNewFoid.Text = "Generate New FOID", 6))
        Assert.Equal("", Clipboard.GetText())

        ' The keys stay held until the caption changes (up to 3 s), then are released in reverse
        ' order; the new FOID must differ from the first.
        Xdotool("keydown ctrl keydown shift keydown f")
        WaitFor(Function() oToolbar.btnNewFoid.Text <> "Generate New FOID", 3)
        Xdotool("keyup f keyup shift keyup ctrl")
        Assert.NotEqual(sFoid, oToolbar.btnNewFoid.Text)
        Assert.Equal(oToolbar.btnNewFoid.Text & "/W1\Main St-S01", Clipboard.GetText())
    End Sub

    <Fact>
    Public Sub ForcedPhotosWarnOnlyWhenTheLastFoidGotNoPhoto()
        SetConfigSetting("CHKFORCESNAPCAPTURE", "1")
        Dim oToolbar As frmMainSnap = OpenToolbar()
        Dim lMessages As New List(Of String)

        ' The first FOID has no earlier FOID to warn about, so this Cancel is not used there; it
        ' answers the second click's warning, which keeps sFirst.
        AnswerNextMessage(DialogResult.Cancel, lMessages)
        oToolbar.btnNewFoid.PerformClick()
        Dim sFirst As String = oToolbar.btnNewFoid.Text
        Assert.Empty(lMessages)

        oToolbar.btnNewFoid.PerformClick()
        Assert.Equal({"WARNING ! - No Photo for this FOID." & Environment.NewLine & "Do you want to generate a new FOID anyway?"}, lMessages)
        Assert.Equal(sFirst, oToolbar.btnNewFoid.Text)

        ' Answering OK lets the replacement FOID through and records the second warning.
        AnswerNextMessage(DialogResult.OK, lMessages)
        oToolbar.btnNewFoid.PerformClick()
        Assert.Equal(2, lMessages.Count)
        Assert.NotEqual(sFirst, oToolbar.btnNewFoid.Text)

        ' A saved photo ends the warning for that FOID.
        PressEnterInCropView()
        ' Enter in the crop view saves a photo for the current FOID, so the next click shows no
        ' warning and the queued OK stays unused, leaving the count at 2.
        oToolbar.btnCapture.PerformClick()
        AnswerNextMessage(DialogResult.OK, lMessages)
        oToolbar.btnNewFoid.PerformClick()
        Assert.Equal(2, lMessages.Count)
    End Sub

    <Fact>
    Public Sub ScreenCaptureByCtrlShiftSSavesTheCropAsTheFoidsJpeg()
        ' MXCAPRES sets the saved size; the jpg is checked to be exactly 640x480.
        SetConfigSetting("MXCAPRES", "640x480")
        Dim oToolbar As frmMainSnap = OpenToolbar()
        oToolbar.btnNewFoid.PerformClick()
        Dim sFoid As String = oToolbar.btnNewFoid.Text
        Dim sJPG As String = Path.Combine(_sExport, sFoid & ".jpg")

        PressEnterInCropView()
        Xdotool("keydown ctrl keydown shift keydown s")
        ' Waiting for Visible as well means the toolbar is showing again before the asserts run.
        WaitFor(Function() File.Exists(sJPG) AndAlso oToolbar.Visible, 10)
        Xdotool("keyup s keyup shift keyup ctrl")

        Assert.True(File.Exists(sJPG))
        ' The bytes are read into memory first, so the image does not keep the jpg file open.
        Using oPhoto As Image = Image.FromStream(New MemoryStream(File.ReadAllBytes(sJPG)))
            Assert.Equal(New Size(640, 480), oPhoto.Size)
        End Using
        ' After a save the clipboard holds only the file name, and the button returns to its
        ' caption.
        Assert.Equal(sFoid & ".jpg", Clipboard.GetText())
        Assert.Equal("Generate New FOID", oToolbar.btnNewFoid.Text)
    End Sub

    <Fact>
    Public Sub CaptureNeedsAFoidAndWarnsBeforeReplacingAPhoto()
        Dim oToolbar As frmMainSnap = OpenToolbar()
        Dim lMessages As New List(Of String)

        ' Without a FOID, capture shows this one message and writes no file.
        AnswerNextMessage(DialogResult.OK, lMessages)
        oToolbar.btnCapture.PerformClick()
        Assert.Equal({"A FOID must be generated before capture"}, lMessages)
        Assert.Empty(Directory.GetFiles(_sExport))

        oToolbar.btnNewFoid.PerformClick()
        Dim sJPG As String = Path.Combine(_sExport, oToolbar.btnNewFoid.Text & ".jpg")
        ' Esc in the crop view saves nothing.
        AnswerNextDialog(Sub(oForm) Raise(oForm, "OnKeyPress", New KeyPressEventArgs(ChrW(27))))
        ' The Esc answer (ChrW(27)) is queued before this click; no jpg is written.
        oToolbar.btnCapture.PerformClick()
        Assert.False(File.Exists(sJPG))

        ' A double-click saves.
        AnswerNextDialog(Sub(oForm) Raise(CType(oForm, frmSelect).pic, "OnDoubleClick", EventArgs.Empty))
        ' A double-click on frmSelect.pic saves, just as Enter does.
        oToolbar.btnCapture.PerformClick()
        Assert.True(File.Exists(sJPG))

        ' Declining the replace leaves the photo as it was.
        File.WriteAllText(sJPG, "earlier photo")
        ' The text written above would be overwritten by a replace; Cancel keeps it. lMessages(1)
        ' is read because index 0 holds the no-FOID message.
        AnswerNextMessage(DialogResult.Cancel, lMessages)
        oToolbar.btnCapture.PerformClick()
        Assert.Equal("WARNING ! - Photo for this FOID already exists." & Environment.NewLine & "Replace Image?", lMessages(1))
        Assert.Equal("earlier photo", File.ReadAllText(sJPG))
    End Sub

    <Fact>
    Public Sub PathManagementCopiesEachPath()
        Dim oToolbar As frmMainSnap = OpenToolbar()
        ' Road folders sit at root\Extraction Data Repository\Wards\ward\road, and the export
        ' folder adds \Export; the L3D and SHP folders sit directly under the root.
        Dim sRoad As String = _sRoot & "\Extraction Data Repository\Wards\W1\Main St-S01"

        oToolbar.PathToActiveRoadCentreLineToolStripMenuItem.PerformClick()
        Assert.Equal(sRoad, Clipboard.GetText())
        oToolbar.PathToL3DTemplatesToolStripMenuItem.PerformClick()
        Assert.Equal(_sRoot & "\Files - L3D", Clipboard.GetText())
        oToolbar.PathToSupplementarySHPsToolStripMenuItem.PerformClick()
        Assert.Equal(_sRoot & "\Files - SHP", Clipboard.GetText())
        oToolbar.PathToActiveRoadExportFolderToolStripMenuItem.PerformClick()
        Assert.Equal(sRoad & "\Export", Clipboard.GetText())

        ' With no root folder set, the road's folders fall back to the desktop image library.
        SetConfigSetting("MXACTIVEPHOTOFOLDER", "")
        ' Setup is opened and closed between clearing the root and the next click; a message shown
        ' during it is answered OK without being recorded.
        AnswerNextDialog(Sub(oSetup)
                             AnswerNextMessage(DialogResult.OK, New List(Of String))
                             oSetup.Close()
                         End Sub)
        oToolbar.SetupToolStripMenuItem.PerformClick()
        oToolbar.PathToActiveRoadCentreLineToolStripMenuItem.PerformClick()
        ' With no root, the road path is the desktop image library plus ward\road, without the
        ' Wards levels.
        Assert.Equal(GetMyDaldarixDesktopImageLibraryFolder() & "\W1\Main St-S01", Clipboard.GetText())
    End Sub

    <Fact>
    Public Sub SetupListsWardsAndRoadsAndSavesTheActiveRoad()
        ' Extra roads in W2 and a ward named W3.1 check that Setup lists each ward and only the
        ' chosen ward's roads.
        ExportFolder(_sRoot, "W2", "Oak Ave-S03")
        ExportFolder(_sRoot, "W2", "Elm Rd-S04")
        ' Folder names that hold a period are listed whole.
        ExportFolder(_sRoot, "W2", "St. Mary Rd-S06")
        ExportFolder(_sRoot, "W3.1", "High Rd-S07")
        SetConfigSetting("MXACTIVEWARD", "W1")
        SetConfigSetting("MXACTIVEROADNAME", "Main St-S01")
        SetConfigSetting("MXUSER", "surveyor 7")
        Dim oToolbar As frmMainSnap = OpenToolbar()
        Dim sShown As String = ""
        Dim sW2Roads As String = ""

        ' The handler first records what Setup shows on opening, then picks W2 and records its
        ' road list, chooses Oak Ave-S03, deletes its Export folder and saves.
        AnswerNextDialog(Sub(oForm)
                             Dim oSetup As frmOptions = CType(oForm, frmOptions)
                             sShown = oSetup.txtTridentUser.Text & "|" & oSetup.txtRootPhotoFolder.Text & "|" &
                                      String.Join(",", oSetup.cboWard.Items.Cast(Of String).OrderBy(Function(s) s)) & "|" &
                                      oSetup.cboWard.Text & "|" & oSetup.cboRoadName.Text
                             oSetup.cboWard.SelectedItem = "W2"
                             sW2Roads = String.Join(",", oSetup.cboRoadName.Items.Cast(Of String).OrderBy(Function(s) s))
                             oSetup.cboRoadName.SelectedItem = "Oak Ave-S03"
                             Directory.Delete(Path.Combine(_sRoot, "Extraction Data Repository", "Wards", "W2", "Oak Ave-S03", "Export"))
                             ClickLink(oSetup.lnkSave)
                         End Sub)
        oToolbar.SetupToolStripMenuItem.PerformClick()

        ' The opening values come from MXUSER, the root, MXACTIVEWARD and MXACTIVEROADNAME; the
        ' wards are sorted here, not by the form.
        Assert.Equal("surveyor 7|" & _sRoot & "|W1,W2,W3.1|W1|Main St-S01", sShown)
        Assert.Equal("Elm Rd-S04,Oak Ave-S03,St. Mary Rd-S06", sW2Roads)
        ' Saving sets both the toolbar title and MXACTIVEROAD to ward\road, and recreates the
        ' deleted Export folder.
        Assert.Equal("W2\Oak Ave-S03", oToolbar.Text)
        Assert.Equal("W2\Oak Ave-S03", GetConfigSetting("MXACTIVEROAD"))
        Assert.True(Directory.Exists(Path.Combine(_sRoot, "Extraction Data Repository", "Wards", "W2", "Oak Ave-S03", "Export")))
    End Sub

    <Fact>
    Public Sub QACheckActiveRoadPassesARoadAndWritesTheMarker()
        SetConfigSetting("CHKFORCESNAPCAPTURE", "1")
        Dim oToolbar As frmMainSnap = OpenToolbar()
        ' A FOID with a matching jpg, and a Signs record whose KMATIC holds FOID/ward\road and
        ' whose PHOTO holds the jpg name, make one complete entry.
        Dim sFoid As String = Guid.NewGuid.ToString
        File.WriteAllText(Path.Combine(_sExport, sFoid & ".jpg"), "photo")
        WriteShapefile(_sExport, "Signs", {"KMATIC", sFoid & "/W1\Main St-S01", "PHOTO", sFoid & ".jpg"})

        oToolbar.QACheckActiveRoadToolStripMenuItem.PerformClick()

        ' ValidFileCount=4 counts the three Signs files plus the jpg, and these are listed after
        ' the dashes in that order.
        Assert.Contains("  Count: 1 ALL OK", File.ReadAllLines(Path.Combine(_sExport, "QAreport.txt")))
        Dim asMarker As String() = File.ReadAllLines(Path.Combine(_sExport, "QApassed-v2.mrk"))
        Assert.EndsWith(", ValidFileCount=4", asMarker(0))
        Assert.Equal({"-------", "Signs.shp", "Signs.shx", "Signs.dbf", sFoid & ".jpg"}, asMarker.Skip(1))
        ' The QA check opens a frmQA that Dispose does not close, so the test closes it itself.
        Dim oQA As frmQA = Application.OpenForms.OfType(Of frmQA).Single
        Assert.EndsWith("Analysis Complete: ALL OK" & Environment.NewLine, oQA.txtProgress.Text)
        oQA.Close()
    End Sub

End Class
