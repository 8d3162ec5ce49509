<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmOptions
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lnkSave = New System.Windows.Forms.LinkLabel()
        Me.txtTridentUser = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cboRoadName = New System.Windows.Forms.ComboBox()
        Me.txtRootPhotoFolder = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtCapRes = New System.Windows.Forms.TextBox()
        Me.cboWard = New System.Windows.Forms.ComboBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.txtPortalAccount = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.txtFinalImageLibrary = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.txtTown = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.chkServer = New System.Windows.Forms.CheckBox()
        Me.chkForceSnap = New System.Windows.Forms.CheckBox()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'lnkSave
        '
        Me.lnkSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lnkSave.AutoSize = True
        Me.lnkSave.Location = New System.Drawing.Point(401, 452)
        Me.lnkSave.Name = "lnkSave"
        Me.lnkSave.Size = New System.Drawing.Size(32, 13)
        Me.lnkSave.TabIndex = 4
        Me.lnkSave.TabStop = True
        Me.lnkSave.Text = "Save"
        '
        'txtTridentUser
        '
        Me.txtTridentUser.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtTridentUser.Location = New System.Drawing.Point(20, 24)
        Me.txtTridentUser.Name = "txtTridentUser"
        Me.txtTridentUser.Size = New System.Drawing.Size(90, 20)
        Me.txtTridentUser.TabIndex = 6
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(17, 8)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(102, 13)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "Current Trident User"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(17, 160)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(97, 13)
        Me.Label1.TabIndex = 7
        Me.Label1.Text = "Active Road Name"
        '
        'cboRoadName
        '
        Me.cboRoadName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboRoadName.FormattingEnabled = True
        Me.cboRoadName.Location = New System.Drawing.Point(20, 177)
        Me.cboRoadName.Name = "cboRoadName"
        Me.cboRoadName.Size = New System.Drawing.Size(418, 21)
        Me.cboRoadName.TabIndex = 8
        '
        'txtRootPhotoFolder
        '
        Me.txtRootPhotoFolder.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtRootPhotoFolder.Location = New System.Drawing.Point(20, 71)
        Me.txtRootPhotoFolder.Name = "txtRootPhotoFolder"
        Me.txtRootPhotoFolder.Size = New System.Drawing.Size(418, 20)
        Me.txtRootPhotoFolder.TabIndex = 10
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(17, 55)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(88, 13)
        Me.Label2.TabIndex = 9
        Me.Label2.Text = "Data Root Folder"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(17, 206)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(97, 13)
        Me.Label4.TabIndex = 11
        Me.Label4.Text = "Capture Resolution"
        '
        'txtCapRes
        '
        Me.txtCapRes.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtCapRes.Location = New System.Drawing.Point(20, 225)
        Me.txtCapRes.Name = "txtCapRes"
        Me.txtCapRes.Size = New System.Drawing.Size(90, 20)
        Me.txtCapRes.TabIndex = 12
        '
        'cboWard
        '
        Me.cboWard.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboWard.FormattingEnabled = True
        Me.cboWard.Location = New System.Drawing.Point(20, 127)
        Me.cboWard.Name = "cboWard"
        Me.cboWard.Size = New System.Drawing.Size(418, 21)
        Me.cboWard.TabIndex = 14
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(17, 110)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(66, 13)
        Me.Label5.TabIndex = 13
        Me.Label5.Text = "Active Ward"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label9)
        Me.GroupBox1.Controls.Add(Me.txtPortalAccount)
        Me.GroupBox1.Controls.Add(Me.Label8)
        Me.GroupBox1.Controls.Add(Me.txtFinalImageLibrary)
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Controls.Add(Me.txtTown)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.chkServer)
        Me.GroupBox1.Location = New System.Drawing.Point(5, 260)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(434, 177)
        Me.GroupBox1.TabIndex = 15
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Server Mode"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(14, 41)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(77, 13)
        Me.Label9.TabIndex = 17
        Me.Label9.Text = "Portal Account"
        '
        'txtPortalAccount
        '
        Me.txtPortalAccount.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtPortalAccount.Location = New System.Drawing.Point(15, 58)
        Me.txtPortalAccount.Name = "txtPortalAccount"
        Me.txtPortalAccount.Size = New System.Drawing.Size(141, 20)
        Me.txtPortalAccount.TabIndex = 16
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(12, 129)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(92, 13)
        Me.Label8.TabIndex = 15
        Me.Label8.Text = "Final ImageLibrary"
        '
        'txtFinalImageLibrary
        '
        Me.txtFinalImageLibrary.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtFinalImageLibrary.Location = New System.Drawing.Point(13, 146)
        Me.txtFinalImageLibrary.Name = "txtFinalImageLibrary"
        Me.txtFinalImageLibrary.Size = New System.Drawing.Size(411, 20)
        Me.txtFinalImageLibrary.TabIndex = 14
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(12, 86)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(69, 13)
        Me.Label7.TabIndex = 13
        Me.Label7.Text = "Town lookup"
        '
        'txtTown
        '
        Me.txtTown.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtTown.Location = New System.Drawing.Point(13, 103)
        Me.txtTown.Name = "txtTown"
        Me.txtTown.Size = New System.Drawing.Size(411, 20)
        Me.txtTown.TabIndex = 12
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(12, 43)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(0, 13)
        Me.Label6.TabIndex = 11
        '
        'chkServer
        '
        Me.chkServer.AutoSize = True
        Me.chkServer.Location = New System.Drawing.Point(15, 19)
        Me.chkServer.Name = "chkServer"
        Me.chkServer.Size = New System.Drawing.Size(120, 17)
        Me.chkServer.TabIndex = 0
        Me.chkServer.Text = "Server Mode Active"
        Me.chkServer.UseVisualStyleBackColor = True
        '
        'chkForceSnap
        '
        Me.chkForceSnap.AutoSize = True
        Me.chkForceSnap.Location = New System.Drawing.Point(127, 227)
        Me.chkForceSnap.Name = "chkForceSnap"
        Me.chkForceSnap.Size = New System.Drawing.Size(153, 17)
        Me.chkForceSnap.TabIndex = 16
        Me.chkForceSnap.Text = "Force Snap to be captured"
        Me.chkForceSnap.UseVisualStyleBackColor = True
        '
        'frmOptions
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(445, 474)
        Me.Controls.Add(Me.chkForceSnap)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.cboWard)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.txtCapRes)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.txtRootPhotoFolder)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.cboRoadName)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txtTridentUser)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.lnkSave)
        Me.Name = "frmOptions"
        Me.Text = "Options"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lnkSave As System.Windows.Forms.LinkLabel
    Friend WithEvents txtTridentUser As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cboRoadName As System.Windows.Forms.ComboBox
    Friend WithEvents txtRootPhotoFolder As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtCapRes As System.Windows.Forms.TextBox
    Friend WithEvents cboWard As System.Windows.Forms.ComboBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents chkServer As System.Windows.Forms.CheckBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents txtTown As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents txtFinalImageLibrary As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents txtPortalAccount As System.Windows.Forms.TextBox
    Friend WithEvents chkForceSnap As System.Windows.Forms.CheckBox
End Class
