<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSnapServer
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
        Me.lstWards = New System.Windows.Forms.ListBox()
        Me.lstRoads = New System.Windows.Forms.ListBox()
        Me.lnkRunAll = New System.Windows.Forms.LinkLabel()
        Me.lstProcessing = New System.Windows.Forms.ListBox()
        Me.lnkSetup = New System.Windows.Forms.LinkLabel()
        Me.lnkRunSingleWard = New System.Windows.Forms.LinkLabel()
        Me.lnkCopyPhotos = New System.Windows.Forms.LinkLabel()
        Me.TimerAutorun = New System.Windows.Forms.Timer(Me.components)
        Me.lnkAbortAuto = New System.Windows.Forms.LinkLabel()
        Me.lblProcessing = New System.Windows.Forms.Label()
        Me.chkProcessNotReady = New System.Windows.Forms.CheckBox()
        Me.SuspendLayout()
        '
        'lstWards
        '
        Me.lstWards.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lstWards.FormattingEnabled = True
        Me.lstWards.Location = New System.Drawing.Point(15, 32)
        Me.lstWards.Name = "lstWards"
        Me.lstWards.Size = New System.Drawing.Size(141, 329)
        Me.lstWards.TabIndex = 0
        '
        'lstRoads
        '
        Me.lstRoads.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lstRoads.FormattingEnabled = True
        Me.lstRoads.Location = New System.Drawing.Point(162, 32)
        Me.lstRoads.Name = "lstRoads"
        Me.lstRoads.Size = New System.Drawing.Size(329, 329)
        Me.lstRoads.TabIndex = 1
        '
        'lnkRunAll
        '
        Me.lnkRunAll.AutoSize = True
        Me.lnkRunAll.Location = New System.Drawing.Point(116, 367)
        Me.lnkRunAll.Name = "lnkRunAll"
        Me.lnkRunAll.Size = New System.Drawing.Size(83, 13)
        Me.lnkRunAll.TabIndex = 2
        Me.lnkRunAll.TabStop = True
        Me.lnkRunAll.Text = "Run ALL Wards"
        '
        'lstProcessing
        '
        Me.lstProcessing.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lstProcessing.FormattingEnabled = True
        Me.lstProcessing.Location = New System.Drawing.Point(497, 32)
        Me.lstProcessing.Name = "lstProcessing"
        Me.lstProcessing.Size = New System.Drawing.Size(227, 329)
        Me.lstProcessing.TabIndex = 3
        '
        'lnkSetup
        '
        Me.lnkSetup.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lnkSetup.AutoSize = True
        Me.lnkSetup.Location = New System.Drawing.Point(689, 367)
        Me.lnkSetup.Name = "lnkSetup"
        Me.lnkSetup.Size = New System.Drawing.Size(35, 13)
        Me.lnkSetup.TabIndex = 4
        Me.lnkSetup.TabStop = True
        Me.lnkSetup.Text = "Setup"
        '
        'lnkRunSingleWard
        '
        Me.lnkRunSingleWard.AutoSize = True
        Me.lnkRunSingleWard.Location = New System.Drawing.Point(12, 367)
        Me.lnkRunSingleWard.Name = "lnkRunSingleWard"
        Me.lnkRunSingleWard.Size = New System.Drawing.Size(88, 13)
        Me.lnkRunSingleWard.TabIndex = 5
        Me.lnkRunSingleWard.TabStop = True
        Me.lnkRunSingleWard.Text = "Run Single Ward"
        '
        'lnkCopyPhotos
        '
        Me.lnkCopyPhotos.AutoSize = True
        Me.lnkCopyPhotos.Location = New System.Drawing.Point(219, 367)
        Me.lnkCopyPhotos.Name = "lnkCopyPhotos"
        Me.lnkCopyPhotos.Size = New System.Drawing.Size(117, 13)
        Me.lnkCopyPhotos.TabIndex = 6
        Me.lnkCopyPhotos.TabStop = True
        Me.lnkCopyPhotos.Text = "Copy Photos To Library"
        '
        'TimerAutorun
        '
        Me.TimerAutorun.Interval = 1000
        '
        'lnkAbortAuto
        '
        Me.lnkAbortAuto.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lnkAbortAuto.AutoSize = True
        Me.lnkAbortAuto.Location = New System.Drawing.Point(573, 367)
        Me.lnkAbortAuto.Name = "lnkAbortAuto"
        Me.lnkAbortAuto.Size = New System.Drawing.Size(98, 13)
        Me.lnkAbortAuto.TabIndex = 7
        Me.lnkAbortAuto.TabStop = True
        Me.lnkAbortAuto.Text = "Abort Autorun in 10"
        '
        'lblProcessing
        '
        Me.lblProcessing.AutoSize = True
        Me.lblProcessing.Location = New System.Drawing.Point(12, 9)
        Me.lblProcessing.Name = "lblProcessing"
        Me.lblProcessing.Size = New System.Drawing.Size(71, 13)
        Me.lblProcessing.TabIndex = 8
        Me.lblProcessing.Text = "<Processing>"
        '
        'chkProcessNotReady
        '
        Me.chkProcessNotReady.AutoSize = True
        Me.chkProcessNotReady.Location = New System.Drawing.Point(570, 12)
        Me.chkProcessNotReady.Name = "chkProcessNotReady"
        Me.chkProcessNotReady.Size = New System.Drawing.Size(154, 17)
        Me.chkProcessNotReady.TabIndex = 9
        Me.chkProcessNotReady.Text = "Process Not Ready Streets"
        Me.chkProcessNotReady.UseVisualStyleBackColor = True
        '
        'frmSnapServer
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(736, 399)
        Me.Controls.Add(Me.chkProcessNotReady)
        Me.Controls.Add(Me.lblProcessing)
        Me.Controls.Add(Me.lnkAbortAuto)
        Me.Controls.Add(Me.lnkCopyPhotos)
        Me.Controls.Add(Me.lnkRunSingleWard)
        Me.Controls.Add(Me.lnkSetup)
        Me.Controls.Add(Me.lstProcessing)
        Me.Controls.Add(Me.lnkRunAll)
        Me.Controls.Add(Me.lstRoads)
        Me.Controls.Add(Me.lstWards)
        Me.Name = "frmSnapServer"
        Me.Text = "frmSnapServer"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lstWards As System.Windows.Forms.ListBox
    Friend WithEvents lstRoads As System.Windows.Forms.ListBox
    Friend WithEvents lnkRunAll As System.Windows.Forms.LinkLabel
    Friend WithEvents lstProcessing As System.Windows.Forms.ListBox
    Friend WithEvents lnkSetup As System.Windows.Forms.LinkLabel
    Friend WithEvents lnkRunSingleWard As System.Windows.Forms.LinkLabel
    Friend WithEvents lnkCopyPhotos As System.Windows.Forms.LinkLabel
    Friend WithEvents TimerAutorun As System.Windows.Forms.Timer
    Friend WithEvents lnkAbortAuto As System.Windows.Forms.LinkLabel
    Friend WithEvents lblProcessing As System.Windows.Forms.Label
    Friend WithEvents chkProcessNotReady As System.Windows.Forms.CheckBox
End Class
