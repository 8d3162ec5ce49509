''' <summary>
''' The rules of the QA check, through frmQA as the toolbar opens it: one folder, each SHP converted
''' and every feature checked.
''' </summary>
Public Class QATests
    Implements IDisposable

    ''' <summary>
    ''' Each test gets its own root and settings folder from FreshRoot, and this field is set before
    ''' _sExport, which creates the W1 road's Export folder under that root before any test writes
    ''' to it.
    ''' </summary>
    Private ReadOnly _sRoot As String = FreshRoot()
    Private ReadOnly _sExport As String = ExportFolder(_sRoot, "W1", "Main St-S01")
    Private ReadOnly _oQA As New frmQA

    ''' <summary>
    ''' Checks the road's Export folder, named as the toolbar names it; returns the report's lines.
    ''' </summary>
    Private Function RunQA(ByVal bForcePhotos As Boolean) As String()
        _oQA.Show()
        ' The folder is passed with backslashes, as the toolbar passes it, while the report is
        ' read from the same folder built with Path.Combine; bForcePhotos decides whether photo
        ' files are checked at all.
        _oQA.AnalysisNow(_sRoot & "\Extraction Data Repository\Wards\W1\Main St-S01\Export", bForcePhotos)
        Return File.ReadAllLines(Path.Combine(_sExport, "QAreport.txt"))
    End Function

    Private ReadOnly Property MarkerWritten As Boolean
        Get
            Return File.Exists(Path.Combine(_sExport, "QApassed-v2.mrk"))
        End Get
    End Property

    Public Sub Dispose() Implements IDisposable.Dispose
        _oQA.Close()
    End Sub

    <Fact>
    Public Sub EachFailingCheckIsReportedAndNoMarkerIsWritten()
        ' Five random FOIDs. a(0) and a(1) are each used twice, so that one FOID repeats and one
        ' row can carry a FOID with no road.
        Dim a As String() = Enumerable.Range(0, 5).Select(Function(i) Guid.NewGuid.ToString).ToArray
        File.WriteAllText(Path.Combine(_sExport, "a.jpg"), "photo")
        ' Only the first row has its photo on disk and no fault of its own. Each later row is
        ' built to break one rule: a repeated FOID, another road, nothing before the slash,
        ' nothing after the FOID, an empty PHOTO, a photo name used again, or a photo that is not
        ' in the folder.
        WriteShapefile(_sExport, "Signs",
                       {"KMATIC", a(0) & "/W1\Main St-S01", "PHOTO", "a.jpg"},
                       {"KMATIC", a(0) & "/W1\Main St-S01", "PHOTO", "b.jpg"},
                       {"KMATIC", a(1) & "/W1\High Rd-S02", "PHOTO", "c.jpg"},
                       {"KMATIC", "/W1\Main St-S01", "PHOTO", "d.jpg"},
                       {"KMATIC", a(1), "PHOTO", "e.jpg"},
                       {"KMATIC", a(2) & "/W1\Main St-S01", "PHOTO", ""},
                       {"KMATIC", a(3) & "/W1\Main St-S01", "PHOTO", "a.jpg"},
                       {"KMATIC", a(4) & "/W1\Main St-S01", "PHOTO", "f.jpg"})
        ' The upper-case extension still counts as a shapefile to check, and its conversion fails,
        ' which gives the "UNABLE TO ANALYSIS" line.
        File.WriteAllText(Path.Combine(_sExport, "Broken.SHP"), "not a shapefile")

        Dim asReport As String() = RunQA(True)

        Assert.Contains("  FOID DUPLICATED: " & a(0), asReport)
        Assert.Contains("  INCORRECT ROAD : W1\High Rd-S02", asReport)
        Assert.Contains("  NO FOID COMPONENT: /W1\Main St-S01", asReport)
        Assert.Contains("  NO ROAD COMPONENT: " & a(1), asReport)
        Assert.Contains("  No Photo: " & a(2), asReport)
        Assert.Contains("  PHOTO DUPLICATED: a.jpg", asReport)
        Assert.Contains("  PHOTO MISSING: f.jpg", asReport)
        ' Eight rows, of which the seven built to break a rule are counted as errors.
        Assert.Contains("  Count: 8 WITH 7 Errors", asReport)
        Assert.Contains("  UNABLE TO ANALYSIS: NO QA PERFORMED", asReport)
        ' Any error keeps the pass marker from being written.
        Assert.False(MarkerWritten)
        Assert.EndsWith("Analysis Complete: 1006 ERRORS" & Environment.NewLine, _oQA.txtProgress.Text)
    End Sub

    <Fact>
    Public Sub PhotosAreCheckedOnlyWhenForcedAndIgnoringMissingOnesMakesThemWarnings()
        Dim sFoid As String = Guid.NewGuid.ToString
        WriteShapefile(_sExport, "Signs", {"KMATIC", sFoid & "/W1\Main St-S01", "PHOTO", "gone.jpg"})

        ' Without forcing, the missing gone.jpg is never looked for, so the only row passes and
        ' the marker is written.
        Assert.Contains("  Count: 1 ALL OK", RunQA(False))
        Assert.True(MarkerWritten)
        ' The marker is removed, so the forced run below shows by itself whether it writes one
        ' again.
        File.Delete(Path.Combine(_sExport, "QApassed-v2.mrk"))

        Assert.Contains("  PHOTO MISSING: gone.jpg", RunQA(True))
        Assert.False(MarkerWritten)

        ' No new RunQA follows. The report read next is expected to have been rewritten just by
        ' ticking the box, with the missing photo turned into a warning.
        _oQA.chkIgnoreMissing.Checked = True
        Dim asReport As String() = File.ReadAllLines(Path.Combine(_sExport, "QAreport.txt"))
        Assert.Contains("  WARNING ONLY - PHOTO MISSING: gone.jpg", asReport)
        Assert.Contains("  Count: 1 ALL OK", asReport)
        Assert.True(MarkerWritten)
    End Sub

    <Fact>
    Public Sub OldStyleSiteFieldsStandForKmatic()
        Dim sFoid As String = Guid.NewGuid.ToString
        WriteShapefile(_sExport, "Signs",
                       {"_FOID", sFoid, "site_name", "Main St", "site_code", "S01"},
                       {"_FOID", "too short", "site_name", "Main St", "site_code", "S01"},
                       {"_FOID", sFoid, "site_name", "Oak", "site_code", "S3"})

        Dim asReport As String() = RunQA(False)

        ' A FOID under 16 or a road under 8 characters counts as missing.
        Assert.Contains("  NO FOID COMPONENT: /Ward\Main St-S01", asReport)
        ' "Oak" and "S3" give the road "Oak-S3", six characters, under the eight required. So the
        ' road part is dropped and the line ends at the backslash.
        Assert.Contains("  NO ROAD COMPONENT: " & sFoid & "/Ward\", asReport)
        Assert.Contains("  Count: 3 WITH 2 Errors", asReport)
    End Sub

End Class
