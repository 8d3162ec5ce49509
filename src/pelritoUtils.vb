Imports System.Globalization
Imports System.IO

''' <summary>
''' Settings, folders, file, text and JSON helpers shared by the forms.
''' </summary>
Public Module pelritoUtils

    ''' <summary>
    ''' One field of a JSON or JFL line: its name, its unescaped value, and where the raw value
    ''' stands in the line.
    ''' </summary>
    Private Class JSONField
        Public Name As String
        Public Value As String
        Public ValueStart As Integer
        Public ValueEnd As Integer
    End Class

    ''' <summary>
    ''' The settings are one JFL line kept in the user's application data folder.
    ''' </summary>
    Private Function SettingsFile() As String
        Return Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "valviTro", "settings.jfl")
    End Function

    Public Function GetConfigSetting(ByVal sName As String) As String
        Return ExtractJSONfield(sName, ReadCompleteFile(SettingsFile()))
    End Function

    Public Sub SetConfigSetting(ByVal sName As String, ByVal sValue As String)
        Dim sSettings As String = ReadCompleteFile(SettingsFile())
        If sSettings = "" Then sSettings = "{}"
        Directory.CreateDirectory(Path.GetDirectoryName(SettingsFile()))
        WriteCompleteFile(SettingsFile(), ReplaceJSONfield(sName, sValue, sSettings))
    End Sub

    Public Function GetTempFolder() As String
        Dim sFolder As String = Path.Combine(Path.GetTempPath(), "valviTro")
        Directory.CreateDirectory(sFolder)
        Return sFolder
    End Function

    Public Function GetMyDaldarixDesktopDataFolder() As String
        Return Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments), "Daldarix Desktop", "Data")
    End Function

    Public Function GetMyDaldarixDesktopImageLibraryFolder() As String
        Return Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments), "Daldarix Desktop", "Image Library")
    End Function

    Public Function getAppPath() As String
        Return Path.GetDirectoryName(GetType(pelritoUtils).Assembly.Location)
    End Function

    ''' <summary>
    ''' Waits while the window keeps handling its messages.
    ''' </summary>
    Public Sub pauseForSecs(ByVal dSeconds As Double)
        Dim dEnd As Date = Date.Now.AddSeconds(dSeconds)
        Do While Date.Now < dEnd
            Application.DoEvents()
            Threading.Thread.Sleep(5)
        Loop
    End Sub

    ''' <summary>
    ''' Reads a key or a value from i: quoted (with backslash escapes) or bare up to cStop or "}".
    ''' </summary>
    Private Function ReadJSONToken(ByVal sLine As String, ByRef i As Integer, ByVal cStop As Char) As String
        Dim sb As New System.Text.StringBuilder
        If i < sLine.Length AndAlso sLine(i) = """"c Then
            i = i + 1
            Do While i < sLine.Length AndAlso sLine(i) <> """"c
                If sLine(i) = "\"c Then i = i + 1
                If i < sLine.Length Then sb.Append(sLine(i))
                i = i + 1
            Loop
            i = i + 1
            Return sb.ToString
        End If
        Do While i < sLine.Length AndAlso sLine(i) <> cStop AndAlso sLine(i) <> "}"c
            sb.Append(sLine(i))
            i = i + 1
        Loop
        Return sb.ToString.Trim
    End Function

    ''' <summary>
    ''' Reads plain JSON ({"NAME": "value"}) and JFL lines ({NAME:"value"}) alike.
    ''' </summary>
    Private Function ParseJSONFields(ByVal sLine As String) As List(Of JSONField)
        Dim lFields As New List(Of JSONField)
        Dim i As Integer = sLine.IndexOf("{"c) + 1
        If i = 0 Then Return lFields
        Do
            Do While i < sLine.Length AndAlso Char.IsWhiteSpace(sLine(i))
                i = i + 1
            Loop
            If i >= sLine.Length OrElse sLine(i) = "}"c Then Exit Do
            Dim oField As New JSONField
            oField.Name = ReadJSONToken(sLine, i, ":"c)
            i = sLine.IndexOf(":"c, i) + 1
            If i = 0 Then Exit Do
            Do While i < sLine.Length AndAlso Char.IsWhiteSpace(sLine(i))
                i = i + 1
            Loop
            oField.ValueStart = i
            oField.Value = ReadJSONToken(sLine, i, ","c)
            oField.ValueEnd = i
            lFields.Add(oField)
            Do While i < sLine.Length AndAlso sLine(i) <> ","c AndAlso sLine(i) <> "}"c
                i = i + 1
            Loop
            i = i + 1
        Loop While i < sLine.Length AndAlso sLine(i - 1) = ","c
        Return lFields
    End Function

    Public Function ExtractJSONFieldNames(ByVal sLine As String) As List(Of String)
        Dim lNames As New List(Of String)
        For Each oField As JSONField In ParseJSONFields(sLine)
            lNames.Add(oField.Name)
        Next
        Return lNames
    End Function

    ''' <summary>
    ''' The value of sName, matched without regard to case; "" when the line lacks it.
    ''' </summary>
    Public Function ExtractJSONfield(ByVal sName As String, ByVal sLine As String) As String
        For Each oField As JSONField In ParseJSONFields(sLine)
            If String.Equals(oField.Name, sName, StringComparison.OrdinalIgnoreCase) Then Return oField.Value
        Next
        Return ""
    End Function

    ''' <summary>
    ''' Sets sName to sValue, or appends the field when the line lacks it.
    ''' </summary>
    Public Function ReplaceJSONfield(ByVal sName As String, ByVal sValue As String, ByVal sLine As String) As String
        Dim sQuoted As String = """" & sValue.Replace("\", "\\").Replace("""", "\""") & """"
        Dim lFields As List(Of JSONField) = ParseJSONFields(sLine)
        For Each oField As JSONField In lFields
            If String.Equals(oField.Name, sName, StringComparison.OrdinalIgnoreCase) Then
                Return sLine.Substring(0, oField.ValueStart) & sQuoted & sLine.Substring(oField.ValueEnd)
            End If
        Next
        Dim iEnd As Integer = sLine.LastIndexOf("}"c)
        Return sLine.Substring(0, iEnd) & If(lFields.Count = 0, "", ",") & sName & ":" & sQuoted & sLine.Substring(iEnd)
    End Function

    Public Function getCharCount(ByVal sText As String, ByVal sChar As String) As Integer
        Return sText.Length - sText.Replace(sChar, "").Length
    End Function

    ''' <summary>
    ''' The 0-based field iIndex of sText split on sSeparator; "" past the end.
    ''' </summary>
    Public Function getCSVField(ByVal iIndex As Integer, ByVal sText As String, ByVal sSeparator As String) As String
        Dim asFields As String() = sText.Split(New String() {sSeparator}, StringSplitOptions.None)
        If iIndex < asFields.Length Then Return asFields(iIndex)
        Return ""
    End Function

    ''' <summary>
    ''' The number at the start of that field ("12)..." gives 12); 0 when there is none.
    ''' </summary>
    Public Function getCSVFieldI(ByVal iIndex As Integer, ByVal sText As String, ByVal sSeparator As String) As Integer
        Return CInt(Val(getCSVField(iIndex, sText, sSeparator)))
    End Function

    Public Sub DeleteFile(ByVal sFile As String)
        If File.Exists(sFile) Then File.Delete(sFile)
    End Sub

    ''' <summary>
    ''' The files of sFolder whose names fit sPattern, without regard to case as on Windows.
    ''' </summary>
    Public Function MatchingFiles(ByVal sFolder As String, ByVal sPattern As String) As List(Of String)
        Dim lFiles As New List(Of String)
        If Directory.Exists(sFolder) = False Then Return lFiles
        For Each sFile As String In Directory.GetFiles(sFolder)
            If Path.GetFileName(sFile).ToLower Like sPattern.ToLower Then lFiles.Add(sFile)
        Next
        Return lFiles
    End Function

    Public Sub DeleteFiles(ByVal sFolder As String, ByVal sPattern As String)
        For Each sFile As String In MatchingFiles(sFolder, sPattern)
            File.Delete(sFile)
        Next
    End Sub

    Public Function GetFileCount(ByVal sFolder As String, ByVal sPattern As String) As Integer
        Return MatchingFiles(sFolder, sPattern).Count
    End Function

    Public Sub AppendToFile(ByVal sFile As String, ByVal sLine As String)
        File.AppendAllText(sFile, sLine & Environment.NewLine)
    End Sub

    ''' <summary>
    ''' The size in bytes; -1 when the file is missing.
    ''' </summary>
    Public Function GetFileLength(ByVal sFile As String) As Long
        If File.Exists(sFile) = False Then Return -1
        Return New FileInfo(sFile).Length
    End Function

    Public Sub CopyFile(ByVal sFrom As String, ByVal sTo As String)
        File.Copy(sFrom, sTo, True)
    End Sub

    Public Sub WriteCompleteFile(ByVal sFile As String, ByVal sText As String)
        File.WriteAllText(sFile, sText)
    End Sub

    Public Function ReadCompleteFile(ByVal sFile As String) As String
        If File.Exists(sFile) = False Then Return ""
        Return File.ReadAllText(sFile)
    End Function

    Public Function ReadAllLines(ByVal sFile As String) As List(Of String)
        Return New List(Of String)(File.ReadAllLines(sFile))
    End Function

    ''' <summary>
    ''' "yyyy-MM-dd" or "yyyy-MM-dd HH:mm:ss": no "." nor "=", as marker lines are split on both.
    ''' </summary>
    Public Function StandardDate(ByVal dDate As Date, ByVal bWithTime As Boolean) As String
        Return dDate.ToString(If(bWithTime, "yyyy-MM-dd HH:mm:ss", "yyyy-MM-dd"), CultureInfo.InvariantCulture)
    End Function

End Module
