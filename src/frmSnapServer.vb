Imports System.IO
Imports Ionic.Zip
Imports kVectorLib
Imports System.Net.Mail
Imports System.Net

''' <summary>
''' Form that, once started, loads the ward folders and a town lookup table. After a countdown it
''' walks the road folders of every ward and converts QA-passed shapefile exports into JFL files in
''' a transfer queue. It also copies the photos to an image library, emails a status for each road
''' and then closes.
''' </summary>
Public Class frmSnapServer
    ''' <summary>
    ''' Raw lines of the town lookup file, each holding SITE_CODE, LOCALITY and TOWN fields. The
    ''' list stays empty when the configured file is missing, and PrepareJFLForImport then skips the
    ''' town lookup.
    ''' </summary>
    Private _sTownLookupLines As New List(Of String)
    ''' <summary>
    ''' Photo root read from MXACTIVEPHOTOFOLDER when the form loads. LoadWards builds the ward path
    ''' under it, and the situation report file is written directly inside it.
    ''' </summary>
    Private _sRootPhotoFolder As String
    ''' <summary>
    ''' True only while RunAllChecksNow is running. A single-ward run sets it False, so
    ''' AppendSituationReport then writes nothing.
    ''' </summary>
    Private _bAuditing As Boolean = False
    ''' <summary>
    ''' Number of timer ticks left before the automatic full run. Starting at 10, the label shows 9
    ''' after the first tick, and the run starts on the tenth tick.
    ''' </summary>
    Private _iTimeToAutoRun As Integer = 10
    ''' <summary>
    ''' Comma-separated recipient string passed as the To address of every status email.
    ''' </summary>
    Private _sAdminList As String

    ''' <summary>
    ''' Lines are written only while auditing. A line starting with "*" is the header of a new
    ''' report, so the old file is deleted first and each full run starts a fresh report.
    ''' </summary>
    Private Sub AppendSituationReport(sLine As String)
        If _bAuditing = False Then Exit Sub
        Dim sFile As String = _sRootPhotoFolder & "\CurrentSituationReport.txt"
        If sLine.StartsWith("*") = True Then
            DeleteFile(sFile)
        End If
        AppendToFile(sFile, sLine)
    End Sub

    ''' <summary>
    ''' Scrolls so the newest line is visible and repaints at once, because the processing runs on
    ''' the UI thread.
    ''' </summary>
    Private Sub AddToReportListBox(sMsg As String)
        lstProcessing.Items.Add(sMsg)
        lstProcessing.TopIndex = lstProcessing.Items.Count - 1
        lstProcessing.Refresh()
    End Sub

    ''' <summary>
    ''' Fills lstWards with the names of the subfolders of the ward root and stores the full root
    ''' path in lstWards.Tag, which the ward runs later read back as their base folder. An empty
    ''' argument leaves the list as it was; a missing folder leaves it cleared.
    ''' </summary>
    Private Sub LoadWards(sWardFolder As String)
        If sWardFolder = "" Then Exit Sub

        sWardFolder = sWardFolder & "\Extraction Data Repository\Wards"
        ' Roots whose path contains "\Dorreria" keep their wards one level deeper, under "Single
        ' Ward".
        If sWardFolder.Contains("\Dorreria") Then sWardFolder = sWardFolder & "\Single Ward"

        lstWards.Items.Clear()
        If Directory.Exists(sWardFolder) = False Then Exit Sub
        lstWards.Tag = sWardFolder
        Dim asList() As String = Directory.GetDirectories(sWardFolder)
        For Each sFolder As String In asList
            lstWards.Items.Add(Path.GetFileName(sFolder))
        Next

    End Sub

    ''' <summary>
    ''' Scans the lookup lines in order, and the first line whose SITE_CODE equals the code wins.
    ''' When nothing matches, both ByRef outputs keep what the caller passed in, which in
    ''' PrepareJFLForImport is an empty string.
    ''' </summary>
    Private Sub LookupTown(sSiteCode As String, ByRef sLOCALITY As String, ByRef sTOWN As String)
        For Each sLine As String In _sTownLookupLines
            Dim sCode As String = ExtractJSONfield("SITE_CODE", sLine)
            If sCode = sSiteCode Then
                sLOCALITY = ExtractJSONfield("LOCALITY", sLine)
                sTOWN = ExtractJSONfield("TOWN", sLine)
                Exit Sub
            End If
        Next
    End Sub

    ''' <summary>
    ''' Decides which field names become columns in the table script. The listed layout and
    ''' coordinate names are excluded, and every other name, including unknown ones, is kept. The
    ''' test is case-sensitive, so "X" would be kept while "x" is dropped.
    ''' </summary>
    Private Function WantedMXField(sField As String) As Boolean
        If sField = "style" Then
            Return False
        ElseIf sField = "rframe" Then
            Return False
        ElseIf sField = "lframe" Then
            Return False
        ElseIf sField = "tc" Then
            Return False
        ElseIf sField = "chain1" Then
            Return False
        ElseIf sField = "chain2" Then
            Return False
        ElseIf sField = "sequence" Then
            Return False
        ElseIf sField = "heading" Then
            Return False
        ElseIf sField = "objside" Then
            Return False
        ElseIf sField = "objhead" Then
            Return False
        ElseIf sField = "objshift" Then
            Return False
        ElseIf sField = "conflevel" Then
            Return False
        ElseIf sField = "id" Then
            Return False
        ElseIf sField = "x" Then
            Return False
        ElseIf sField = "y" Then
            Return False
        ElseIf sField = "z" Then
            Return False
        ElseIf sField = "zone" Then
            Return False
        ElseIf sField = "x1" Then
            Return False
        ElseIf sField = "y1" Then
            Return False
        ElseIf sField = "x2" Then
            Return False
        ElseIf sField = "y2" Then
            Return False
        Else
            Return True
        End If

    End Function
    ''' <summary>
    ''' Writes a CREATE TABLE script into a "scripts" folder beside the final JFL, using one
    ''' processed line as a sample of its fields. The table is the dash-separated field at index 2
    ''' of the file name, lower-cased, so "Oak-Ward3-Signs" gives table "signs" in
    ''' scripts\signs.txt. A name without exactly two dashes gets no script, and the function
    ''' returns True either way.
    ''' </summary>
    Private Function CreateTableCreationScript(sFinalJFL As String, sLine As String)

        'To make database import support easier, save a table schema
        Dim sFolder As String = Path.GetDirectoryName(sFinalJFL) & "\scripts"
        Directory.CreateDirectory(sFolder)
        Dim sFileName As String = Path.GetFileNameWithoutExtension(sFinalJFL)
        If getCharCount(sFileName, "-") <> 2 Then Return True

        Dim sTable As String = getCSVField(2, sFileName, "-").ToLower
        Dim sSchema As String = "Galbevio"
        sFolder = sFolder & "\" & sTable & ".txt"

        Dim lsFields As List(Of String) = ExtractJSONFieldNames(sLine)
        Dim lsLines As List(Of String) = New List(Of String)

        lsLines.Add("CREATE TABLE " & sSchema & "." & sTable)
        lsLines.Add("(")
        ' A serial gid column is always added first and becomes the primary key below, independent
        ' of the record's own fields.
        lsLines.Add("gid serial NOT NULL,")

        For Each sField As String In lsFields
            ' A leading underscore is removed before filtering, so "_x" is dropped just like "x",
            ' and kept names produce columns without the underscore.
            If sField.StartsWith("_") Then sField = sField.Substring(1)
            If WantedMXField(sField) = False Then Continue For

            Dim sDataType As String = "character varying(99)"
            ' Any name ending in "date" becomes a Date column; everything else is text of up to 99
            ' characters.
            If sField.EndsWith("date") Then sDataType = "Date"

            ' The geometry column type follows the sample line: a _GEOM value starting with
            ' LINESTRING gives a LineString column, and anything else gives Point.
            If sField = "geom" Then
                sDataType = "geometry(Point)"
                If ExtractJSONfield("_GEOM", sLine).StartsWith("LINESTRING") Then
                    sDataType = "geometry(LineString)"
                End If
            End If
            ' Every column line ends with a comma, which is valid because the primary key
            ' constraint line always follows the loop.
            sField = sField & " " & sDataType & ","

            lsLines.Add(sField)
        Next

        lsLines.Add("CONSTRAINT " & sTable & "_pkey PRIMARY KEY (gid)")
        lsLines.Add(");")
        ' WriteAllLines replaces any existing script, so the latest run decides the schema for a
        ' table name.
        File.WriteAllLines(sFolder, lsLines.ToArray)

        Return True
    End Function

    ''' <summary>
    ''' Lower-cases each field name wherever a comma directly precedes it and a colon directly
    ''' follows it, by plain text replacement. A name without a leading comma, such as the first
    ''' field, is not matched. "_CLASS" is replaced wherever it appears in the line.
    ''' </summary>
    Private Function mkLowercaseFieldNames(sLine As String) As String
        Dim sNewLine As String = sLine
        Dim lsnames As List(Of String) = ExtractJSONFieldNames(sLine)
        For Each sField As String In lsnames
            sNewLine = sNewLine.Replace("," & sField & ":", "," & sField.ToLower & ":")
        Next
        sNewLine = sNewLine.Replace("_CLASS", "_class")
        Return sNewLine
    End Function

    ''' <summary>
    ''' Copies the temporary JFL line by line into the final file. Lines carrying a DALDARIX value
    ''' get ward, site, location and town fields filled in, and the table script is built from the
    ''' first of those lines.
    ''' </summary>
    Private Sub PrepareJFLForImport(sTempJFL As String, sFinalJFL As String)
        Dim lsData() As String = File.ReadAllLines(sTempJFL)
        Dim oOut As StreamWriter = New StreamWriter(sFinalJFL)
        Dim iCount As Integer = 0

        For Each sLine As String In lsData

            sLine = mkLowercaseFieldNames(sLine)
            Dim sDALDARIX As String = ExtractJSONfield("DALDARIX", sLine)
            If sDALDARIX <> "" Then
                ' Splits DALDARIX of the form "part/ward\site-code". For example,
                ' "P1/W07\OAK-1234" gives _foid "P1", ward "W07", site_name "OAK" and site_code
                ' "1234".
                Dim sPartWard As String = getCSVField(0, sDALDARIX, "/")
                Dim srest As String = getCSVField(1, sDALDARIX, "/")
                Dim sWard As String = getCSVField(0, srest, "\")
                Dim sSiteCode As String = getCSVField(1, srest, "\")

                Dim sSiteName As String = getCSVField(0, sSiteCode, "-")
                Dim sSite As String = getCSVField(1, sSiteCode, "-")

                Dim sLocdesc1 As String = ExtractJSONfield("SECT_LOC_1", sLine)
                Dim sLocdesc2 As String = ExtractJSONfield("SECT_LOC_2", sLine)
                ' The two location parts are joined with a space, so when both are empty locdesc
                ' becomes a single space.
                Dim sLOCDesc As String = sLocdesc1 & " " & sLocdesc2

                sLine = ReplaceJSONfield("_foid", sPartWard, sLine)
                sLine = ReplaceJSONfield("ward", sWard, sLine)
                sLine = ReplaceJSONfield("site_name", sSiteName, sLine)
                sLine = ReplaceJSONfield("site_code", sSite, sLine)
                sLine = ReplaceJSONfield("locdesc", sLOCDesc, sLine)

                ' Town fields are set only when a lookup table was loaded. A site code without a
                ' match then writes empty locality and town values.
                If _sTownLookupLines.Count > 0 Then
                    Dim sLOCALITY As String = ""
                    Dim sTOWN As String = ""
                    LookupTown(sSite, sLOCALITY, sTOWN)
                    sLine = ReplaceJSONfield("locality", sLOCALITY, sLine)
                    sLine = ReplaceJSONfield("town", sTOWN, sLine)
                End If

                ' iCount counts only lines that had DALDARIX, so the script comes from the first
                ' such line, not necessarily from the file's first line.
                If iCount = 0 Then
                    CreateTableCreationScript(sFinalJFL, sLine)
                End If
                iCount = iCount + 1
            End If
            ' Every input line is written, enriched or not, so the final file has the same number
            ' of lines as the temporary one.
            oOut.WriteLine(sLine)
        Next
        oOut.Close()
    End Sub

    ''' <summary>
    ''' Converts one shapefile to a temporary JFL, then writes the prepared copy to
    ''' TransferQueue\&lt;account&gt; under the desktop data folder. The copy is named
    ''' "&lt;road&gt;-&lt;feature&gt;.JFL", so features of different roads stay apart in the shared
    ''' queue.
    ''' </summary>
    Private Sub ProcessSingleFeature(sSHP As String, sRoadID As String)
        Dim oJFL As New kVectorLib.JFLtoSHP

        Dim sTEMP As String = pelritoUtils.GetTempFolder
        Dim sFeatureName As String = Path.GetFileNameWithoutExtension(sSHP)
        Dim sTempJFL As String = sTEMP & "\" & sFeatureName & ".JFL"

        Dim sAccount As String = pelritoUtils.GetConfigSetting("TXTPORTALACCOUNT")
        ' CreateDirectory does nothing when the folder already exists, so calling it for every
        ' feature is harmless.
        Directory.CreateDirectory(pelritoUtils.GetMyDaldarixDesktopDataFolder & "\TransferQueue\" & sAccount)
        Dim sFinalJFL As String = pelritoUtils.GetMyDaldarixDesktopDataFolder & "\TransferQueue\" & sAccount & "\" & sRoadID & "-" & sFeatureName & ".JFL"
        oJFL.ConvertSHPtoJFL(sSHP, sTempJFL, "")
        PrepareJFLForImport(sTempJFL, sFinalJFL)
        AddToReportListBox("   QUEUE: " & Path.GetFileNameWithoutExtension(sFinalJFL))

    End Sub

    ''' <summary>
    ''' Copies every JPG in the folder to the library set by TXTFINALIMAGELIB. It copies nothing
    ''' when that setting is empty or the source folder is missing.
    ''' </summary>
    Private Sub CopyImagesToLibrary(sSHPfolder As String)
        Dim sDest As String = pelritoUtils.GetConfigSetting("TXTFINALIMAGELIB")
        If sDest = "" Then Exit Sub
        If Directory.Exists(sSHPfolder) = False Then Exit Sub

        Directory.CreateDirectory(sDest)

        ' Matched without regard to case, as on Windows: the toolbar names its photos "<guid>.jpg".
        Dim asList() As String = pelritoUtils.MatchingFiles(sSHPfolder, "*.JPG").ToArray
        If asList.Count = 0 Then Exit Sub

        For Each sPhoto As String In asList
            Dim sExport As String = sDest & "\" & Path.GetFileName(sPhoto)
            Dim bCopy As Boolean = True
            If File.Exists(sExport) = True Then
                ' A library file of the same length is taken as already copied. A 250000-byte
                ' photo matching a 250000-byte library file is skipped, while a 240000-byte one is
                ' copied over it.
                If pelritoUtils.GetFileLength(sExport) = pelritoUtils.GetFileLength(sPhoto) Then
                    bCopy = False
                End If
            End If
            If bCopy = True Then pelritoUtils.CopyFile(sPhoto, sExport)
        Next
    End Sub


    ''' <summary>
    ''' Logs the road name and status to the situation report, then reads Export\QAreport.txt into
    ''' "road:count" pairs. A pair is emitted at a blank line once both a "Reading" line and a
    ''' "Count" line have been seen since the previous pair. Pairs are joined with literal "\n"
    ''' tokens, which SendEmail turns into line breaks, and the function returns "" when the report
    ''' file is absent.
    ''' </summary>
    Private Function AddHistoricSingleRoadReport(sDir As String, sStatus As String) As String
        Dim sReport As String = ""

        Dim sFile As String = sDir & "\Export\QAreport.txt"
        Dim sStreet As String = Path.GetFileName(sDir)
        AppendSituationReport("  " & sStreet)
        AppendSituationReport("  LastStatus:" & sStatus)

        If File.Exists(sFile) = False Then
            Return ""
        End If

        Dim lsLines() As String = File.ReadAllLines(sFile)
        Dim sRoad As String = ""
        Dim sCount As String = ""
        For Each sLine As String In lsLines
            If sLine.Contains("Reading") Then
                ' Takes the text after the first colon, trimmed, so "Reading: Oak Road" gives "Oak
                ' Road".
                sRoad = getCSVField(1, sLine, ":").Trim
            End If
            If sLine.Contains("Count") Then
                sCount = getCSVField(1, sLine, ":").Trim
            End If
            If sLine = "" And sRoad <> "" And sCount <> "" Then
                sReport = sReport & sRoad & ":" & sCount & "\n"
                AppendSituationReport("    " & sRoad & ":" & sCount)
                sRoad = ""
                sCount = ""
            End If
        Next
        Return sReport

    End Function

    ''' <summary>
    ''' Sums the JPG, SHP, SHX and DBF files, which are compared with the MRK target count; other
    ''' sidecar files are not counted. Ten photos plus one shapefile's three parts give 13.
    ''' </summary>
    Private Function CountAllRelevantFiles(sFolder As String) As Integer
        Dim iCount As Integer = 0

        iCount = iCount + (GetFileCount(sFolder, "*.JPG"))
        iCount = iCount + (GetFileCount(sFolder, "*.SHP"))
        iCount = iCount + (GetFileCount(sFolder, "*.SHX"))
        iCount = iCount + (GetFileCount(sFolder, "*.DBF"))
        Return iCount
    End Function

    ''' <summary>
    ''' When no Export folder exists, renames "Export (1)", or failing that "Export (2)", to Export.
    ''' Returns False only if the move throws, and True when neither alternative exists.
    ''' </summary>
    Private Function CheckForGoogleDuplicates(sDir As String) As Boolean
        Dim bHasExport As Boolean
        Dim sIdeal As String = sDir & "\Export"
        bHasExport = Directory.Exists(sIdeal)
        If bHasExport = True Then Return True

        Try
            If Directory.Exists(sDir & "\Export (1)") = True Then
                Directory.Move(sDir & "\Export (1)", sIdeal)
            ElseIf Directory.Exists(sDir & "\Export (2)") Then
                Directory.Move(sDir & "\Export (2)", sIdeal)
            End If
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Returns "" both for a missing file and for an empty one, because ReadLine gives Nothing at
    ''' end of file.
    ''' </summary>
    Private Function ReadFirstLineOfFile(sFile As String) As String
        Dim sResult As String = ""
        If File.Exists(sFile) = False Then Return ""

        Dim oStream As New StreamReader(sFile)
        sResult = oStream.ReadLine
        oStream.Close()
        Return If(sResult, "")

    End Function

    ''' <summary>
    ''' Returns the integer after "=" on the first line, so "count=12" gives 12. A first line
    ''' without "=" (including a missing or empty file) gives 99999, which ProcessSingleRoad treats
    ''' as having no target.
    ''' </summary>
    Private Function GetTargetCountFromMRK(sQAmark As String) As Integer
        'User MRK file can be OLD STYLE: JSON as a single line with the word require(count=x) being displayed on the Google map
        'OR NEW STYLE: first line is count=x
        Dim sFirstLine As String = ReadFirstLineOfFile(sQAmark)
        If sFirstLine.Contains("=") = False Then Return 99999
        Dim iResult As Integer = getCSVFieldI(1, sFirstLine, "=")
        Return iResult

    End Function

    ''' <summary>
    ''' Sends a plain-text SMTP message over SSL on port 587. Literal "\n" tokens in the body become
    ''' line breaks, and a fixed footer is appended. Any failure, such as a malformed address list
    ''' or an unreachable server, returns False instead of throwing, and callers ignore the result.
    ''' </summary>
    Private Function SendEmail(sToList As String, stitle As String, sBody As String, sAttach As String) As Boolean
        Try
            Dim sMsg As String = sBody.Replace("\n", Environment.NewLine)
            Dim oMsg As MailMessage = New MailMessage("snapserver.alert@tracking.example", sToList)
            oMsg.Subject = stitle
            oMsg.Body = sMsg & vbCrLf & vbCrLf & "_____________________________________________________" & vbCrLf & "This message has be sent from the Northwind tracking service"
            oMsg.IsBodyHtml = False
            If sAttach <> "" Then
                oMsg.Attachments.Add(New Attachment(sAttach))
            End If

            Dim oSmtp As New SmtpClient("mail.tracking.example", 587)
            oSmtp.EnableSsl = True
            oSmtp.UseDefaultCredentials = False
            oSmtp.Credentials = New NetworkCredential("info@tracking.example", "<SMTP_PASSWORD>")
            oSmtp.DeliveryMethod = SmtpDeliveryMethod.Network
            oSmtp.Send(oMsg)
        Catch ex As Exception
            Return False
        End Try
        Return True

    End Function

    ''' <summary>
    ''' Treats a file as already handled when its backup marker exists and was written at the same
    ''' moment or later. A ZIP written at 10:00 with its .bak written at 10:05 is skipped, whereas a
    ''' ZIP rewritten at 10:10 is handled again. With no backup the file always counts as new.
    ''' </summary>
    Private Function QAfileIsOld(sQAmark As String, sBackup As String) As Boolean
        If File.Exists(sBackup) = False Then Return False

        Dim NewFile As DateTime = File.GetLastWriteTime(sQAmark)
        Dim OldFile As DateTime = File.GetLastWriteTime(sBackup)
        If DateTime.Compare(OldFile, NewFile) >= 0 Then
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Builds the not-ready message: a first line with both counts, then each MRK line containing
    ''' "." that names a file under Export whose length GetFileLength reports as zero or less. Lines
    ''' are joined with literal "\n" tokens for SendEmail.
    ''' </summary>
    Private Function AddNotReadyReason(sQAFile As String, iCurrentFileCount As Integer, iTargetFileCount As Integer, sFolder As String) As String
        'This report will be incomplete because some files are null (no image service)
        Dim sResult As String = iCurrentFileCount & " current files is less than " & iTargetFileCount & " required files\n"
        Dim aMRK As String() = File.ReadAllLines(sQAFile)
        For Each sLine As String In aMRK
            If sLine.Contains(".") Then
                Dim sFil As String = sFolder & "\Export\" & sLine
                If GetFileLength(sFil) <= 0 Then
                    sResult = sResult & sLine & " missing\n"
                End If
            End If
        Next

        Return sResult
    End Function

    ''' <summary>
    ''' Extracts only entries whose names start with "export" in any case, overwriting existing
    ''' files. Any error returns False.
    ''' </summary>
    Private Function UnzipSpecificZip(sZIP As String, sFolder As String) As Boolean
        If File.Exists(sZIP) = False Then Return False

        Directory.CreateDirectory(sFolder)

        'http://dotnetzip.codeplex.com/releases/
        Try
            Dim oZIP As Ionic.Zip.ZipFile = New ZipFile(sZIP)
            ' The trailing separator stops a sibling folder such as "RoadA2" from passing the
            ' prefix test for "RoadA". Entries whose full path leaves the folder, for example
            ' through "..", are skipped.
            Dim sBase As String = Path.GetFullPath(sFolder).TrimEnd(Path.DirectorySeparatorChar) & Path.DirectorySeparatorChar

            For Each Entry As ZipEntry In oZIP.Entries
                If Entry.FileName.ToLower.StartsWith("export") Then
                    Dim sTarget As String = Path.GetFullPath(Path.Combine(sFolder, Entry.FileName.Replace("/"c, Path.DirectorySeparatorChar)))
                    If sTarget.StartsWith(sBase, StringComparison.OrdinalIgnoreCase) = False Then Continue For
                    Entry.Extract(sFolder, ExtractExistingFileAction.OverwriteSilently)
                End If
            Next
            oZIP.Dispose()
            oZIP = Nothing
        Catch ex As Exception
            Return False
        End Try
        Return True

    End Function

    ''' <summary>
    ''' Unzips each ZIP in the road folder unless its .bak marker is as new or newer. A successful
    ''' unzip writes that marker with the processing time, so the same ZIP is skipped on the next
    ''' run. Returns True when at least one ZIP was extracted, which later tells ProcessSingleRoad
    ''' to clear the extracted files.
    ''' </summary>
    Private Function UnzipAnyNewPackages(sDir As String) As Boolean
        'FUZZY LOGIC: If the ZIPs seem older than the marker file
        'then assume it has already been processed due to a previous failure to remove the temp backup file 

        'UNZIP PACKAGE: Unzips it into subfolder Export\
        Dim bAtLeastOnce As Boolean = False
        Dim asList() As String = Directory.GetFiles(sDir, "*.zip")
        If asList.Count = 0 Then Return False

        For Each sZIP As String In asList
            Dim sBackup As String = Path.ChangeExtension(sZIP, ".bak")
            If QAfileIsOld(sZIP, sBackup) = True Then
                Continue For
            End If

            Dim bOK As Boolean = UnzipSpecificZip(sZIP, sDir)
            If bOK = True Then
                Dim sTime As String = "Processed at " & StandardDate(DateTime.Now, True)
                WriteCompleteFile(sBackup, sTime)
                bAtLeastOnce = True
            End If
        Next
        Return bAtLeastOnce

    End Function

    ''' <summary>
    ''' Clears the .bak markers of a road that is not ready, so its ZIPs are unzipped again on the
    ''' next run. A folder without ZIPs keeps its markers.
    ''' </summary>
    Private Sub DeleteAnyUnZipMarkers(sdir As String)
        Dim asList() As String = Directory.GetFiles(sdir, "*.zip")
        If asList.Count = 0 Then Exit Sub

        DeleteFiles(sdir, "*.bak")

    End Sub

    ''' <summary>
    ''' Deletes the photos, shapefile parts and XML files that unzipping put in Export. It is called
    ''' only after a run that unzipped something.
    ''' </summary>
    Private Sub ClearExportFolder(sFolder As String)
        DeleteFiles(sFolder, "*.jpg")
        DeleteFiles(sFolder, "*.shp")
        DeleteFiles(sFolder, "*.shx")
        DeleteFiles(sFolder, "*.dbf")
        DeleteFiles(sFolder, "*.sbx")
        DeleteFiles(sFolder, "*.sbn")
        DeleteFiles(sFolder, "*.prj")
        DeleteFiles(sFolder, "*.xml")

    End Sub

    ''' <summary>
    ''' Handles one road in this order: repair the Export folder name, unzip new packages, require
    ''' the QA marker, skip if the backup is not older, and check the file count against the target.
    ''' It then converts each shapefile, copies the photos, emails, clears the unzipped files and
    ''' writes the backup last. Because the backup is written last, a run that stops early is tried
    ''' again next time.
    ''' </summary>
    Private Sub ProcessSingleRoad(sDir As String)
        CheckForGoogleDuplicates(sDir)

        AddToReportListBox("   CHECKING: " & Path.GetFileName(sDir))
        Dim bUnZipped As Boolean = UnzipAnyNewPackages(sDir)

        Dim sQAmark As String = sDir & "\Export\QApassed-v2.mrk"
        ' The write time of this backup records when the road was last processed and is compared
        ' with the marker on each run.
        Dim sBackup As String = Path.ChangeExtension(sQAmark, ".BAK")
        If File.Exists(sQAmark) = False Then
            AddToReportListBox("   NO QA")
            Exit Sub
        End If
        If QAfileIsOld(sQAmark, sBackup) = True Then
            AddToReportListBox("   UPTODATE")
            AddHistoricSingleRoadReport(sDir, "Nothing todo")
            Exit Sub
        End If

        Dim iTargetCount As Integer = GetTargetCountFromMRK(sQAmark)
        Dim iCurrentCount As Integer = CountAllRelevantFiles(sDir & "\Export")

        'Older servers should process any not-ready ones
        If chkProcessNotReady.Checked = True Then iTargetCount = 1

        ' 99999 means the MRK first line had no "=". The road is then skipped without an email,
        ' and no marker is written.
        If iTargetCount = 99999 Then
            AddToReportListBox("   NO TARGET COUNT")
            Exit Sub
        End If

        ' With 8 files against a target of 12, this reports "NOT READY 8<12", logs the road and
        ' deletes the unzip markers. It then emails the list of missing files.
        If iCurrentCount < iTargetCount Then
            AddToReportListBox("   NOT READY " & iCurrentCount.ToString & "<" & iTargetCount.ToString)
            AddHistoricSingleRoadReport(sDir, "Not Ready")
            DeleteAnyUnZipMarkers(sDir)

            Dim sDiag As String = sDir & Environment.NewLine & AddNotReadyReason(sQAmark, iCurrentCount, iTargetCount, sDir)
            SendEmail(_sAdminList, "K-Services - Road Not Ready", sDiag, "")
            Exit Sub
        End If

        'OK - now we can process it
        Dim sStreet As String = Path.GetFileName(sDir)
        AddToReportListBox(sStreet)

        'Now convert each SHP file to a JFL file
        Dim asList() As String
        ' Matched without regard to case, as on Windows: GIS tools write "<name>.shp".
        asList = pelritoUtils.MatchingFiles(sDir & "\Export", "*.SHP").ToArray
        ' Each shapefile becomes one queued JFL prefixed with the road folder name. The photo copy
        ' repeats on the same Export folder for every shapefile, and the length check skips photos
        ' that were already copied.
        For Each sSHP As String In asList
            AddToReportListBox("   CONVERT: " & Path.GetFileNameWithoutExtension(sSHP))
            ProcessSingleFeature(sSHP, sStreet)
            CopyImagesToLibrary(Path.GetDirectoryName(sSHP))
        Next
        Dim sReport As String = AddHistoricSingleRoadReport(sDir, "Processed")
        ' "\n\n" is a literal token here, which SendEmail turns into a blank line.
        SendEmail(_sAdminList, "K-Services - Road Processed", sDir & "\n\n" & sReport, "")

        If bUnZipped = True Then
            ClearExportFolder(sDir & "\Export")
        End If

        'And finally once all done, update the QAfile date to signify we have done it
        Dim sCompleteFlag As String = ReadCompleteFile(sQAmark)
        WriteCompleteFile(sBackup, sCompleteFlag)

    End Sub

    ''' <summary>
    ''' Lists the road subfolders of the ward and processes each one in directory order. An empty or
    ''' missing ward leaves the road list cleared.
    ''' </summary>
    Private Sub ProcessWard(sWardFolder As String, sWard As String)
        'Foreach surface currently work either from the local list
        lstRoads.Items.Clear()
        If sWardFolder = "" Then Exit Sub
        If sWard = "" Then Exit Sub
        If Directory.Exists(sWardFolder & "\" & sWard) = False Then Exit Sub

        Dim asList() As String = Directory.GetDirectories(sWardFolder & "\" & sWard)
        AppendSituationReport("Ward " & sWard)
        For Each sFolder As String In asList
            lstRoads.Items.Add(Path.GetFileName(sFolder))
            ProcessSingleRoad(sFolder)
            pauseForSecs(0.01)
        Next

    End Sub

    ''' <summary>
    ''' Reads the settings, fills the ward list from the photo root, loads the town table and starts
    ''' the autorun countdown. The photo root and email list are read only here, while other
    ''' settings are read again each time they are used.
    ''' </summary>
    Private Sub frmSnapServer_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Me.Text = GetConfigSetting("TXTPORTALACCOUNT")
        _sRootPhotoFolder = GetConfigSetting("MXACTIVEPHOTOFOLDER")
        lblProcessing.Text = _sRootPhotoFolder
        _sAdminList = GetConfigSetting("MXEMAILLIST")
        ' Fallback recipient list used when MXEMAILLIST is empty.
        If _sAdminList = "" Then _sAdminList = "admin.one@ops.example,admin.two@ops.example"
        LoadWards(_sRootPhotoFolder)
        LoadTownLookup()
        TimerAutorun.Enabled = True

    End Sub

    ''' <summary>
    ''' A missing file leaves the list empty, which turns off town enrichment in
    ''' PrepareJFLForImport.
    ''' </summary>
    Private Sub LoadTownLookup()
        'A table of site and locality and town
        Dim sFile As String = pelritoUtils.GetConfigSetting("TXTTOWNLOOKUP")
        If File.Exists(sFile) = False Then Exit Sub
        _sTownLookupLines = pelritoUtils.ReadAllLines(sFile)

    End Sub

    ''' <summary>
    ''' Runs a full audited check. The "*" header restarts the situation report, then each ward is
    ''' selected in turn so the list shows progress, and it is processed against the root stored in
    ''' lstWards.Tag.
    ''' </summary>
    Private Sub RunAllChecksNow()
        lnkRunAll.Text = "Working..."
        _bAuditing = True
        AppendSituationReport("* Situation as of " & pelritoUtils.StandardDate(DateTime.Now, True))
        AppendSituationReport("----------------------------------------")

        For iCount As Integer = 0 To lstWards.Items.Count - 1
            lstWards.SelectedIndex = iCount
            Dim sWard As String = lstWards.Items.Item(iCount)
            ProcessWard(lstWards.Tag, sWard)
        Next
        lnkRunAll.Text = "Run Checks Now"
    End Sub

    Private Sub lnkRunAll_LinkClicked(sender As System.Object, e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkRunAll.LinkClicked
        ' Asks for confirmation because a full run converts files, sends emails and deletes files
        ' across every ward.
        Dim bOK As Boolean = MessageBox.Show("Are you sure you want to process all wards", "Services", MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.Yes
        If bOK = False Then Exit Sub
        RunAllChecksNow()
    End Sub

    Private Sub ShowSetup()
        Dim oForm As New frmOptions
        oForm.ShowDialog()
    End Sub

    Private Sub lstProcessing_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles lstProcessing.SelectedIndexChanged

    End Sub

    Private Sub lnkSetup_LinkClicked(sender As System.Object, e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkSetup.LinkClicked
        ShowSetup()

    End Sub

    ''' <summary>
    ''' Processes only the selected ward with auditing off, so the situation report from the last
    ''' full run is left as it was.
    ''' </summary>
    Private Sub lnkRunSingleWard_LinkClicked(sender As System.Object, e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkRunSingleWard.LinkClicked
        Dim iChoice As Integer = lstWards.SelectedIndex
        If iChoice < 0 Then Exit Sub
        Dim sWard As String = lstWards.Items.Item(iChoice)
        _bAuditing = False
        ProcessWard(lstWards.Tag, sWard)
    End Sub

    ''' <summary>
    ''' Photo-only pass that copies each road's Export photos to the library with no QA check,
    ''' unzipping or conversion.
    ''' </summary>
    Private Sub ProcessWardPhotos(sWardFolder As String, sWard As String)
        'Foreach surface currently work either from the local list
        lstRoads.Items.Clear()
        If sWardFolder = "" Then Exit Sub
        If sWard = "" Then Exit Sub
        If Directory.Exists(sWardFolder & "\" & sWard) = False Then Exit Sub

        Dim asList() As String = Directory.GetDirectories(sWardFolder & "\" & sWard)
        For Each sFolder As String In asList
            lstRoads.Items.Add(Path.GetFileName(sFolder))
            CopyImagesToLibrary(sFolder & "\Export")
            pauseForSecs(0.01)
        Next

    End Sub

    ''' <summary>
    ''' Borrows the run-all link text as a busy indicator while the photos are copied.
    ''' </summary>
    Private Sub ProcessPhotosFromAllWards()
        lnkRunAll.Text = "Working..."
        For iCount As Integer = 0 To lstWards.Items.Count - 1
            lstWards.SelectedIndex = iCount
            Dim sWard As String = lstWards.Items.Item(iCount)
            ProcessWardPhotos(lstWards.Tag, sWard)
        Next
        lnkRunAll.Text = "Run Checks Now"

    End Sub

    Private Sub lnkCopyPhotos_LinkClicked(sender As System.Object, e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkCopyPhotos.LinkClicked
        ProcessPhotosFromAllWards()
    End Sub

    ''' <summary>
    ''' Counts down once per tick. At zero the timer is stopped before the long run, so no later
    ''' tick starts it again; every ward is then processed and the form closes.
    ''' </summary>
    Private Sub TimerAutorun_Tick(sender As System.Object, e As System.EventArgs) Handles TimerAutorun.Tick
        _iTimeToAutoRun = _iTimeToAutoRun - 1
        lnkAbortAuto.Text = "Abort Autorun in " & _iTimeToAutoRun.ToString
        If _iTimeToAutoRun <= 0 Then
            TimerAutorun.Enabled = False
            lnkAbortAuto.Visible = False
            RunAllChecksNow()
            'END NOW
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Stops the countdown, so the form stays open for manual runs.
    ''' </summary>
    Private Sub lnkAbortAuto_LinkClicked(sender As System.Object, e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkAbortAuto.LinkClicked
        lnkAbortAuto.Visible = False
        TimerAutorun.Enabled = False
    End Sub

End Class
