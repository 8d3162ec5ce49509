''' <summary>
''' valviTro.exe started as the README says, with an argument /NAME.
''' </summary>
Public Class StartTests

    ''' <summary>
    ''' Runs valviTro.exe with sArgument;
    ''' True when it ends by itself, without error, within iSeconds.
    ''' </summary>
    Private Function RunsToEnd(ByVal sArgument As String, ByVal iSeconds As Integer) As Boolean
        Dim sExe As String = Path.Combine(getAppPath(), "valviTro.exe")
        Dim oStart As New ProcessStartInfo("mono", """" & sExe & """ " & sArgument) With {.UseShellExecute = False}
        Using oRun As Process = Process.Start(oStart)
            If oRun.WaitForExit(iSeconds * 1000) Then Return oRun.ExitCode = 0
            oRun.Kill()
            Return False
        End Using
    End Function

    Private Function WriteMiniconfig(ByVal sJSON As String) As String
        Dim sName As String = "test-" & Guid.NewGuid.ToString("N")
        Directory.CreateDirectory(Path.Combine(getAppPath(), "miniconfigs"))
        File.WriteAllText(Path.Combine(getAppPath(), "miniconfigs", sName), sJSON)
        Return sName
    End Function

    <Fact>
    Public Sub MiniconfigIsLoadedAndServerModeClosesAfterItsAutorun()
        Dim sRoot As String = FreshRoot()
        Dim sName As String = WriteMiniconfig("{" & Environment.NewLine &
            "  ""MXUSER"": ""surveyor 7""," & Environment.NewLine &
            "  ""MXACTIVEPHOTOFOLDER"": """ & sRoot & """," & Environment.NewLine &
            "  ""CHKSERVERMODE"": ""1""" & Environment.NewLine & "}")

        Assert.True(RunsToEnd("/" & sName, 60))

        Assert.Equal("surveyor 7", GetConfigSetting("MXUSER"))
        Assert.Equal(sRoot, GetConfigSetting("MXACTIVEPHOTOFOLDER"))
        ' The autorun's full run writes the situation report before the program closes.
        Assert.True(File.Exists(Path.Combine(sRoot, "CurrentSituationReport.txt")))
    End Sub

    <Fact>
    Public Sub NameWithoutMiniconfigClosesAtOnce()
        FreshRoot()
        SetConfigSetting("MXUSER", "unchanged")

        Assert.True(RunsToEnd("/no-such-miniconfig", 8))

        Assert.Equal("unchanged", GetConfigSetting("MXUSER"))
    End Sub

End Class
