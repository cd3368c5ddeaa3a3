Namespace MergeData
Partial Class MergeDataHelpForm2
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Private WithEvents HelpRichTextBox As System.Windows.Forms.RichTextBox
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(MergeDataHelpForm2))
        Me.HelpRichTextBox = New System.Windows.Forms.RichTextBox
        Me.SuspendLayout()
        '
        'HelpRichTextBox
        '
        Me.HelpRichTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.HelpRichTextBox.CausesValidation = False
        Me.HelpRichTextBox.Location = New System.Drawing.Point(0, 0)
        Me.HelpRichTextBox.Name = "HelpRichTextBox"
        Me.HelpRichTextBox.ReadOnly = True
        Me.HelpRichTextBox.Size = New System.Drawing.Size(691, 544)
        Me.HelpRichTextBox.TabIndex = 0
        Me.HelpRichTextBox.Text = ""
        '
        'MergeDataHelpForm2
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(692, 562)
        Me.Controls.Add(Me.HelpRichTextBox)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(300, 300)
        Me.KeyPreview = True
        Me.Name = "MergeDataHelpForm2"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "MergeData Help"
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
End Namespace
