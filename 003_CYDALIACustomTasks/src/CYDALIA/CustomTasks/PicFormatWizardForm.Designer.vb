Namespace CYDALIA.CustomTasks
Partial Public Class PicFormatWizardForm
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents lblPageNo As System.Windows.Forms.Label
    Friend WithEvents lblPanelTitle As System.Windows.Forms.Label
    Friend WithEvents picStepHeader As System.Windows.Forms.PictureBox
    Friend WithEvents lblOfPages As System.Windows.Forms.Label
    Friend WithEvents picSASLogo As System.Windows.Forms.PictureBox
    Friend WithEvents gboxControlArea As System.Windows.Forms.GroupBox
    Friend WithEvents btnHelp As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnFinish As System.Windows.Forms.Button
    Friend WithEvents btnNext As System.Windows.Forms.Button
    Friend WithEvents btnBack As System.Windows.Forms.Button
    Friend WithEvents chkPreviewCode As System.Windows.Forms.CheckBox
    '
    ' NOTE: The following Procedures are required by the Windows Form Designer
    ' It can be modified using the Windows Form Designer.
    ' Do not modify it using the code editor.
    '
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.picStepHeader = New System.Windows.Forms.PictureBox
        Me.lblPageNo = New System.Windows.Forms.Label
        Me.lblOfPages = New System.Windows.Forms.Label
        Me.lblPanelTitle = New System.Windows.Forms.Label
        Me.picSASLogo = New System.Windows.Forms.PictureBox
        Me.gboxControlArea = New System.Windows.Forms.GroupBox
        Me.btnHelp = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnFinish = New System.Windows.Forms.Button
        Me.btnNext = New System.Windows.Forms.Button
        Me.btnBack = New System.Windows.Forms.Button
        Me.chkPreviewCode = New System.Windows.Forms.CheckBox
        Me.SuspendLayout()
        '
        'picStepHeader
        '
        Me.picStepHeader.Anchor = (System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right)
        Me.picStepHeader.BackColor = System.Drawing.SystemColors.Window
        Me.picStepHeader.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.picStepHeader.Location = New System.Drawing.Point(-8, 0)
        Me.picStepHeader.Name = "picStepHeader"
        Me.picStepHeader.Size = New System.Drawing.Size(624, 56)
        Me.picStepHeader.TabIndex = 0
        Me.picStepHeader.TabStop = False
        '
        'lblPageNo
        '
        Me.lblPageNo.BackColor = System.Drawing.SystemColors.Window
        Me.lblPageNo.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPageNo.Location = New System.Drawing.Point(8, 16)
        Me.lblPageNo.Name = "lblPageNo"
        Me.lblPageNo.Size = New System.Drawing.Size(24, 24)
        Me.lblPageNo.TabIndex = 1
        Me.lblPageNo.Text = "1"
        Me.lblPageNo.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblOfPages
        '
        Me.lblOfPages.BackColor = System.Drawing.SystemColors.Window
        Me.lblOfPages.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblOfPages.Location = New System.Drawing.Point(32, 16)
        Me.lblOfPages.Name = "lblOfPages"
        Me.lblOfPages.Size = New System.Drawing.Size(40, 24)
        Me.lblOfPages.TabIndex = 2
        Me.lblOfPages.Text = "of 2"
        Me.lblOfPages.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblPanelTitle
        '
        Me.lblPanelTitle.Anchor = (System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right)
        Me.lblPanelTitle.BackColor = System.Drawing.SystemColors.Window
        Me.lblPanelTitle.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPanelTitle.Location = New System.Drawing.Point(80, 16)
        Me.lblPanelTitle.Name = "lblPanelTitle"
        Me.lblPanelTitle.Size = New System.Drawing.Size(392, 24)
        Me.lblPanelTitle.TabIndex = 3
        Me.lblPanelTitle.Text = "General Format Information"
        Me.lblPanelTitle.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'picSASLogo
        '
        Me.picSASLogo.Anchor = (System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right)
        Me.picSASLogo.BackColor = System.Drawing.SystemColors.Window
        Me.picSASLogo.Location = New System.Drawing.Point(512, 12)
        Me.picSASLogo.Name = "picSASLogo"
        Me.picSASLogo.Size = New System.Drawing.Size(80, 32)
        Me.picSASLogo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.picSASLogo.TabIndex = 4
        Me.picSASLogo.TabStop = False
        '
        'gboxControlArea
        '
        Me.gboxControlArea.Anchor = (System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right
        Me.gboxControlArea.Location = New System.Drawing.Point(0, 380)
        Me.gboxControlArea.Name = "gboxControlArea"
        Me.gboxControlArea.Size = New System.Drawing.Size(608, 8)
        Me.gboxControlArea.TabIndex = 6
        Me.gboxControlArea.TabStop = False
        '
        'btnHelp
        '
        Me.btnHelp.Anchor = (System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right)
        Me.btnHelp.Enabled = False
        Me.btnHelp.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnHelp.Location = New System.Drawing.Point(528, 400)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Size = New System.Drawing.Size(75, 24)
        Me.btnHelp.TabIndex = 12
        Me.btnHelp.Text = "Help"
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = (System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right)
        Me.btnCancel.CausesValidation = False
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel.Location = New System.Drawing.Point(448, 400)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 24)
        Me.btnCancel.TabIndex = 11
        Me.btnCancel.Text = "Cancel"
        '
        'btnFinish
        '
        Me.btnFinish.Anchor = (System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right)
        Me.btnFinish.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnFinish.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnFinish.Location = New System.Drawing.Point(368, 400)
        Me.btnFinish.Name = "btnFinish"
        Me.btnFinish.Size = New System.Drawing.Size(75, 24)
        Me.btnFinish.TabIndex = 10
        Me.btnFinish.Text = "&Finish"
        '
        'btnNext
        '
        Me.btnNext.Anchor = (System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right)
        Me.btnNext.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnNext.Location = New System.Drawing.Point(288, 400)
        Me.btnNext.Name = "btnNext"
        Me.btnNext.Size = New System.Drawing.Size(75, 24)
        Me.btnNext.TabIndex = 9
        Me.btnNext.Text = "&Next >"
        '
        'btnBack
        '
        Me.btnBack.Anchor = (System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right)
        Me.btnBack.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnBack.Location = New System.Drawing.Point(208, 400)
        Me.btnBack.Name = "btnBack"
        Me.btnBack.Size = New System.Drawing.Size(75, 24)
        Me.btnBack.TabIndex = 8
        Me.btnBack.Text = "< &Back"
        '
        'chkPreviewCode
        '
        Me.chkPreviewCode.Anchor = (System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left)
        Me.chkPreviewCode.Appearance = System.Windows.Forms.Appearance.Button
        Me.chkPreviewCode.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkPreviewCode.Location = New System.Drawing.Point(8, 400)
        Me.chkPreviewCode.Name = "chkPreviewCode"
        Me.chkPreviewCode.Size = New System.Drawing.Size(112, 24)
        Me.chkPreviewCode.TabIndex = 7
        Me.chkPreviewCode.Text = "Preview &Code"
        Me.chkPreviewCode.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'PicFormatWizardForm
        '
        Me.AcceptButton = Me.btnFinish
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(608, 438)
        Me.Controls.Add(Me.chkPreviewCode)
        Me.Controls.Add(Me.btnHelp)
        Me.Controls.Add(Me.gboxControlArea)
        Me.Controls.Add(Me.picSASLogo)
        Me.Controls.Add(Me.lblPanelTitle)
        Me.Controls.Add(Me.lblOfPages)
        Me.Controls.Add(Me.lblPageNo)
        Me.Controls.Add(Me.picStepHeader)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnFinish)
        Me.Controls.Add(Me.btnNext)
        Me.Controls.Add(Me.btnBack)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "PicFormatWizardForm"
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "PicFormatWizardForm"
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
End Namespace
