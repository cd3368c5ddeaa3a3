' A two-page wizard dialog hosts a general-settings panel and a range/mask definition panel, shows
' one at a time, and can open a floating window of generated code. The constructor places both
' panels in the band between the step header and the control group box, then opens page 1. The
' CurrentPage setter is the single place that switches panels, titles and Back/Next state, and the
' buttons step through it. Parameter changes raised by either panel regenerate the preview text
' through PicFormat.BuildSASCode and recheck Finish. Picture type, server name and default width
' flow from panel 1 to panel 2, while Consumer, GeneralParams and DefinitionParams are relayed to
' the panels.
Namespace CYDALIA.CustomTasks
Partial Public Class PicFormatWizardForm

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Icon and logo come from embedded resources looked up by manifest name, so a name that
        ' doesn't match an embedded resource makes construction fail.
        Me.Icon = New Drawing.Icon(System.Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream("CYDALIA.CustomTasks.PicFormat.ico"))
        Me.picSASLogo.Image = New System.Drawing.Bitmap(System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream("CYDALIA.CustomTasks.SASLogo.bmp"))

        '_Panel1
        _Panel1 = New GeneralPanel
        _Panel1.Name = "_Panel1"
        ' Each panel fills the area from just under the step header down to the top of
        ' gboxControlArea, and the four-sided anchor keeps that fit when the form resizes.
        _Panel1.Location = New Point(0, picStepHeader.Top + picStepHeader.Height)
        _Panel1.Size = New Size(Me.ClientSize.Width, Me.gboxControlArea.Top - _Panel1.Location.Y)
        _Panel1.Anchor = AnchorStyles.Bottom Or AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        _Panel1.Visible = False
        ' _Consumer is still Nothing here, so the Consumer setter is what later hands the real
        ' consumer to both panels.
        _Panel1.Consumer = _Consumer
        _Panel1.TabIndex = 5

        '_Panel2
        _Panel2 = New DefinitionPanel
        _Panel2.Name = "_Panel2"
        _Panel2.Location = New Point(0, picStepHeader.Top + picStepHeader.Height)
        ' The height uses _Panel1's Y, which equals _Panel2's because both start directly below
        ' the header.
        _Panel2.Size = New Size(Me.ClientSize.Width, Me.gboxControlArea.Top - _Panel1.Location.Y)
        _Panel2.Anchor = AnchorStyles.Bottom Or AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        _Panel2.Visible = False
        _Panel2.Consumer = _Consumer
        _Panel2.TabIndex = 5

        Me.Controls.Add(_Panel1)
        Me.Controls.Add(_Panel2)

        ' Because _CurrentPage starts at 0, the setter skips the hide step and only shows panel 1,
        ' sets the title and page label, and disables Back.
        Me.CurrentPage = 1  ' Sets the wizard to the first tab when it is displayed
    End Sub

    Private WithEvents _Panel1 As GeneralPanel = Nothing
    Private WithEvents _Panel2 As DefinitionPanel = Nothing
    Private WithEvents _CodePreviewForm As CodePreviewForm = Nothing

    Private Const _TotalPages As Integer = 2
    ''' <summary>
    ''' 0 means no page has been shown yet, and valid pages run from 1 to _TotalPages.
    ''' </summary>
    Private _CurrentPage As Integer = 0
    Private _CodePreviewVisible As Boolean = False


    Private _Consumer As SAS.Shared.AddIns.ISASTaskConsumer
    Public Property Consumer() As SAS.Shared.AddIns.ISASTaskConsumer
        Get
            Return _Consumer
        End Get
        Set(ByVal Value As SAS.Shared.AddIns.ISASTaskConsumer)
            _Consumer = Value
            ' Forwarding keeps both panels on the same consumer as the form whenever it is
            ' reassigned.
            If Not _Panel1 Is Nothing Then _Panel1.Consumer = _Consumer
            If Not _Panel2 Is Nothing Then _Panel2.Consumer = _Consumer
        End Set
    End Property

    ''' <summary>
    ''' These parameter properties read and write the panels directly, and the form keeps no
    ''' parameter fields of its own.
    ''' </summary>
    Public Property GeneralParams() As GeneralParameters
        Get
            Return _Panel1.GeneralParams
        End Get
        Set(ByVal Value As GeneralParameters)
            _Panel1.GeneralParams = Value
            ' Panel 2 receives the new picture type at once, without waiting for a
            ' PictureTypeChanged event from panel 1.
            _Panel2.PictureType = Value.PictureType
        End Set
    End Property

    Public Property DefinitionParams() As DefinitionParameters
        Get
            Return _Panel2.DefinitionParams
        End Get
        Set(ByVal Value As DefinitionParameters)
            _Panel2.DefinitionParams = Value
        End Set
    End Property

    Public Property CurrentPage() As Integer
        Get
            Return _CurrentPage
        End Get
        Set(ByVal Value As Integer)
            ' For example, setting 3 throws here before any panel is hidden, so the display stays
            ' unchanged.
            If Value < 1 Or Value > _TotalPages Then Throw New ArgumentOutOfRangeException("CurrentPage", Value, "An attempt was made to change to an invalid Wizard page number.")
            'Else, clean up the interface
            If _CurrentPage >= 1 And _CurrentPage <= _TotalPages Then
                Select Case _CurrentPage
                    Case 1
                        _Panel1.Visible = False
                    Case 2
                        _Panel2.Visible = False
                    Case Else
                        Throw New System.Exception("An unexpected number of Wizard panels exist.")
                End Select
            End If

            Select Case Value
                Case 1
                    _Panel1.Visible = True
                    Me.lblPanelTitle.Text = "General Format Information"
                Case 2
                    _Panel2.Visible = True
                    Me.lblPanelTitle.Text = "Define Ranges and Masks"
                Case Else
                    Throw New System.Exception("An unexpected number of Wizard panels exist.")
            End Select

            Me.lblPageNo.Text = Value.ToString
            _CurrentPage = Value
            ' On page 1 only Next is enabled, and on page 2 only Back is enabled.
            Me.btnBack.Enabled = Not (_CurrentPage = 1)
            Me.btnNext.Enabled = Not (_CurrentPage = _TotalPages)
        End Set
    End Property

#Region "UI Event Handlers"

    Private Sub btnBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBack.Click
        ' The bounds check avoids the setter's exception even if the handler runs at an edge page.
        If _CurrentPage > 1 Then CurrentPage = _CurrentPage - 1
    End Sub

    Private Sub btnNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNext.Click
        If _CurrentPage < _TotalPages Then CurrentPage = _CurrentPage + 1
    End Sub

    Private Sub chkPreviewCode_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPreviewCode.CheckedChanged
        If chkPreviewCode.Checked Then
            ' The preview form is created on first check and reused while the box stays checked;
            ' unchecking clears it, so the next check builds a fresh one.
            If _CodePreviewForm Is Nothing Then
                _CodePreviewForm = New CodePreviewForm
            End If
            ' Code is generated from both pages' current parameters, and the caret is put at the
            ' start with nothing selected.
            _CodePreviewForm.txtCode.Text = PicFormat.BuildSASCode(Me.GeneralParams, Me.DefinitionParams)
            _CodePreviewForm.txtCode.SelectionStart = 0
            _CodePreviewForm.txtCode.SelectionLength = 0
            _CodePreviewForm.TopMost = True
            _CodePreviewForm.Show()
        Else
            If Not _CodePreviewForm Is Nothing Then
                ' Close raises the preview's Closing event, which sets Checked to False again.
                ' Because the box is already unchecked, no second CheckedChanged follows.
                _CodePreviewForm.Close()
                _CodePreviewForm = Nothing
            End If
        End If
    End Sub
    Private Sub _CodePreviewForm_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles _CodePreviewForm.Closing
        ' Set the check box to be unchecked, this will also handle disposing the form as is done in chkPreviewCode_CheckedChanged
        chkPreviewCode.Checked = False
    End Sub

#End Region

#Region "Sub Panel Event Handlers"

    Private Sub _Panel1_ParametersUpdated(ByVal sender As Object, ByVal ea As System.EventArgs) Handles _Panel1.ParametersUpdated
        ' The text is refreshed only while the preview is open, so hidden changes cost nothing
        ' until the box is checked again.
        If chkPreviewCode.Checked AndAlso Not _CodePreviewForm Is Nothing Then
            _CodePreviewForm.txtCode.Text = PicFormat.BuildSASCode(Me.GeneralParams, Me.DefinitionParams)
            _CodePreviewForm.txtCode.SelectionStart = 0
            _CodePreviewForm.txtCode.SelectionLength = 0
        End If
        ' Finish is enabled only when both panels report they can run, and And evaluates both
        ' sides every time.
        Me.btnFinish.Enabled = _Panel1.IsAbleToBeRun And _Panel2.IsAbleToBeRun
    End Sub
    Private Sub _Panel2_ParametersUpdated(ByVal sender As Object, ByVal ea As System.EventArgs) Handles _Panel2.ParametersUpdated
        If chkPreviewCode.Checked AndAlso Not _CodePreviewForm Is Nothing Then
            _CodePreviewForm.txtCode.Text = PicFormat.BuildSASCode(Me.GeneralParams, Me.DefinitionParams)
            _CodePreviewForm.txtCode.SelectionStart = 0
            _CodePreviewForm.txtCode.SelectionLength = 0
        End If
        Me.btnFinish.Enabled = _Panel1.IsAbleToBeRun And _Panel2.IsAbleToBeRun
    End Sub

    ' Propogate changes in the picture type from panel 1 to panel 2
    Private Sub _Panel1_PictureTypeChanged(ByVal sender As Object, ByVal newType As Integer) Handles _Panel1.PictureTypeChanged
        _Panel2.PictureType = newType
    End Sub
    Private Sub _Panel1_ServerNameChanged(ByVal sender As Object, ByVal newServerName As String) Handles _Panel1.ServerNameChanged
        ' Server name and default width are relayed the same way as picture type, so panel 2 works
        ' from panel 1's settings.
        _Panel2.ServerName = newServerName
    End Sub
    Private Sub _Panel1_DefaultWidthChanged(ByVal sender As Object, ByVal newDefaultWidth As Integer) Handles _Panel1.DefaultWidthChanged
        _Panel2.DefaultWidth = newDefaultWidth
    End Sub

    'Close the preview of code window when the dialog closes
    Protected Overrides Sub OnClosing(ByVal e As System.ComponentModel.CancelEventArgs)
        ' Closing the preview first unchecks chkPreviewCode through its Closing handler, and that
        ' handler path clears the reference as well as this line does.
        If Not _CodePreviewForm Is Nothing Then
            _CodePreviewForm.Close()
            _CodePreviewForm = Nothing
        End If
    End Sub

#End Region


End Class
End Namespace
