''' <summary>
''' Edits and saves the program's ward, road, photo-folder and capture settings through pelritoUtils
''' config calls. On load, each control is filled from its stored setting. The ward list comes from
''' the subfolders of "Extraction Data Repository\Wards" under the root photo folder, and the road
''' list comes from the subfolders of the chosen ward. Selecting a ward reloads the roads. Saving
''' writes every control back, creates the road's Export folder and closes the form.
''' </summary>
Public Class frmOptions

    Private Sub lnkSave_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkSave.LinkClicked
        ' Each setting is written from the control's current text. An empty or unlisted ward or
        ' road is stored as it stands.
        pelritoUtils.SetConfigSetting("MXUSER", txtTridentUser.Text)
        pelritoUtils.SetConfigSetting("MXACTIVEWARD", cboWard.Text)
        pelritoUtils.SetConfigSetting("MXACTIVEROADNAME", cboRoadName.Text)
        pelritoUtils.SetConfigSetting("MXACTIVEPHOTOFOLDER", txtRootPhotoFolder.Text)
        pelritoUtils.SetConfigSetting("MXCAPRES", txtCapRes.Text)
        ' The ward and road are stored as one relative path, so ward "W1" and road "Main" become
        ' "W1\Main".
        pelritoUtils.SetConfigSetting("MXACTIVEROAD", cboWard.Text & "\" & cboRoadName.Text)
        ' Checkboxes are stored as "1" or "0". The load handler treats only "1" as checked.
        pelritoUtils.SetConfigSetting("CHKSERVERMODE", IIf(chkServer.Checked = True, "1", "0"))
        pelritoUtils.SetConfigSetting("TXTTOWNLOOKUP", txtTown.Text)
        pelritoUtils.SetConfigSetting("TXTFINALIMAGELIB", txtFinalImageLibrary.Text)
        pelritoUtils.SetConfigSetting("TXTPORTALACCOUNT", txtPortalAccount.Text)
        pelritoUtils.SetConfigSetting("CHKFORCESNAPCAPTURE", IIf(chkForceSnap.Checked = True, "1", "0"))

        Dim sActWD As String
        sActWD = txtRootPhotoFolder.Text & "\Extraction Data Repository\Wards\" & cboWard.Text & "\" & cboRoadName.Text
        ' CreateDirectory also creates any missing parent folders. With root "D:\Photos", ward
        ' "W1" and road "Main", it makes "D:\Photos\Extraction Data
        ' Repository\Wards\W1\Main\Export".
        System.IO.Directory.CreateDirectory(sActWD & "\Export")

        Me.Close()
    End Sub

    Private Sub LoadWards(ByVal sWardFolder As String)
        ' An empty root exits before Clear, so any existing ward items stay.
        If sWardFolder = "" Then Exit Sub

        sWardFolder = sWardFolder & "\Extraction Data Repository\Wards"

        ' A missing Wards folder leaves the list empty. Only the folder names are shown, not full
        ' paths.
        cboWard.Items.Clear()
        If System.IO.Directory.Exists(sWardFolder) = False Then
            Exit Sub
        End If

        Dim sWardsFolders() As String
        sWardsFolders = System.IO.Directory.GetDirectories(sWardFolder)
        For Each wf As String In sWardsFolders
            cboWard.Items.Add(System.IO.Path.GetFileName(wf))
        Next
    End Sub

    Private Sub LoadRoads(ByVal sWardFolder As String, ByVal sWard As String)
        ' Clearing comes first, so an empty root or ward, or a missing ward folder, leaves no
        ' roads.
        cboRoadName.Items.Clear()

        If sWardFolder = "" Then Exit Sub

        sWardFolder = sWardFolder & "\Extraction Data Repository\Wards"

        If sWard = "" Then Exit Sub

        If System.IO.Directory.Exists(sWardFolder & "\" & sWard) = False Then
            Exit Sub
        End If

        Dim sRoadFolders() As String
        sRoadFolders = System.IO.Directory.GetDirectories(sWardFolder & "\" & sWard)
        For Each rf As String In sRoadFolders
            cboRoadName.Items.Add(System.IO.Path.GetFileName(rf))
        Next
    End Sub

    Private Sub frmOptions_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        txtTridentUser.Text = pelritoUtils.GetConfigSetting("MXUSER")
        txtRootPhotoFolder.Text = pelritoUtils.GetConfigSetting("MXACTIVEPHOTOFOLDER")
        ' The root must be filled before wards load, and a ward must be selected before roads
        ' load. SetCombo's selection also fires cboWard_SelectedIndexChanged, which loads the
        ' roads once already.
        LoadWards(txtRootPhotoFolder.Text)
        SetCombo(cboWard, pelritoUtils.GetConfigSetting("MXACTIVEWARD"))
        LoadRoads(txtRootPhotoFolder.Text, cboWard.Text)
        SetCombo(cboRoadName, pelritoUtils.GetConfigSetting("MXACTIVEROADNAME"))
        txtCapRes.Text = pelritoUtils.GetConfigSetting("MXCAPRES")

        If pelritoUtils.GetConfigSetting("CHKSERVERMODE") = "1" Then
            chkServer.Checked = True
        Else
            chkServer.Checked = False
        End If

        If pelritoUtils.GetConfigSetting("CHKFORCESNAPCAPTURE") = "1" Then
            chkForceSnap.Checked = True
        Else
            chkForceSnap.Checked = False
        End If

        txtTown.Text = pelritoUtils.GetConfigSetting("TXTTOWNLOOKUP")
        txtFinalImageLibrary.Text = pelritoUtils.GetConfigSetting("TXTFINALIMAGELIB")
        txtPortalAccount.Text = pelritoUtils.GetConfigSetting("TXTPORTALACCOUNT")

    End Sub

    ''' <summary>
    ''' Matching is exact and case-sensitive. No match leaves the selection unchanged, and with
    ''' duplicates the last match wins because the loop continues.
    ''' </summary>
    Private Sub SetCombo(ByVal cbo As System.Windows.Forms.ComboBox, ByVal sVal As String)
        For i As Integer = 0 To cbo.Items.Count - 1
            If cbo.Items.Item(i).ToString() = sVal Then
                cbo.SelectedIndex = i
            End If
        Next
    End Sub

    Private Sub cboRoadName_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboRoadName.SelectedIndexChanged

    End Sub

    Private Sub cboWard_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboWard.SelectedIndexChanged
        ' The road list is rebuilt from the current root text, so the previous road selection is
        ' lost.
        LoadRoads(txtRootPhotoFolder.Text, cboWard.Text)
    End Sub
End Class
