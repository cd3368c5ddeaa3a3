Namespace CYDALIA.CustomTasks

    ''' <summary>
    ''' Shows the program the wizard would generate; the wizard keeps its text up to date.
    ''' </summary>
    Public Class CodePreviewForm
        Inherits System.Windows.Forms.Form

        Friend WithEvents txtCode As System.Windows.Forms.TextBox

        Public Sub New()
            MyBase.New()
            txtCode = New TextBox With {.Name = "txtCode", .Multiline = True, .ReadOnly = True, .ScrollBars = ScrollBars.Both,
                                        .WordWrap = False, .Dock = DockStyle.Fill, .Font = New Font(FontFamily.GenericMonospace, 9)}
            Controls.Add(txtCode)
            ClientSize = New Size(520, 300)
            ShowInTaskbar = False
            Name = "CodePreviewForm"
            Text = "Code Preview"
        End Sub
    End Class

End Namespace
