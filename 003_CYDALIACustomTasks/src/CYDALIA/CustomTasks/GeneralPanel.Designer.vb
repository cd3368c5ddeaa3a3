Namespace CYDALIA.CustomTasks
Partial Class GeneralPanel
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents lblFormatName As System.Windows.Forms.Label
    Friend WithEvents gboxWidths As System.Windows.Forms.GroupBox
    Friend WithEvents lblDefaultWidth As System.Windows.Forms.Label
    Friend WithEvents lblMinimumWidth As System.Windows.Forms.Label
    Friend WithEvents lblMaximumWidth As System.Windows.Forms.Label
    Public WithEvents txtFormatName As System.Windows.Forms.TextBox
    Public WithEvents txtDefaultWidth As System.Windows.Forms.TextBox
    Public WithEvents txtMinimumWidth As System.Windows.Forms.TextBox
    Public WithEvents txtMaximumWidth As System.Windows.Forms.TextBox
    Friend WithEvents chkUseDefaultWidth As System.Windows.Forms.CheckBox
    Friend WithEvents chkUseMinimumWidth As System.Windows.Forms.CheckBox
    Friend WithEvents chkUseMaximumWidth As System.Windows.Forms.CheckBox
    Friend WithEvents gboxFormatLocation As System.Windows.Forms.GroupBox
    Friend WithEvents lblServer As System.Windows.Forms.Label
    Friend WithEvents combServer As System.Windows.Forms.ComboBox
    Friend WithEvents lblLibrary As System.Windows.Forms.Label
    Friend WithEvents combLibrary As System.Windows.Forms.ComboBox
    Friend WithEvents combPictureType As System.Windows.Forms.ComboBox
    Friend WithEvents lblPictureType As System.Windows.Forms.Label
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.lblFormatName = New System.Windows.Forms.Label
        Me.txtFormatName = New System.Windows.Forms.TextBox
        Me.gboxWidths = New System.Windows.Forms.GroupBox
        Me.chkUseDefaultWidth = New System.Windows.Forms.CheckBox
        Me.txtDefaultWidth = New System.Windows.Forms.TextBox
        Me.lblDefaultWidth = New System.Windows.Forms.Label
        Me.lblMinimumWidth = New System.Windows.Forms.Label
        Me.txtMinimumWidth = New System.Windows.Forms.TextBox
        Me.lblMaximumWidth = New System.Windows.Forms.Label
        Me.txtMaximumWidth = New System.Windows.Forms.TextBox
        Me.chkUseMinimumWidth = New System.Windows.Forms.CheckBox
        Me.chkUseMaximumWidth = New System.Windows.Forms.CheckBox
        Me.gboxFormatLocation = New System.Windows.Forms.GroupBox
        Me.combLibrary = New System.Windows.Forms.ComboBox
        Me.lblLibrary = New System.Windows.Forms.Label
        Me.combServer = New System.Windows.Forms.ComboBox
        Me.lblServer = New System.Windows.Forms.Label
        Me.lblPictureType = New System.Windows.Forms.Label
        Me.combPictureType = New System.Windows.Forms.ComboBox
        Me.gboxWidths.SuspendLayout()
        Me.gboxFormatLocation.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblFormatName
        '
        Me.lblFormatName.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblFormatName.Location = New System.Drawing.Point(8, 6)
        Me.lblFormatName.Name = "lblFormatName"
        Me.lblFormatName.Size = New System.Drawing.Size(120, 16)
        Me.lblFormatName.TabIndex = 0
        Me.lblFormatName.Text = "F&ormat name:"
        '
        'txtFormatName
        '
        Me.txtFormatName.Location = New System.Drawing.Point(136, 4)
        Me.txtFormatName.Name = "txtFormatName"
        Me.txtFormatName.Size = New System.Drawing.Size(192, 20)
        Me.txtFormatName.TabIndex = 1
        Me.txtFormatName.Text = ""
        '
        'gboxWidths
        '
        Me.gboxWidths.Controls.Add(Me.chkUseDefaultWidth)
        Me.gboxWidths.Controls.Add(Me.txtDefaultWidth)
        Me.gboxWidths.Controls.Add(Me.lblDefaultWidth)
        Me.gboxWidths.Controls.Add(Me.lblMinimumWidth)
        Me.gboxWidths.Controls.Add(Me.txtMinimumWidth)
        Me.gboxWidths.Controls.Add(Me.lblMaximumWidth)
        Me.gboxWidths.Controls.Add(Me.txtMaximumWidth)
        Me.gboxWidths.Controls.Add(Me.chkUseMinimumWidth)
        Me.gboxWidths.Controls.Add(Me.chkUseMaximumWidth)
        Me.gboxWidths.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.gboxWidths.Location = New System.Drawing.Point(8, 56)
        Me.gboxWidths.Name = "gboxWidths"
        Me.gboxWidths.Size = New System.Drawing.Size(376, 176)
        Me.gboxWidths.TabIndex = 2
        Me.gboxWidths.TabStop = False
        Me.gboxWidths.Text = "Width values"
        '
        'chkUseDefaultWidth
        '
        Me.chkUseDefaultWidth.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkUseDefaultWidth.Location = New System.Drawing.Point(16, 24)
        Me.chkUseDefaultWidth.Name = "chkUseDefaultWidth"
        Me.chkUseDefaultWidth.Size = New System.Drawing.Size(352, 16)
        Me.chkUseDefaultWidth.TabIndex = 0
        Me.chkUseDefaultWidth.Text = "Specify a d&efault width to use if none is supplied"
        '
        'txtDefaultWidth
        '
        Me.txtDefaultWidth.Enabled = False
        Me.txtDefaultWidth.Location = New System.Drawing.Point(128, 46)
        Me.txtDefaultWidth.Name = "txtDefaultWidth"
        Me.txtDefaultWidth.Size = New System.Drawing.Size(80, 20)
        Me.txtDefaultWidth.TabIndex = 2
        Me.txtDefaultWidth.Text = ""
        '
        'lblDefaultWidth
        '
        Me.lblDefaultWidth.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblDefaultWidth.Location = New System.Drawing.Point(32, 48)
        Me.lblDefaultWidth.Name = "lblDefaultWidth"
        Me.lblDefaultWidth.Size = New System.Drawing.Size(96, 16)
        Me.lblDefaultWidth.TabIndex = 1
        Me.lblDefaultWidth.Text = "&Default:"
        '
        'lblMinimumWidth
        '
        Me.lblMinimumWidth.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblMinimumWidth.Location = New System.Drawing.Point(32, 96)
        Me.lblMinimumWidth.Name = "lblMinimumWidth"
        Me.lblMinimumWidth.Size = New System.Drawing.Size(96, 16)
        Me.lblMinimumWidth.TabIndex = 4
        Me.lblMinimumWidth.Text = "&Minimum:"
        '
        'txtMinimumWidth
        '
        Me.txtMinimumWidth.Enabled = False
        Me.txtMinimumWidth.Location = New System.Drawing.Point(128, 94)
        Me.txtMinimumWidth.Name = "txtMinimumWidth"
        Me.txtMinimumWidth.Size = New System.Drawing.Size(80, 20)
        Me.txtMinimumWidth.TabIndex = 5
        Me.txtMinimumWidth.Text = ""
        '
        'lblMaximumWidth
        '
        Me.lblMaximumWidth.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblMaximumWidth.Location = New System.Drawing.Point(32, 144)
        Me.lblMaximumWidth.Name = "lblMaximumWidth"
        Me.lblMaximumWidth.Size = New System.Drawing.Size(96, 16)
        Me.lblMaximumWidth.TabIndex = 7
        Me.lblMaximumWidth.Text = "Ma&ximum:"
        '
        'txtMaximumWidth
        '
        Me.txtMaximumWidth.Enabled = False
        Me.txtMaximumWidth.Location = New System.Drawing.Point(128, 142)
        Me.txtMaximumWidth.Name = "txtMaximumWidth"
        Me.txtMaximumWidth.Size = New System.Drawing.Size(80, 20)
        Me.txtMaximumWidth.TabIndex = 8
        Me.txtMaximumWidth.Text = ""
        '
        'chkUseMinimumWidth
        '
        Me.chkUseMinimumWidth.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkUseMinimumWidth.Location = New System.Drawing.Point(16, 72)
        Me.chkUseMinimumWidth.Name = "chkUseMinimumWidth"
        Me.chkUseMinimumWidth.Size = New System.Drawing.Size(352, 16)
        Me.chkUseMinimumWidth.TabIndex = 3
        Me.chkUseMinimumWidth.Text = "Specify a minim&um width value"
        '
        'chkUseMaximumWidth
        '
        Me.chkUseMaximumWidth.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkUseMaximumWidth.Location = New System.Drawing.Point(16, 120)
        Me.chkUseMaximumWidth.Name = "chkUseMaximumWidth"
        Me.chkUseMaximumWidth.Size = New System.Drawing.Size(352, 16)
        Me.chkUseMaximumWidth.TabIndex = 6
        Me.chkUseMaximumWidth.Text = "Specify a m&aximum width value"
        '
        'gboxFormatLocation
        '
        Me.gboxFormatLocation.Controls.Add(Me.combLibrary)
        Me.gboxFormatLocation.Controls.Add(Me.lblLibrary)
        Me.gboxFormatLocation.Controls.Add(Me.combServer)
        Me.gboxFormatLocation.Controls.Add(Me.lblServer)
        Me.gboxFormatLocation.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.gboxFormatLocation.Location = New System.Drawing.Point(8, 240)
        Me.gboxFormatLocation.Name = "gboxFormatLocation"
        Me.gboxFormatLocation.Size = New System.Drawing.Size(376, 80)
        Me.gboxFormatLocation.TabIndex = 3
        Me.gboxFormatLocation.TabStop = False
        Me.gboxFormatLocation.Text = "Location to store format"
        '
        'combLibrary
        '
        Me.combLibrary.Location = New System.Drawing.Point(128, 50)
        Me.combLibrary.Name = "combLibrary"
        Me.combLibrary.Size = New System.Drawing.Size(192, 21)
        Me.combLibrary.TabIndex = 3
        '
        'lblLibrary
        '
        Me.lblLibrary.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblLibrary.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblLibrary.Location = New System.Drawing.Point(16, 52)
        Me.lblLibrary.Name = "lblLibrary"
        Me.lblLibrary.Size = New System.Drawing.Size(112, 16)
        Me.lblLibrary.TabIndex = 2
        Me.lblLibrary.Text = "&Library:"
        '
        'combServer
        '
        Me.combServer.Location = New System.Drawing.Point(128, 22)
        Me.combServer.Name = "combServer"
        Me.combServer.Size = New System.Drawing.Size(192, 21)
        Me.combServer.TabIndex = 1
        '
        'lblServer
        '
        Me.lblServer.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblServer.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblServer.Location = New System.Drawing.Point(16, 24)
        Me.lblServer.Name = "lblServer"
        Me.lblServer.Size = New System.Drawing.Size(112, 16)
        Me.lblServer.TabIndex = 0
        Me.lblServer.Text = "&Server:"
        '
        'lblPictureType
        '
        Me.lblPictureType.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblPictureType.Location = New System.Drawing.Point(8, 30)
        Me.lblPictureType.Name = "lblPictureType"
        Me.lblPictureType.Size = New System.Drawing.Size(120, 16)
        Me.lblPictureType.TabIndex = 4
        Me.lblPictureType.Text = "Picture &type:"
        '
        'combPictureType
        '
        Me.combPictureType.Items.AddRange(New Object() {"Numeric", "Date", "Time", "DateTime"})
        Me.combPictureType.Location = New System.Drawing.Point(136, 28)
        Me.combPictureType.Name = "combPictureType"
        Me.combPictureType.Size = New System.Drawing.Size(192, 21)
        Me.combPictureType.TabIndex = 5
        '
        'GeneralPanel
        '
        Me.Controls.Add(Me.combPictureType)
        Me.Controls.Add(Me.lblPictureType)
        Me.Controls.Add(Me.gboxFormatLocation)
        Me.Controls.Add(Me.gboxWidths)
        Me.Controls.Add(Me.txtFormatName)
        Me.Controls.Add(Me.lblFormatName)
        Me.Name = "GeneralPanel"
        Me.Size = New System.Drawing.Size(608, 328)
        Me.Tag = "Type"
        Me.gboxWidths.ResumeLayout(False)
        Me.gboxFormatLocation.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
