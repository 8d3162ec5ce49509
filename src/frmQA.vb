''' <summary>
''' Checks a folder of shapefiles for record errors and, when none are found, writes a pass marker
''' into that folder. AnalysisNow converts each SHP to a JFL text file, hands it to QAcheck, and
''' adds up the error counts that QAcheck returns. Every step is logged through AddProgress into
''' txtProgress, and that text becomes the saved report. The folder and photo flag of the last run
''' are kept in the two fields, so toggling chkIgnoreMissing can rerun the same analysis.
''' </summary>
Public Class frmQA
    Private _bCheckExtractedPhotosRecorded As Boolean = False
    Private _sFolderBeingQAd As String = ""
    Private Sub frmQA_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    Private Sub AddProgress(ByVal sMsg As String)
        txtProgress.AppendText(sMsg & Environment.NewLine)
    End Sub
    Private Sub SaveProgress(ByVal sFile As String)
        ' Overwrites any earlier report with everything logged so far.
        System.IO.File.WriteAllText(sFile, txtProgress.Text)

    End Sub
    ''' <summary>
    ''' Acts as both test and record: a value not yet in sList is added and reported as new. The
    ''' second occurrence of a value is therefore the first one flagged, and callers must pass the
    ''' same list across all lines of one check.
    ''' </summary>
    Private Function isDuplicate(ByVal sTest As String, ByVal sList As List(Of String))
        If (sList.Contains(sTest)) Then
            Return True
        Else
            sList.Add(sTest)
            Return False
        End If
    End Function
    ''' <summary>
    ''' Total of JPG, SHP, SHX and DBF files, recorded as ValidFileCount in the pass marker.
    ''' </summary>
    Private Function CountAllRelevantFiles(ByVal sFolder As String) As Integer
        Dim iCount As Integer = 0
        iCount = iCount + pelritoUtils.GetFileCount(sFolder, "*.JPG")
        iCount = iCount + pelritoUtils.GetFileCount(sFolder, "*.SHP")
        iCount = iCount + pelritoUtils.GetFileCount(sFolder, "*.SHX")
        iCount = iCount + pelritoUtils.GetFileCount(sFolder, "*.DBF")
        Return iCount
    End Function
    ''' <summary>
    ''' Builds one file name per line, without its folder path, for each file matching sEXT.
    ''' </summary>
    Private Function GetFullFolderList(ByVal sFolder As String, ByVal sEXT As String) As String
        Dim sRes As String = ""
        ' Matched without regard to case, as on Windows: the toolbar names its photos "<guid>.jpg".
        Dim sFiles As String() = pelritoUtils.MatchingFiles(sFolder, sEXT).ToArray
        For Each sFile As String In sFiles
            sRes = sRes & System.IO.Path.GetFileName(sFile) & Environment.NewLine
        Next
        Return sRes
    End Function
    Private Function GetFullSpecialFileList(ByVal sFolder As String) As String
        ' A dashed line opens the list, followed by the names grouped by extension in the order
        ' SHP, SHX, DBF, JPG.
        Dim sRes As String = "-------" & Environment.NewLine
        sRes = sRes & GetFullFolderList(sFolder, "*.SHP")
        sRes = sRes & GetFullFolderList(sFolder, "*.SHX")
        sRes = sRes & GetFullFolderList(sFolder, "*.DBF")
        sRes = sRes & GetFullFolderList(sFolder, "*.JPG")
        Return sRes
    End Function
    ''' <summary>
    ''' Returns the error count for one JFL file, or 999 if the file cannot be read, so an
    ''' unreadable file alone is enough to withhold the pass marker. Only lines with a nonempty
    ''' _CLASS field count as records. Each record runs through a chain of tests where the first
    ''' failing test logs one message and skips the rest.
    ''' </summary>
    Private Function QAcheck(ByVal sJFL As String, ByVal sFolderToQA As String, ByVal bReqAllPhotos As Boolean, ByVal bCheckExtractedPhotosRecorded As Boolean) As Integer
        Dim iCount As Integer = 0
        Dim sLines As String()
        Try
            sLines = System.IO.File.ReadAllLines(sJFL)
        Catch ex As Exception
            AddProgress("  UNABLE TO ANALYSIS: NO QA PERFORMED")
            Return 999
        End Try
        Dim iErrors As Integer = 0
        Dim aFOIDS As New List(Of String)
        Dim aPhotos As New List(Of String)

        For Each sLine As String In sLines
            Dim sCat As String = pelritoUtils.ExtractJSONfield("_CLASS", sLine)
            If (sCat <> "") Then
                iCount = iCount + 1
                Dim sKM As String = pelritoUtils.ExtractJSONfield("KMATIC", sLine)
                ' KMATIC holds FOID and road separated by "/": for example, "F123/Road7" gives
                ' FOID "F123" and road "Road7".
                Dim sFOID As String = pelritoUtils.getCSVField(0, sKM, "/")
                Dim sRoad As String = pelritoUtils.getCSVField(1, sKM, "/")
                If (sKM = "") Then
                    'Old method of creating SHPs, in which the site ID and site names are fields.
                    sFOID = pelritoUtils.ExtractJSONfield("_FOID", sLine)
                    ' For example, site_name "Main" and site_code "01" give "Main-01", which is 7
                    ' characters, so the length test below blanks it out.
                    sRoad = pelritoUtils.ExtractJSONfield("site_name", sLine) & "-" & pelritoUtils.ExtractJSONfield("site_code", sLine)
                    If (sFOID.Length < 16) Then
                        sFOID = ""
                    End If
                    If (sRoad.Length < 8) Then
                        sRoad = ""
                    End If
                    ' The rebuilt value is never blank, so records of this kind that lack an FOID
                    ' or road are reported by the component checks below.
                    sKM = sFOID & "/Ward\" & sRoad
                End If
                If (sKM = "") Then
                    AddProgress("  NO KMATIC FIELD: Line" & iCount.ToString)
                    iErrors = iErrors + 1
                ElseIf (sFOID = "") Then
                    AddProgress("  NO FOID COMPONENT: " & sKM)
                    iErrors = iErrors + 1
                ElseIf (sRoad = "") Then
                    AddProgress("  NO ROAD COMPONENT: " & sKM)
                    iErrors = iErrors + 1
                ElseIf (sFolderToQA.Contains(sRoad) = False) Then
                    AddProgress("  INCORRECT ROAD : " & sRoad)
                    iErrors = iErrors + 1
                ElseIf (isDuplicate(sFOID, aFOIDS)) Then
                    AddProgress("  FOID DUPLICATED: " & sFOID)
                    iErrors = iErrors + 1
                Else
                    Dim sPhoto As String = pelritoUtils.ExtractJSONfield("PHOTO", sLine)
                    If (sPhoto = "") Then
                        ' Falls back to PHOTO_1 when PHOTO yields an empty value.
                        sPhoto = pelritoUtils.ExtractJSONfield("PHOTO_1", sLine)
                    End If
                    If (bCheckExtractedPhotosRecorded) Then
                        If (sPhoto = "") Then
                            AddProgress("  No Photo: " & sFOID)
                            iErrors = iErrors + 1
                        ElseIf (isDuplicate(sPhoto, aPhotos)) Then
                            AddProgress("  PHOTO DUPLICATED: " & sPhoto)
                            iErrors = iErrors + 1
                        Else
                            ' Photo names are taken as relative to the folder being checked, not
                            ' to the temp folder that holds the JFL.
                            If (System.IO.File.Exists(sFolderToQA & "\" & sPhoto) = False) Then
                                If (bReqAllPhotos) Then
                                    AddProgress("  PHOTO MISSING: " & sPhoto)
                                    iErrors = iErrors + 1
                                Else
                                    ' Warnings are logged but not counted, so they do not block
                                    ' the pass marker.
                                    AddProgress("  WARNING ONLY - PHOTO MISSING: " & sPhoto)
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        Next
        If (iErrors = 0) Then
            AddProgress("  Count: " & iCount.ToString & " ALL OK")
        Else
            AddProgress("  Count: " & iCount.ToString & " WITH " & iErrors.ToString & " Errors")
        End If
        Return iErrors
    End Function
    Public Sub AnalysisNow(ByVal sFolder As String, ByVal bCheckExtractedPhotosRecorded As Boolean)
        ' Stored so that chkIgnoreMissing_CheckedChanged can repeat this run.
        _sFolderBeingQAd = sFolder
        _bCheckExtractedPhotosRecorded = bCheckExtractedPhotosRecorded
        txtProgress.Text = ""
        AddProgress("Processing: " & sFolder)

        If (System.IO.Directory.Exists(sFolder) = False) Then
            AddProgress("Folder Not Exist:" & sFolder)
            Exit Sub
        End If
        ' A folder with no SHP files gives zero errors and still gets the pass marker.
        ' Matched without regard to case, as on Windows: GIS tools write "<name>.shp".
        Dim sFiles As String() = pelritoUtils.MatchingFiles(sFolder, "*.SHP").ToArray
        Dim SHPtoJFL As JFLtoSHP = New JFLtoSHP
        Dim iTotalErrors As Integer = 0
        Dim bReqAllPhotos As Boolean = True
        ' With the box checked, a photo absent from the folder is only a warning.
        If (chkIgnoreMissing.Checked) Then
            bReqAllPhotos = False
        End If
        For Each sShp In sFiles

            ' Conversion writes into a temp folder, which keeps the generated JFL files out of the
            ' folder being checked.
            Dim sTempFolder As String = pelritoUtils.GetTempFolder()
            Dim sJFL As String = sTempFolder & "\" & IO.Path.GetFileNameWithoutExtension(sShp) & ".JFL"
            AddProgress("Converting: " & IO.Path.GetFileName(sShp))
            SHPtoJFL.ConvertSHPtoJFL(sShp, sJFL, "")
            AddProgress("  Reading: " & IO.Path.GetFileName(sJFL))
            iTotalErrors = iTotalErrors + QAcheck(sJFL, sFolder, bReqAllPhotos, bCheckExtractedPhotosRecorded)
            AddProgress("")
        Next
        AddProgress("-----------------------------------------------------------------------")
        ' Saved before the final verdict line, so QAreport.txt ends at the dashed line and the
        ' verdict shows only on screen.
        SaveProgress(sFolder & "\QAreport.txt")
        If (iTotalErrors = 0) Then
            AddProgress("Analysis Complete: ALL OK")
            'Add a file called QApassed so this is not done again
            Dim iCountFiles As Integer = CountAllRelevantFiles(sFolder)
            Dim sResults As String = pelritoUtils.StandardDate(Date.Now, True) & ", ValidFileCount=" & iCountFiles.ToString & Environment.NewLine
            sResults = sResults & GetFullSpecialFileList(sFolder)
            ' The marker holds the timestamp, the file count and the name list, recording the
            ' folder contents that passed.
            pelritoUtils.WriteCompleteFile(sFolder & "\QApassed-v2.mrk", sResults)
        Else
            AddProgress("Analysis Complete: " & iTotalErrors.ToString & " ERRORS")


        End If
    End Sub

    Private Sub chkIgnoreMissing_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkIgnoreMissing.CheckedChanged
        ' Each toggle repeats conversion and checks, rewrites the report and, on success, rewrites
        ' the marker.
        AnalysisNow(_sFolderBeingQAd, _bCheckExtractedPhotosRecorded)
    End Sub
End Class
