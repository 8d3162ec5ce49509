Imports System.Reflection
Imports NetTopologySuite.Features
Imports NetTopologySuite.Geometries
Imports NetTopologySuite.IO.Esri

' The forms share the settings file, the clipboard and one X display: one test at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' What the tests share: fresh settings and folders, shapefiles made for the purpose, clicks, and
''' answers to the program's modal dialogs.
''' </summary>
Public Module TestSupport

    ''' <summary>
    ''' Answers armed and not yet used; each test starts with none, so none answers another test.
    ''' </summary>
    Private ReadOnly _lArmed As New List(Of Timer)

    ''' <summary>
    ''' Points the settings at a new empty folder and returns a new empty root folder.
    ''' </summary>
    Public Function FreshRoot() As String
        For Each oTimer As Timer In _lArmed
            oTimer.Dispose()
        Next
        _lArmed.Clear()
        Dim sTemp As String = Path.Combine(Path.GetTempPath(), "valviTro.Tests", Guid.NewGuid.ToString("N"))
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", Path.Combine(sTemp, "config"))
        Directory.CreateDirectory(Path.Combine(sTemp, "root"))
        Return Path.Combine(sTemp, "root")
    End Function

    ''' <summary>
    ''' The road's Export folder under the root, created.
    ''' </summary>
    Public Function ExportFolder(ByVal sRoot As String, ByVal sWard As String, ByVal sRoad As String) As String
        Dim sFolder As String = Path.Combine(sRoot, "Extraction Data Repository", "Wards", sWard, sRoad, "Export")
        Directory.CreateDirectory(sFolder)
        Return sFolder
    End Function

    ''' <summary>
    ''' Writes name.shp, .shx and .dbf, in lower case as GIS tools write them, a point per row;
    ''' each row is field names and values in turn.
    ''' </summary>
    Public Sub WriteShapefile(ByVal sFolder As String, ByVal sName As String, ByVal ParamArray aRows As String()())
        Dim lFeatures As New List(Of IFeature)
        For i As Integer = 0 To aRows.Length - 1
            Dim oAttributes As New AttributesTable
            For j As Integer = 0 To aRows(i).Length - 1 Step 2
                oAttributes.Add(aRows(i)(j), aRows(i)(j + 1))
            Next
            lFeatures.Add(New Feature(New Point(10 + i, 20), oAttributes))
        Next
        Dim sBase As String = Path.Combine(sFolder, sName)
        Shapefile.WriteAllFeatures(lFeatures, sBase & ".shp")
        File.Delete(sBase & ".cpg")
    End Sub

    ''' <summary>
    ''' Calls a control's protected OnEvent method, as a click or key press on it would.
    ''' </summary>
    Public Sub Raise(ByVal oControl As Control, ByVal sOnEvent As String, ByVal oArgs As EventArgs)
        oControl.GetType().GetMethod(sOnEvent, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(oControl, {oArgs})
    End Sub

    Public Sub ClickLink(ByVal oLink As LinkLabel)
        Raise(oLink, "OnLinkClicked", New LinkLabelLinkClickedEventArgs(oLink.Links(0)))
    End Sub

    ''' <summary>
    ''' The message of a MessageBox form; its Text is only the caption.
    ''' </summary>
    Public Function MessageOf(ByVal oForm As Form) As String
        Return CStr(oForm.GetType().GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(oForm))
    End Function

    ''' <summary>
    ''' Hands the next form that opens to oAnswer, from a timer that runs inside the program's modal
    ''' loop; the test checks what oAnswer saw once the program goes on. Armed for a dialog that
    ''' should not come, it keeps a faulty program from waiting for ever.
    ''' </summary>
    Public Sub AnswerNextDialog(ByVal oAnswer As Action(Of Form))
        Dim lOpen As List(Of Form) = Application.OpenForms.Cast(Of Form).ToList
        Dim oTimer As New Timer With {.Interval = 100}
        AddHandler oTimer.Tick,
            Sub()
                For Each oForm As Form In Application.OpenForms.Cast(Of Form).ToList
                    If oForm.Visible AndAlso Not lOpen.Contains(oForm) Then
                        oTimer.Stop()
                        oAnswer(oForm)
                        Exit For
                    End If
                Next
            End Sub
        oTimer.Start()
        _lArmed.Add(oTimer)
    End Sub

    ''' <summary>
    ''' Closes the next MessageBox with oResult and adds its message to lMessages.
    ''' </summary>
    Public Sub AnswerNextMessage(ByVal oResult As DialogResult, ByVal lMessages As List(Of String))
        AnswerNextDialog(Sub(oForm)
                             lMessages.Add(MessageOf(oForm))
                             oForm.DialogResult = oResult
                         End Sub)
    End Sub

    ''' <summary>
    ''' Keeps the forms live until bDone holds or dSeconds pass.
    ''' </summary>
    Public Function WaitFor(ByVal bDone As Func(Of Boolean), ByVal dSeconds As Double) As Boolean
        Dim dEnd As Date = Date.Now.AddSeconds(dSeconds)
        Do Until bDone() OrElse Date.Now > dEnd
            pauseForSecs(0.05)
        Loop
        Return bDone()
    End Function

End Module
