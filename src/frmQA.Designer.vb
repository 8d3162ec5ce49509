<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmQA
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
        Me.txtProgress = New System.Windows.Forms.TextBox()
        Me.label1 = New System.Windows.Forms.Label()
        Me.chkIgnoreMissing = New System.Windows.Forms.CheckBox()
        Me.SuspendLayout()
        '
        'txtProgress
        '
        Me.txtProgress.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtProgress.Location = New System.Drawing.Point(15, 26)
        Me.txtProgress.Multiline = True
        Me.txtProgress.Name = "txtProgress"
        Me.txtProgress.Size = New System.Drawing.Size(771, 538)
        Me.txtProgress.TabIndex = 0
        '
        'label1
        '
        Me.label1.AutoSize = True
        Me.label1.Location = New System.Drawing.Point(12, 10)
        Me.label1.Name = "label1"
        Me.label1.Size = New System.Drawing.Size(48, 13)
        Me.label1.TabIndex = 1
        Me.label1.Text = "Progress"
        '
        'chkIgnoreMissing
        '
        Me.chkIgnoreMissing.AutoSize = True
        Me.chkIgnoreMissing.Location = New System.Drawing.Point(657, 7)
        Me.chkIgnoreMissing.Name = "chkIgnoreMissing"
        Me.chkIgnoreMissing.Size = New System.Drawing.Size(129, 17)
        Me.chkIgnoreMissing.TabIndex = 2
        Me.chkIgnoreMissing.Text = "Ignore missing Photos"
        Me.chkIgnoreMissing.UseVisualStyleBackColor = True
        '
        'frmQA
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(800, 576)
        Me.Controls.Add(Me.chkIgnoreMissing)
        Me.Controls.Add(Me.label1)
        Me.Controls.Add(Me.txtProgress)
        Me.Name = "frmQA"
        Me.Text = "QA Analysis Report"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txtProgress As System.Windows.Forms.TextBox
    Friend WithEvents label1 As System.Windows.Forms.Label
    Friend WithEvents chkIgnoreMissing As System.Windows.Forms.CheckBox
End Class
