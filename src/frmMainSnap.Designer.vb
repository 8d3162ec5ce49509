<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMainSnap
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
    Me.components = New System.ComponentModel.Container()
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMainSnap))
    Me.btnCapture = New System.Windows.Forms.Button()
    Me.lnkConfig = New System.Windows.Forms.LinkLabel()
    Me.btnNewFoid = New System.Windows.Forms.Button()
    Me.timerClearFoid = New System.Windows.Forms.Timer(Me.components)
    Me.myNotifyIcon = New System.Windows.Forms.NotifyIcon(Me.components)
    Me.btnPathManagement = New System.Windows.Forms.Button()
    Me.btnSetup = New System.Windows.Forms.Button()
    Me.MyContextMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
    Me.PathToActiveRoadCentreLineToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.PathToL3DTemplatesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.PathToSupplementarySHPsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.PathToActiveRoadExportFolderToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.QACheckActiveRoadToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.SetupToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.timerHotKey = New System.Windows.Forms.Timer(Me.components)
    Me.Label1 = New System.Windows.Forms.Label()
    Me.timerClose = New System.Windows.Forms.Timer(Me.components)
    Me.MyContextMenu.SuspendLayout()
    Me.SuspendLayout()
    '
    'btnCapture
    '
    Me.btnCapture.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
    Me.btnCapture.FlatStyle = System.Windows.Forms.FlatStyle.Flat
    Me.btnCapture.Location = New System.Drawing.Point(106, 2)
    Me.btnCapture.Name = "btnCapture"
    Me.btnCapture.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.btnCapture.Size = New System.Drawing.Size(95, 48)
    Me.btnCapture.TabIndex = 0
    Me.btnCapture.Text = "Screen Capture"
    Me.btnCapture.UseVisualStyleBackColor = False
    '
    'lnkConfig
    '
    Me.lnkConfig.AutoSize = True
    Me.lnkConfig.LinkColor = System.Drawing.Color.White
    Me.lnkConfig.Location = New System.Drawing.Point(306, 65)
    Me.lnkConfig.Name = "lnkConfig"
    Me.lnkConfig.Size = New System.Drawing.Size(52, 13)
    Me.lnkConfig.TabIndex = 2
    Me.lnkConfig.TabStop = True
    Me.lnkConfig.Text = "Configure"
    Me.lnkConfig.Visible = False
    '
    'btnNewFoid
    '
    Me.btnNewFoid.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
    Me.btnNewFoid.FlatStyle = System.Windows.Forms.FlatStyle.Flat
    Me.btnNewFoid.Location = New System.Drawing.Point(5, 2)
    Me.btnNewFoid.Name = "btnNewFoid"
    Me.btnNewFoid.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.btnNewFoid.Size = New System.Drawing.Size(95, 48)
    Me.btnNewFoid.TabIndex = 3
    Me.btnNewFoid.Text = "Generate New FOID"
    Me.btnNewFoid.UseVisualStyleBackColor = False
    '
    'timerClearFoid
    '
    Me.timerClearFoid.Interval = 5000
    '
    'myNotifyIcon
    '
    Me.myNotifyIcon.Icon = CType(resources.GetObject("myNotifyIcon.Icon"), System.Drawing.Icon)
    Me.myNotifyIcon.Text = "myNotifyIcon"
    Me.myNotifyIcon.Visible = True
    '
    'btnPathManagement
    '
    Me.btnPathManagement.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
    Me.btnPathManagement.FlatStyle = System.Windows.Forms.FlatStyle.Flat
    Me.btnPathManagement.Location = New System.Drawing.Point(207, 2)
    Me.btnPathManagement.Name = "btnPathManagement"
    Me.btnPathManagement.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.btnPathManagement.Size = New System.Drawing.Size(99, 48)
    Me.btnPathManagement.TabIndex = 4
    Me.btnPathManagement.Text = "Path Management"
    Me.btnPathManagement.UseVisualStyleBackColor = False
    '
    'btnSetup
    '
    Me.btnSetup.BackColor = System.Drawing.Color.LightGray
    Me.btnSetup.FlatStyle = System.Windows.Forms.FlatStyle.Flat
    Me.btnSetup.Location = New System.Drawing.Point(325, 58)
    Me.btnSetup.Name = "btnSetup"
    Me.btnSetup.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.btnSetup.Size = New System.Drawing.Size(46, 48)
    Me.btnSetup.TabIndex = 5
    Me.btnSetup.Text = "Setup"
    Me.btnSetup.UseVisualStyleBackColor = False
    Me.btnSetup.Visible = False
    '
    'MyContextMenu
    '
    Me.MyContextMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PathToActiveRoadCentreLineToolStripMenuItem, Me.PathToL3DTemplatesToolStripMenuItem, Me.PathToSupplementarySHPsToolStripMenuItem, Me.PathToActiveRoadExportFolderToolStripMenuItem, Me.QACheckActiveRoadToolStripMenuItem, Me.SetupToolStripMenuItem})
    Me.MyContextMenu.Name = "MyContextMenu"
    Me.MyContextMenu.ShowImageMargin = False
    Me.MyContextMenu.ShowItemToolTips = False
    Me.MyContextMenu.Size = New System.Drawing.Size(226, 136)
    '
    'PathToActiveRoadCentreLineToolStripMenuItem
    '
    Me.PathToActiveRoadCentreLineToolStripMenuItem.Name = "PathToActiveRoadCentreLineToolStripMenuItem"
    Me.PathToActiveRoadCentreLineToolStripMenuItem.Size = New System.Drawing.Size(225, 22)
    Me.PathToActiveRoadCentreLineToolStripMenuItem.Text = "Path to Active Road Centre Line"
    '
    'PathToL3DTemplatesToolStripMenuItem
    '
    Me.PathToL3DTemplatesToolStripMenuItem.Name = "PathToL3DTemplatesToolStripMenuItem"
    Me.PathToL3DTemplatesToolStripMenuItem.Size = New System.Drawing.Size(225, 22)
    Me.PathToL3DTemplatesToolStripMenuItem.Text = "Path to L3D Templates "
    '
    'PathToSupplementarySHPsToolStripMenuItem
    '
    Me.PathToSupplementarySHPsToolStripMenuItem.Name = "PathToSupplementarySHPsToolStripMenuItem"
    Me.PathToSupplementarySHPsToolStripMenuItem.Size = New System.Drawing.Size(225, 22)
    Me.PathToSupplementarySHPsToolStripMenuItem.Text = "Path To Supplementry SHPs"
    '
    'PathToActiveRoadExportFolderToolStripMenuItem
    '
    Me.PathToActiveRoadExportFolderToolStripMenuItem.Name = "PathToActiveRoadExportFolderToolStripMenuItem"
    Me.PathToActiveRoadExportFolderToolStripMenuItem.Size = New System.Drawing.Size(225, 22)
    Me.PathToActiveRoadExportFolderToolStripMenuItem.Text = "Path to Active Road Export Folder"
    '
    'QACheckActiveRoadToolStripMenuItem
    '
    Me.QACheckActiveRoadToolStripMenuItem.Name = "QACheckActiveRoadToolStripMenuItem"
    Me.QACheckActiveRoadToolStripMenuItem.Size = New System.Drawing.Size(225, 22)
    Me.QACheckActiveRoadToolStripMenuItem.Text = "QA Check Active Road"
    '
    'SetupToolStripMenuItem
    '
    Me.SetupToolStripMenuItem.Name = "SetupToolStripMenuItem"
    Me.SetupToolStripMenuItem.Size = New System.Drawing.Size(225, 22)
    Me.SetupToolStripMenuItem.Text = "Setup"
    '
    'timerHotKey
    '
    Me.timerHotKey.Interval = 10
    '
    'Label1
    '
    Me.Label1.AutoSize = True
    Me.Label1.ForeColor = System.Drawing.Color.LightGray
    Me.Label1.Location = New System.Drawing.Point(6, 51)
    Me.Label1.Name = "Label1"
    Me.Label1.Size = New System.Drawing.Size(72, 13)
    Me.Label1.TabIndex = 6
    Me.Label1.Text = "Snap App 1.7"
    '
    'timerClose
    '
    '
    'frmMainSnap
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.BackColor = System.Drawing.Color.Gray
    Me.ClientSize = New System.Drawing.Size(311, 68)
    Me.Controls.Add(Me.Label1)
    Me.Controls.Add(Me.btnPathManagement)
    Me.Controls.Add(Me.btnNewFoid)
    Me.Controls.Add(Me.btnSetup)
    Me.Controls.Add(Me.lnkConfig)
    Me.Controls.Add(Me.btnCapture)
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
    Me.Name = "frmMainSnap"
    Me.Opacity = 0.8R
    Me.Text = "K-Snap"
    Me.TopMost = True
    Me.MyContextMenu.ResumeLayout(False)
    Me.ResumeLayout(False)
    Me.PerformLayout()

  End Sub
  Friend WithEvents btnCapture As System.Windows.Forms.Button
  Friend WithEvents lnkConfig As System.Windows.Forms.LinkLabel
  Friend WithEvents btnNewFoid As System.Windows.Forms.Button
  Friend WithEvents timerClearFoid As System.Windows.Forms.Timer
  Friend WithEvents myNotifyIcon As System.Windows.Forms.NotifyIcon
  Friend WithEvents btnPathManagement As System.Windows.Forms.Button
  Friend WithEvents btnSetup As System.Windows.Forms.Button
  Friend WithEvents MyContextMenu As System.Windows.Forms.ContextMenuStrip
  Friend WithEvents PathToL3DTemplatesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents PathToActiveRoadCentreLineToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents PathToSupplementarySHPsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents SetupToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents timerHotKey As System.Windows.Forms.Timer
  Friend WithEvents PathToActiveRoadExportFolderToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents QACheckActiveRoadToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents Label1 As System.Windows.Forms.Label
  Friend WithEvents timerClose As System.Windows.Forms.Timer

End Class
