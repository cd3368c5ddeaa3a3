Option Strict On
Option Explicit On 

Imports System
Imports System.Drawing
Imports System.ComponentModel
Imports System.Windows.Forms

#Region "Example Namespace"
#End Region

#Region "Form Class"
Public Class ClassicHatForm
    Inherits System.Windows.Forms.Form
    Public HatSize As Integer = 5

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Private Sub ClassicHatForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        txtSize.Text = HatSize.ToString()
    End Sub

    Private Sub txtSize_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtSize.TextChanged
        Try
            ' Runs on every keystroke; text that fails to parse keeps the last valid number, so OK
            ' can return a value other than the one shown.
            Me.HatSize = Convert.ToInt32(txtSize.Text)
        Catch
            'Ignore the exception, they've not typed in a valid int yet.
        End Try
    End Sub
End Class
#End Region
