''' <summary>
''' Server mode's jobs, through frmSnapServer as the toolbar opens it, on roads checked by frmQA.
''' </summary>
Public Class ServerTests
    Implements IDisposable

    Private ReadOnly _sRoot As String = FreshRoot()
    Private ReadOnly _sLibrary As String = Path.Combine(_sRoot, "..", "library")
    ''' <summary>
    ''' Set in the constructor, since it depends on the per-test account name.
    ''' </summary>
    Private ReadOnly _sQueue As String
    Private _oServer As frmSnapServer

    Public Sub New()
        Dim sAccount As String = "test-" & Guid.NewGuid.ToString("N")
        ' The queue lies under the real Documents data folder, which FreshRoot does not redirect.
        ' A fresh account name keeps each test's queue apart, and Dispose deletes it.
        _sQueue = Path.Combine(GetMyDaldarixDesktopDataFolder(), "TransferQueue", sAccount)
        Dim sTowns As String = Path.Combine(_sRoot, "..", "towns.jfl")
        ' A plain JSON line with spaces after the colons, which the settings parser reads as well
        ' as JFL. Its SITE_CODE S01 supplies the locality and town that the queued line for Main
        ' St-S01 is expected to carry.
        File.WriteAllText(sTowns, "{""SITE_CODE"": ""S01"", ""LOCALITY"": ""Central"", ""TOWN"": ""Springfield""}" & Environment.NewLine)
        SetConfigSetting("MXACTIVEPHOTOFOLDER", _sRoot)
        SetConfigSetting("TXTPORTALACCOUNT", sAccount)
        SetConfigSetting("TXTFINALIMAGELIB", _sLibrary)
        SetConfigSetting("TXTTOWNLOOKUP", sTowns)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Stays Nothing in any test that never opens the server.
        If _oServer IsNot Nothing Then _oServer.Close()
        If Directory.Exists(_sQueue) Then Directory.Delete(_sQueue, True)
    End Sub

    ''' <summary>
    ''' A road with one sign and its photo, passed by the QA check; returns its Export folder.
    ''' </summary>
    Private Function CheckedRoad(ByVal sWard As String, ByVal sRoad As String, ByRef sFoid As String) As String
        Dim sExport As String = ExportFolder(_sRoot, sWard, sRoad)
        sFoid = Guid.NewGuid.ToString
        ' The content holds the FOID, so each photo's size and bytes are unique. "photo " plus a
        ' 36-character GUID makes 42 bytes, which the library test relies on.
        File.WriteAllText(Path.Combine(sExport, sFoid & ".jpg"), "photo " & sFoid)
        Dim sKM As String = sFoid & "/" & sWard & "\" & sRoad
        ' SECT_LOC_1 and SECT_LOC_2 are expected to come out joined as locdesc "Near Bridge".
        ' HEADING is expected to get no text column in the table script.
        WriteShapefile(sExport, "Signs", {"KMATIC", sKM, "DALDARIX", sKM, "SECT_LOC_1", "Near", "SECT_LOC_2", "Bridge",
                                          "SURVEYDATE", "2026-12-01", "HEADING", "90", "PHOTO", sFoid & ".jpg"})
        Using oQA As New frmQA
            oQA.Show()
            ' Photos are not forced here, so the marker is written and the road becomes ready for
            ' the server.
            oQA.AnalysisNow(_sRoot & "\Extraction Data Repository\Wards\" & sWard & "\" & sRoad & "\Export", False)
        End Using
        Return sExport
    End Function

    Private Function OpenServer(ByVal bAbortAutorun As Boolean) As frmSnapServer
        _oServer = New frmSnapServer
        _oServer.Show()
        ' Aborting at once stops the autorun timer, so the test drives the server by hand.
        If bAbortAutorun Then ClickLink(_oServer.lnkAbortAuto)
        Return _oServer
    End Function

    Private Function RunWard(ByVal sWard As String) As List(Of String)
        _oServer.lstWards.SelectedItem = sWard
        ' Cleared first, so the returned lines are only this run's.
        _oServer.lstProcessing.Items.Clear()
        ClickLink(_oServer.lnkRunSingleWard)
        Return _oServer.lstProcessing.Items.Cast(Of String).ToList
    End Function

    <Fact>
    Public Sub AutorunCountsDownRunsAllWardsAndClosesUnlessAborted()
        CheckedRoad("W1", "Main St-S01", Nothing)

        Dim oAborted As frmSnapServer = OpenServer(True)
        Assert.False(oAborted.TimerAutorun.Enabled)
        oAborted.Close()

        Dim oServer As frmSnapServer = OpenServer(False)
        Assert.Equal({"W1"}, oServer.lstWards.Items.Cast(Of String))
        ' The countdown must reach 8 within three seconds.
        Assert.True(WaitFor(Function() oServer.lnkAbortAuto.Text = "Abort Autorun in 8", 3))
        ' After the countdown the server runs all wards and closes itself, so the form ends up
        ' disposed.
        Assert.True(WaitFor(Function() oServer.IsDisposed, 12))
        Assert.True(File.Exists(Path.Combine(_sQueue, "Main St-S01-Signs.JFL")))
    End Sub

    <Fact>
    Public Sub RunAllWardsQueuesAReadyRoadForImportThenFindsItUpToDate()
        Dim sFoid As String = Nothing
        Dim sExport As String = CheckedRoad("W1", "Main St-S01", sFoid)
        ' A ward and a road whose names hold a period are run and queued under their whole names.
        CheckedRoad("W.2", "St. Mary Rd-S06", Nothing)
        Dim oServer As frmSnapServer = OpenServer(True)
        Dim lMessages As New List(Of String)

        ' Armed before the click, because the confirmation is modal and the click does not return
        ' until the timer answers it with Yes.
        AnswerNextMessage(DialogResult.Yes, lMessages)
        ClickLink(oServer.lnkRunAll)

        Assert.Equal({"Are you sure you want to process all wards"}, lMessages)
        Dim sLine As String = File.ReadAllLines(Path.Combine(_sQueue, "Main St-S01-Signs.JFL")).Single
        ' Keys are matched without regard to case. _foid and ward come from the KMATIC value
        ' "FOID/W1\Main St-S01", site_name and site_code from "Main St-S01", and locality and town
        ' from the towns lookup for S01.
        For Each asField As String() In {({"_foid", sFoid}), ({"ward", "W1"}), ({"site_name", "Main St"}), ({"site_code", "S01"}),
                                         ({"locdesc", "Near Bridge"}), ({"locality", "Central"}), ({"town", "Springfield"})}
            Assert.Equal(asField(1), ExtractJSONfield(asField(0), sLine))
        Next
        ' One script per feature class, named in lower case, whose first line creates the table.
        Dim asScript As String() = File.ReadAllLines(Path.Combine(_sQueue, "scripts", "signs.txt"))
        Assert.Equal("CREATE TABLE Galbevio.signs", asScript(0))
        Assert.Contains("geom geometry(Point),", asScript)
        Assert.Contains("surveydate Date,", asScript)
        Assert.Contains("town character varying(99),", asScript)
        Assert.DoesNotContain("heading character varying(99),", asScript)
        Assert.True(File.Exists(Path.Combine(_sLibrary, sFoid & ".jpg")))
        ' Processing leaves a .BAK with the marker's exact text. The second run below then reports
        ' W1 as UPTODATE.
        Assert.Equal(File.ReadAllText(Path.Combine(sExport, "QApassed-v2.mrk")), File.ReadAllText(Path.Combine(sExport, "QApassed-v2.BAK")))
        Assert.Contains("  LastStatus:Processed", File.ReadAllLines(Path.Combine(_sRoot, "CurrentSituationReport.txt")))
        Assert.True(File.Exists(Path.Combine(_sQueue, "St. Mary Rd-S06-Signs.JFL")))

        Assert.Contains("   UPTODATE", RunWard("W1"))
    End Sub

    <Fact>
    Public Sub RoadsWithoutTheMarkersFilesOrMarkerAreNotProcessed()
        Dim sExport As String = CheckedRoad("W1", "Main St-S01", Nothing)
        ' With the .dbf gone, only three of the four files the marker requires remain, giving "NOT
        ' READY 3<4".
        File.Delete(Path.Combine(sExport, "Signs.dbf"))
        ' An old marker is one JSON line that shows require(count=x).
        Dim sOld As String = CheckedRoad("W1", "Oak Ave-S03", Nothing)
        ' This marker asks for nine files while the road has four.
        File.WriteAllText(Path.Combine(sOld, "QApassed-v2.mrk"), "{""note"":""require(count=9) on the map""}")
        ' A road folder with no marker at all is reported as "NO QA".
        ExportFolder(_sRoot, "W1", "No Marker-S05")
        Dim sEmpty As String = CheckedRoad("W1", "Elm Rd-S04", Nothing)
        ' An empty marker names no count and gives "NO TARGET COUNT".
        File.WriteAllText(Path.Combine(sEmpty, "QApassed-v2.mrk"), "")
        Dim oServer As frmSnapServer = OpenServer(True)

        Dim lReport As List(Of String) = RunWard("W1")

        Assert.Contains("   NOT READY 3<4", lReport)
        Assert.Contains("   NOT READY 4<9", lReport)
        Assert.Contains("   NO QA", lReport)
        Assert.Contains("   NO TARGET COUNT", lReport)
        ' No road was ready, so nothing was queued and the queue folder was never created.
        Assert.False(Directory.Exists(_sQueue))
        Assert.False(File.Exists(Path.Combine(sExport, "QApassed-v2.BAK")))
        ' The e-mail names the files of the marker that are missing.
        Dim oReason As Reflection.MethodInfo = GetType(frmSnapServer).GetMethod("AddNotReadyReason", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
        Assert.Equal("3 current files is less than 4 required files\nSigns.dbf missing\n",
                     oReason.Invoke(oServer, {Path.Combine(sExport, "QApassed-v2.mrk"), 3, 4, Path.GetDirectoryName(sExport)}))
    End Sub

    <Fact>
    Public Sub APackageIsUnpackedProcessedAndClearedAndExportOneIsRenamed()
        Dim sExport As String = CheckedRoad("W2", "Oak Ave-S03", Nothing)
        Dim sRoadFolder As String = Path.GetDirectoryName(sExport)
        Using oZip As New Ionic.Zip.ZipFile
            ' The zip holds the Export folder under the entry "Export". Deleting the folder
            ' afterwards leaves the package as the road's only copy of its data.
            oZip.AddDirectory(sExport, "Export")
            oZip.Save(Path.Combine(sRoadFolder, "package.zip"))
        End Using
        Directory.Delete(sExport, True)
        Dim sCopied As String = CheckedRoad("W2", "Elm Rd-S04", Nothing)
        Directory.Move(sCopied, sCopied & " (1)")
        OpenServer(True)

        RunWard("W2")

        Assert.True(File.Exists(Path.Combine(_sQueue, "Oak Ave-S03-Signs.JFL")))
        ' After processing, the unpacked Export keeps only the marker, its .BAK and the report.
        Assert.Equal({"QApassed-v2.BAK", "QApassed-v2.mrk", "QAreport.txt"}, Directory.GetFiles(sExport).Select(Function(s) Path.GetFileName(s)).OrderBy(Function(s) s))
        Assert.True(File.Exists(Path.Combine(sRoadFolder, "package.bak")))
        Assert.True(File.Exists(Path.Combine(_sQueue, "Elm Rd-S04-Signs.JFL")))
        Assert.True(File.Exists(Path.Combine(sCopied, "Signs.shp")))
    End Sub

    <Fact>
    Public Sub CopyPhotosToLibraryCopiesEveryRoadsPhotosButLeavesOneOfTheSameSize()
        Dim sFirst As String = Nothing
        Dim sSecond As String = Nothing
        CheckedRoad("W1", "Main St-S01", sFirst)
        Dim sExport As String = CheckedRoad("W2", "Oak Ave-S03", sSecond)
        ' An upper-case extension is still copied as a photo.
        File.WriteAllText(Path.Combine(sExport, "upper.JPG"), "photo")
        Directory.CreateDirectory(_sLibrary)
        Dim sKept As String = Path.Combine(_sLibrary, sFirst & ".jpg")
        ' Same length as the road's photo, 42 bytes, but different bytes. The library copy is
        ' expected to be left as it is.
        File.WriteAllText(sKept, New String("x"c, ("photo " & sFirst).Length))
        Dim oServer As frmSnapServer = OpenServer(True)

        ClickLink(oServer.lnkCopyPhotos)

        Assert.Equal(New String("x"c, ("photo " & sFirst).Length), File.ReadAllText(sKept))
        Assert.Equal("photo " & sSecond, File.ReadAllText(Path.Combine(_sLibrary, sSecond & ".jpg")))
        Assert.True(File.Exists(Path.Combine(_sLibrary, "upper.JPG")))
        ' Copying photos queues nothing.
        Assert.False(Directory.Exists(_sQueue))
    End Sub

End Class
