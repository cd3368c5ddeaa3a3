' Shows a help form that fills its rich text box from an embedded RTF resource and closes when
' Escape is released.
Imports System.Windows.Forms.RichTextBox
Imports System.IO

Namespace MergeData
Public Class MergeDataHelpForm2

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        Dim fs As System.IO.Stream

        ' The resource is looked up in whichever assembly called this constructor, not necessarily
        ' the assembly defining this form.
        fs = System.Reflection.Assembly.GetCallingAssembly.GetManifestResourceStream("CYDALIA.CustomTasks.MergeDataHelp.rtf")
        HelpRichTextBox.LoadFile(fs, RichTextBoxStreamType.RichText)
        fs.Close()


    End Sub

    Private Sub MergeDataHelpForm2_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyUp
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If
    End Sub
End Class
End Namespace
