Option Strict On

Imports System.Text.RegularExpressions
Imports SAS
Imports SAS.Shared.AddIns
Imports System.ComponentModel

Namespace CYDALIA.CustomTasks
''' <summary>
''' This panel collects the general settings of a picture format. Every accepted change raises
''' ParametersUpdated so the host task can refresh its state.
''' </summary>
Public Class GeneralPanel

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

        'Supply some explicit values to initially get the panel started
        combPictureType.SelectedIndex = 0
        txtFormatName.Text = String.Empty
        txtDefaultWidth.Text = String.Empty
        ' The field initializers have already run, so the boxes start at 1 and 40 even though they
        ' stay disabled until ticked.
        txtMinimumWidth.Text = _MinimumWidth.ToString
        txtMaximumWidth.Text = _MaximumWidth.ToString
    End Sub

    'Event handler for the chkUseDefaultWidth checkbox
    'This will enable / disable the default width textbox control
    'and will populate with the value of the DefaultWidth constant if the user 
    'clicks the checkbox. 
    Private Sub chkUseDefaultWidth_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles chkUseDefaultWidth.CheckedChanged

        txtDefaultWidth.Enabled = chkUseDefaultWidth.Checked

        If chkUseDefaultWidth.Checked Then
            ' Ticking the box restores the last accepted default, which is 12 before any entry.
            txtDefaultWidth.Text = _DefaultWidth.ToString
        Else
            ' The text is cleared, but _DefaultWidth keeps its last accepted value for the next
            ' time the box is ticked.
            txtDefaultWidth.Text = String.Empty
        End If

        'Raise a ParametersUpdated event 
        RaiseEvent ParametersUpdated(Me, EventArgs.Empty)

    End Sub

    'Event handler for the chkUseMinimumWidth checkbox.
    'This will enable/disable the minimum width textbox control
    ' and will populate with the value of the MinimumWidth constant if the user 
    'clicks the checkbox. 
    Private Sub chkUseMinimumWidth_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles chkUseMinimumWidth.CheckedChanged

        txtMinimumWidth.Enabled = chkUseMinimumWidth.Checked

        If chkUseMinimumWidth.Checked Then
            txtMinimumWidth.Text = _MinimumWidth.ToString
        Else
            ' Only the text shows the lowest width of 1. _MinimumWidth keeps its last accepted
            ' value, and GeneralParams still returns it.
            txtMinimumWidth.Text = 1.ToString
        End If

        'Raise a ParametersUpdated event
        RaiseEvent ParametersUpdated(Me, EventArgs.Empty)

    End Sub

    'Event handler for the chkUseMaximumWidth checkbox
    'This will enable/disable the maximum width textbox control
    ' and will populate with the value of the MaximumWidth constant if the user 
    'clicks the checkbox. 
    Private Sub chkUseMaximumWidth_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles chkUseMaximumWidth.CheckedChanged

        txtMaximumWidth.Enabled = chkUseMaximumWidth.Checked

        If chkUseMaximumWidth.Checked Then
            txtMaximumWidth.Text = _MaximumWidth.ToString
        Else
            ' Only the text shows the highest width of 40. _MaximumWidth keeps its last accepted
            ' value.
            txtMaximumWidth.Text = MAXIMUM_WidthValue.ToString
        End If

        'Raise a ParametersUpdated event
        RaiseEvent ParametersUpdated(Me, EventArgs.Empty)

    End Sub

    'Event handler for the Server combobox 
    'This will set the _ServerName value, call the LoadLibraries function, 
    'raise a ParametersUpdated event and raise a ServerNameChanged event 
    'This is one way to handle a dependent dropdown list of values
    '(i.e., choosing a server name changes the list of available library names) 
    Private Sub combServer_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles combServer.SelectedIndexChanged

        ' SelectedItem is Nothing when no server is selected, and LoadLibraries then queries with
        ' that value.
        _ServerName = CType(combServer.SelectedItem, String)

        'The server has changed - need to load libraries and display them
        LoadLibraries()

        'Raise a ParametersUpdated event
        RaiseEvent ParametersUpdated(Me, EventArgs.Empty)

        'Raise a ServerNameChanged event, passing in the _ServerName value
        RaiseEvent ServerNameChanged(Me, _ServerName)

    End Sub

    'Event handler for the Library combobox
    'This will set the _LibraryName value (as long as it's not String.Empty,
    'the logic for "no libraries found on this server") and raise a 
    'ParametersUpdated event
    Private Sub combLibrary_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles combLibrary.SelectedIndexChanged

        Dim newSelLib As String

        newSelLib = CType(combLibrary.SelectedItem, String)

        If newSelLib = String.Empty Then
            ' CType(Nothing, String) compared with String.Empty is True in Visual Basic. So an
            ' empty selection and no selection both fall back to WORK.
            _LibraryName = "WORK"
        Else
            _LibraryName = newSelLib
        End If
        'Raise a ParametersUpdated event
        RaiseEvent ParametersUpdated(Me, EventArgs.Empty)

    End Sub

    'Event handler for the Picture Type combobox
    '(Numeric, Date, Time or Datetime)
    'This will raise a PictureTypeChanged event and a ParametersUpdated event 
    Private Sub combPictureType_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles combPictureType.SelectedIndexChanged

        'Raise a PictureTypeChanged event
        RaiseEvent PictureTypeChanged(Me, combPictureType.SelectedIndex)

        'Raise a ParametersUpdated event
        RaiseEvent ParametersUpdated(Me, EventArgs.Empty)

    End Sub

    'Overridden OnLoad method.
    'This makes sure you have a valid consumer object and calls the 
    'LoadServers method passing in the assigned server name. 
    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        ' Consumer must be assigned before the panel is shown, because server and library lists
        ' come only from it.
        If _Consumer Is Nothing Then
            Throw New Exception("A valid Consumer is required at the time the form is displayed." & vbCrLf & _
                "The consumer's value is currently Nothing.")
        End If

        ' This reselects the consumer's assigned server when it is listed, replacing any
        ' _ServerName set earlier.
        LoadServers(_Consumer.AssignedServer.Trim)

        MyBase.OnLoad(e)
    End Sub

    'Event handler for the Format Name text box.
    'This will attempt to validate the textbox value against the naming convention rules. 
    'It will enforce both length and syntactic conventions. If found invalid, the user 
    'is presented with a message box explaining the naming rules for formats.
    Private Sub txtFormatName_Validating(ByVal sender As Object, ByVal e As CancelEventArgs) _
        Handles txtFormatName.Validating

        'The regular expression for validating the format name is:
        '      ^[A-Za-z_]([A-Za-z0-9_]{0,30}[A-Za-z_])?$
        '
        'To break it down:
        '    ^               Match at very beginning of the string
        '    [A-Za-z_]       First character must be a letter or underscore
        '    (...)?          Optional group for the remaining characters
        '    [A-Za-z0-9_]    Inner characters must be letters, numbers or underscores
        '    {0,30}          Inner characters occur at least 0 and no more than 30 times
        '    [A-Za-z_]       Final character must be a letter or underscore
        '    $               Match now at very end of the string and terminate

        'Check the format name against the naming convention if the textbox contains a value
        Dim _formatName As String = txtFormatName.Text.Trim

        ' A blank name passes validation so focus can leave the box. IsAbleToBeRun still reports
        ' False until a name is entered.
        If Not _formatName = String.Empty Then

            ' "A" matches because the trailing group is optional. "A1" fails because the last
            ' character cannot be a digit, and 33 characters fail on length. Both upper and lower
            ' case letters pass.
            If Not System.Text.RegularExpressions.Regex.IsMatch(_formatName, _
                "^[A-Za-z_]([A-Za-z0-9_]{0,30}[A-Za-z_])?$") Then
                ' Cancel keeps focus in the text box, and Exit Sub skips ParametersUpdated so
                ' listeners see only accepted names.
                e.Cancel = True
                MessageBox.Show(Me, "The format name is not valid. It must meet the following criteria:" & _
                    vbCrLf & "    * 1 to 32 characters in length" & _
                    vbCrLf & "    * The first character must be ""A"" to ""Z"" or an underscore" & _
                    vbCrLf & "    * The last character must be ""A"" to ""Z"" or an underscore" & _
                    vbCrLf & "    * All other characters may be ""A"" to ""Z"", ""0"" to ""9"" or " & _
                    "an underscore", _
                    "Format Name Error", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            Else
                e.Cancel = False
            End If
        Else
            e.Cancel = False
        End If

        'Raise a ParametersUpdated event
        RaiseEvent ParametersUpdated(Me, EventArgs.Empty)

    End Sub

    'Event handler for the DefaultWidth textbox
    'This will attempt to validate the textbox value against the defined range of accepted 
    'values for the property. It will also make sure that the value is within the allowable 
    'range when taken in context with the current minimum and maximum width settings. If 
    'the contents are not valid, the user will be presented with a message to help guide 
    'them toward a valid value. If invalid, the cancel property is set to 'true' to keep
    'focus on the textbox. Otherwise, it will populate the _DefaultWidth value,
    'raise a ParametersUpdated event and raise a DefaultWidthChanged event
    Private Sub txtDefaultWidth_Validating(ByVal sender As Object, ByVal e As CancelEventArgs) _
        Handles txtDefaultWidth.Validating

        Dim tmpDefaultWidth As Integer

        Dim txtVal As String = txtDefaultWidth.Text.Trim

        'Check for a valid integer within the defined default range
        If Not System.Text.RegularExpressions.Regex.IsMatch(txtVal, "^\d+[+-]?$|^[+-]?\d+$") Then
            e.Cancel = True
            MessageBox.Show(Me, "The default width value is not valid." & vbCrLf & _
                "It must be an integer value within the range " & 1.ToString & " to " & _
                MAXIMUM_WidthValue.ToString & ".", "Default Width Error", _
                MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        ' Text such as "+05" passes the pattern and parses to 5, "5-" to -5; a number too large for
        ' an Integer becomes 0. Both are then out of range.
        If Not Integer.TryParse(txtVal, Globalization.NumberStyles.Integer Or Globalization.NumberStyles.AllowTrailingSign, Globalization.CultureInfo.InvariantCulture, tmpDefaultWidth) Then tmpDefaultWidth = 0

        If tmpDefaultWidth < 1 Or tmpDefaultWidth > MAXIMUM_WidthValue Then
            e.Cancel = True
            MessageBox.Show(Me, "The default width value is not valid." & vbCrLf & _
                "It must be an integer value within the range " & 1.ToString & " to " & _
                MAXIMUM_WidthValue.ToString & ".", "Default Width Error", _
                MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        'Check to see if the current minimum/maximum width check boxes are checked,
        'and if so, check the value against the specified minimum/maximum width values
        If (chkUseMinimumWidth.Checked And tmpDefaultWidth < _MinimumWidth) Or _
            (chkUseMaximumWidth.Checked And tmpDefaultWidth > _MaximumWidth) Then
            ' Each bound is checked only when its checkbox is ticked. With the minimum ticked at
            ' 5, a default of 3 is rejected; with it unticked, any value from 1 to 40 passes.
            e.Cancel = True
            MessageBox.Show(Me, "The default width value is not valid." & vbCrLf & _
                "Its value must be greater than or equal to the Minimum width and" & _
                vbCrLf & "less than or equal to the Maximum width values.", _
                "Default Width Error", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        'Populate _DefaultWidth
        e.Cancel = False
        ' The field changes only after every check passes, so a rejected entry never reaches
        ' GeneralParams.
        _DefaultWidth = tmpDefaultWidth

        'Raise a ParametersUpdated event
        RaiseEvent ParametersUpdated(Me, EventArgs.Empty)

        'Raise a DefaultWidthChanged event and pass it the _DefaultWidth value
        RaiseEvent DefaultWidthChanged(Me, _DefaultWidth)


    End Sub

    'Event handler for the MinimumWidth textbox
    'This will attempt to validate the textbox value against the defined range of accepted 
    'values for the property. It will also make sure that the value is within the allowable 
    'range when taken in context with the current default and maximum width settings. If 
    'the contents are not valid, the user will be presented with a message to help guide 
    'them toward a valid value. If invalid, the cancel property is set to 'true' to keep
    'focus on the textbox. Otherwise, it will populate the _MinimumWidth value
    'and raise a ParametersUpdated event. 
    Private Sub txtMinimumWidth_Validating(ByVal sender As Object, ByVal e As CancelEventArgs) _
        Handles txtMinimumWidth.Validating

        Dim tmpMinimumWidth As Integer

        Dim txtVal As String = txtMinimumWidth.Text.Trim

        'Check for a valid integer within the defined minimum range
        If Not System.Text.RegularExpressions.Regex.IsMatch(txtVal, "^\d+[+-]?$|^[+-]?\d+$") Then
            e.Cancel = True
            MessageBox.Show(Me, "The minimum width value is not valid." & vbCrLf & _
                "It must be an integer value within the range " & 1.ToString & " to " & _
                MAXIMUM_WidthValue.ToString & ".", "Minimum Width Error", _
                MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        If Not Integer.TryParse(txtVal, Globalization.NumberStyles.Integer Or Globalization.NumberStyles.AllowTrailingSign, Globalization.CultureInfo.InvariantCulture, tmpMinimumWidth) Then tmpMinimumWidth = 0

        If tmpMinimumWidth < 1 Or tmpMinimumWidth > MAXIMUM_WidthValue Then
            e.Cancel = True
            MessageBox.Show(Me, "The minimum width value is not valid." & vbCrLf & _
                "It must be an integer value within the range " & 1.ToString & " to " & _
                 MAXIMUM_WidthValue.ToString & ".", "Minimum Width Error", _
                MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        'Check to see if the default width / maximum width check boxes are checked
        'and if so, check the value against the specified default/maximum width values
        If (chkUseDefaultWidth.Checked And tmpMinimumWidth > _DefaultWidth) Or _
            (chkUseMaximumWidth.Checked And tmpMinimumWidth > _MaximumWidth) Then
            ' The minimum is compared with the default only when the default is ticked. With the
            ' default unticked, a minimum above the stored _DefaultWidth is accepted.
            e.Cancel = True
            MessageBox.Show(Me, "The minimum width value is not valid." & vbCrLf & _
                "Its value must be less than or equal to both the Default width and" & _
                vbCrLf & "the Maximum width values.", "Minimum Width Error", _
                MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        'Populate _MinimumWidth
        e.Cancel = False
        ' Unlike the default width, no width-specific event follows. ParametersUpdated is the only
        ' notice.
        _MinimumWidth = tmpMinimumWidth

        'Raise a ParametersUpdated event
        RaiseEvent ParametersUpdated(Me, EventArgs.Empty)

    End Sub

    'Event handler for the MaximumWidth textbox
    'This will attempt to validate the textbox value against the defined range of accepted 
    'values for the property. It will also make sure that the value is within the allowable 
    'range when taken in context with the current default and minimum width settings. If 
    'the contents are not valid, the user will be presented with a message to help guide 
    'them toward a valid value. If invalid, the cancel property is set to 'true' to keep
    'focus on the textbox. Otherwise, it will populate the _MaximumWidth value
    'and raise a ParametersUpdated event. 
    Private Sub txtMaximumWidth_Validating(ByVal sender As Object, ByVal e As CancelEventArgs) _
        Handles txtMaximumWidth.Validating

        Dim tmpMaximumWidth As Integer

        Dim txtVal As String = txtMaximumWidth.Text.Trim

        'Check for a valid integer within the defined maximum range
        If Not System.Text.RegularExpressions.Regex.IsMatch(txtVal, "^\d+[+-]?$|^[+-]?\d+$") Then
            e.Cancel = True
            MessageBox.Show(Me, "The maximum width value is not valid." & vbCrLf & _
                "It must be an integer value within the range " & 1.ToString & " to " & _
                MAXIMUM_WidthValue.ToString & ".", "Maximum Width Error", _
                MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        If Not Integer.TryParse(txtVal, Globalization.NumberStyles.Integer Or Globalization.NumberStyles.AllowTrailingSign, Globalization.CultureInfo.InvariantCulture, tmpMaximumWidth) Then tmpMaximumWidth = 0

        If tmpMaximumWidth < 1 Or tmpMaximumWidth > MAXIMUM_WidthValue Then
            e.Cancel = True
            MessageBox.Show(Me, "The maximum width value is not valid." & vbCrLf & _
                "It must be an integer value within the range " & 1.ToString & " to " & _
                MAXIMUM_WidthValue.ToString & ".", "Maximum Width Error", _
                MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        'Check to see if the default width / minimum width  check boxes are checked
        'and if so, check the value against the specified default/minimum width values
        If (chkUseDefaultWidth.Checked And tmpMaximumWidth < _DefaultWidth) Or _
            (chkUseMinimumWidth.Checked And tmpMaximumWidth < _MinimumWidth) Then
            ' With the maximum ticked at 10 and the default ticked at 12, this branch is taken.
            e.Cancel = True
            MessageBox.Show(Me, "The maximum width value is not valid." & vbCrLf & _
                "Its value must be greater than or equal to both the Default width and" & _
                vbCrLf & "the Minimum width values.", "Maximum Width Error", _
                MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        'Populate _MaximumWidth
        e.Cancel = False
        _MaximumWidth = tmpMaximumWidth

        'Raise a ParametersUpdated event
        RaiseEvent ParametersUpdated(Me, EventArgs.Empty)

    End Sub

#Region " Delegates "

    'Define a delegate for the ServerName changed event
    Public Delegate Sub ServerNameChangedEventHandler(ByVal sender As Object, ByVal newServerName As String)
    'Create ServerNameChanged event from the ServerNameChangedEventHandler delegate
    Public Event ServerNameChanged As ServerNameChangedEventHandler

    'Define a delegate for the DefaultWidth changed event
    Public Delegate Sub DefaultWidthChangedEventHandler(ByVal sender As Object, ByVal newDefaultWidth As Integer)
    'Create DefaultWidthChanged event from the DefaultWidthChangedEventHandler delegate
    Public Event DefaultWidthChanged As DefaultWidthChangedEventHandler

    'Define a delegate for the Picture Type changed event
    Public Delegate Sub PictureTypeChangedEventHandler(ByVal sender As Object, ByVal newType As Integer)
    'Create PictureTypeChanged event from the PictureTypeChangedEventHandler delegate
    Public Event PictureTypeChanged As PictureTypeChangedEventHandler

    'Define a delegate for the GeneralPanel Parameters changed event
    Public Delegate Sub ParametersUpdatedEventHandler(ByVal sender As Object, ByVal ea As EventArgs)
    'Create ParametersUpdated event from the ParametersUpdatedEventHandler delegate
    Public Event ParametersUpdated As ParametersUpdatedEventHandler

#End Region

#Region " Constants and member variable declaration"

    'Maximum width value of 40
    Private Const MAXIMUM_WidthValue As Integer = 40
    'Default width value constant of 12
    Private Const DEFAULT_DefaultWidth As Integer = 12
    'Minimum width value constant of 1
    Private Const DEFAULT_MinimumWidth As Integer = 1
    'Maximum width value constant of 40
    Private Const DEFAULT_MaximumWidth As Integer = 40
    'Private variable for the DefaultWidth property
    Private _DefaultWidth As Integer = DEFAULT_DefaultWidth
    'Private variable for the MinimumWidth property
    Private _MinimumWidth As Integer = DEFAULT_MinimumWidth
    'Private variable for the MaximumWidth property
    Private _MaximumWidth As Integer = DEFAULT_MaximumWidth
    'Private variable for the ServerName property
    Private _ServerName As String = String.Empty
    'Private variable for the LibraryName property
    Private _LibraryName As String = String.Empty
    'Private variable for the Consumer (ISASTaskConsumer) property
    Private _Consumer As ISASTaskConsumer = Nothing

#End Region

#Region " Public Properties "

    'Consumer property - a valid Consumer object is required for the panel to function 
    '                    This Consumer object provides the possible Servers names, the
    '                    possible LibraryNames values, and has properties for the 
    '                    assigned and active servers.
    Public Property Consumer() As ISASTaskConsumer2
        Get
            ' CType to an interface throws InvalidCastException when the stored consumer lacks
            ' ISASTaskConsumer2.
            Return CType(_Consumer, ISASTaskConsumer2)
        End Get
        Set(ByVal Value As ISASTaskConsumer2)
            Dim _tmpServerName As String
            Dim i As Integer = 0
            ' Assigning the same consumer again does nothing, so the lists are not reloaded.
            If _Consumer IsNot Value Then
                _Consumer = Value

                If _Consumer IsNot Nothing Then

                    'Check for a saved server name and use it as a start point if it exists
                    If _ServerName = String.Empty Then
                        _tmpServerName = _Consumer.AssignedServer.Trim
                    Else
                        _tmpServerName = _ServerName
                    End If

                    'Servers must be loaded before the library names can be found
                    If LoadServers(_tmpServerName) Then

                        'There must be a valid Server Name
                        _ServerName = _tmpServerName

                        'Servers exist, so we can search for libraries
                        LoadLibraries()

                        'Check for a saved library name and use it as a start point
                        'if it exists.
                        If _LibraryName <> String.Empty Then
                            While i < combLibrary.Items.Count
                                If CType(combLibrary.Items(i), String).Trim = _
                                    _LibraryName.Trim Then
                                    ' Same 10000 marker as in GeneralParams: a match at index 2
                                    ' makes i 10002, which stops the loop, and 477 subtracts 10000
                                    ' to select index 2.
                                    i += 10000
                                Else
                                    i += 1
                                End If
                            End While
                            If i >= 10000 Then
                                combLibrary.SelectedIndex = i - 10000
                            Else
                                _LibraryName = combLibrary.Text
                            End If
                        End If
                    Else
                        ' With no usable server there is nothing to list libraries for, so the
                        ' library list is emptied.
                        combLibrary.Items.Clear()
                    End If
                Else
                    ' Clearing to Nothing empties both lists but keeps _ServerName and
                    ' _LibraryName, so a later consumer starts from them.
                    combServer.Items.Clear()
                    combLibrary.Items.Clear()
                End If
            End If
        End Set
    End Property

    'GeneralParams property - this collects up all of the class-level values
    '                         and returns them. It can also set the 
    '                         class-level values via individual private 
    '                         variable - index-based loops are employed in case
    '                         the item specified is not found in the comboboxes. 
    Public Property GeneralParams() As GeneralParameters
        Get
            'Hand back a GeneralParameters object with the stored values
            Dim _GPs As New GeneralParameters
            ' FormatName is passed as typed, untrimmed. PictureType is -1 when nothing is chosen.
            With _GPs
                'Format Name
                .FormatName = txtFormatName.Text
                'PictureType
                .PictureType = combPictureType.SelectedIndex
                'ServerName Name
                .ServerName = _ServerName
                'LibraryName
                .LibraryName = _LibraryName

                'UseDefaultWidth (Checkbox value) 
                .UseDefaultWidth = chkUseDefaultWidth.Checked
                'DefaultWidth 
                .DefaultWidth = _DefaultWidth

                'UseMinWidth (Checkbox value) 
                .UseMinimumWidth = chkUseMinimumWidth.Checked
                'MinimumWidth 
                .MinimumWidth = _MinimumWidth

                'UseMaxWidth (Checkbox value) 
                .UseMaximumWidth = chkUseMaximumWidth.Checked
                'MaximumWidth 
                .MaximumWidth = _MaximumWidth

            End With
            Return _GPs
        End Get
        Set(ByVal Value As GeneralParameters)
            'GeneralParams property - this sets all of the various class-level private
            'variables and property values. As a convenience method index-based loops 
            'are used to ensure any old saved values are not used or that a search
            'is not causing an infinite loop while terminating early or skipping
            'over a match in the combobox lists.

            'Set values for controls
            txtFormatName.Text = Value.FormatName.Trim()
            ' ComboBox throws ArgumentOutOfRangeException for anything other than -1 to 3, since
            ' the designer adds exactly four picture types.
            combPictureType.SelectedIndex() = Value.PictureType

            'set value for ServerName
            'Check against _ServerName value so no unnecessary loop is 
            'triggered and that the new format name is not just whitespace
            If Not (Value.ServerName.Trim.Length = 0 Or _
                _ServerName = Value.ServerName.Trim) Then
                ' Without a consumer there is no list to check against, so the name is stored as
                ' given (see 573).
                If _Consumer IsNot Nothing Then
                    Dim Idx As Integer = 0
                    'The consumer object is available so the combobox can be 
                    'checked for a match before setting a value
                    While Idx < combServer.Items.Count
                        If CType(combServer.Items(Idx), String).Trim = _
                            Value.ServerName.Trim Then
                            ' Adding 10000 both ends the loop and keeps the match, since the index
                            ' then exceeds the item count. A hit at index 3 leaves Idx at 10003,
                            ' and 10003 - 10000 restores index 3. This works only while the list
                            ' holds no more than 10000 entries.
                            Idx += 10000
                        Else
                            Idx += 1
                        End If
                    End While
                    'If a match isn't found, display a message box
                    'Otherwise, set the _ServerName value
                    If Idx < 10000 Then
                        MessageBox.Show(Me, "The requested server """ & _
                            Value.ServerName & """ is not defined within" & _
                            ControlChars.NewLine & "the current repository.", _
                            "Cannot Locate Server", MessageBoxButtons.OK, _
                            MessageBoxIcon.Information)
                        ' Leaving here skips the library and all width settings in Value, so the
                        ' panel keeps its previous values for them.
                        Exit Property
                    Else
                        _ServerName = Value.ServerName.Trim
                        combServer.SelectedIndex = Idx - 10000
                    End If

                Else
                    _ServerName = Value.ServerName.Trim
                End If
            End If

            'Set value for LibraryName
            'Check against the combLibrary.SelectedItem value
            'so no unnecessary loop is triggered and that the new format 
            'name is not just whitespace
            If Not (Value.LibraryName.Trim.Length = 0 Or _
                CType(combLibrary.SelectedItem, String) = Value.LibraryName.Trim) Then
                If _Consumer IsNot Nothing Then
                    Dim Idx As Integer = 0
                    'The consumer object is available so the combobox can be 
                    'checked for a match before setting a value
                    While Idx < combLibrary.Items.Count
                        If CType(combLibrary.Items(Idx), String).Trim = _
                            Value.LibraryName.Trim Then
                            Idx += 10000
                        Else
                            Idx += 1
                        End If
                    End While

                    'If a match isn't found, display a message box
                    'Otherwise, set the _LibraryName value
                    If Idx < 10000 Then
                        MessageBox.Show(Me, "The requested library """ & _
                            Value.LibraryName & """ is not defined on the" & _
                            ControlChars.NewLine & "server " & _
                            _ServerName & ".", "Cannot Locate Library", _
                            MessageBoxButtons.OK, MessageBoxIcon.Information)
                        ' Leaving here skips every width setting in Value, but the name, type and
                        ' server above are already applied.
                        Exit Property
                    Else
                        _LibraryName = Value.LibraryName.Trim
                        combLibrary.SelectedIndex = Idx - 10000
                    End If

                Else
                    _LibraryName = Value.LibraryName.Trim
                End If
            End If

            'Set values for DefaultWidth
            chkUseDefaultWidth.Checked = Value.UseDefaultWidth

            'If the new DefaultWidth is outside the range, all bets are off on 
            'expectations of proper functionality and the user is warned
            If Value.DefaultWidth < 1 Or Value.DefaultWidth > MAXIMUM_WidthValue Then
                ' An exception here leaves the name, picture type, server and library already
                ' applied.
                Throw New System.ArgumentOutOfRangeException("DefaultWidth", Value.DefaultWidth, _
                    "The Default Width property value must be between 1 and " & _
                    MAXIMUM_WidthValue.ToString)
            End If
            'If the _MinimumWidth value is greater than the new _DefaultWidth, it
            'needs to be changed to the value of the new _DefaultWidth
            If _MinimumWidth > Value.DefaultWidth Then
                ' The widths are applied default first, then minimum, then maximum, and each step
                ' pulls the other two into line. Example: with _MinimumWidth 10 and Value holding
                ' 5/3/8, the minimum is first lowered to 5, then set to 3, and the result is
                ' default 5, minimum 3, maximum 8.
                _MinimumWidth = Value.DefaultWidth
                If chkUseMinimumWidth.Checked Then
                    txtMinimumWidth.Text = _MinimumWidth.ToString()
                End If
            End If
            'If the _MaximumWidth value is less than the new _DefaultWidth, it
            'needs to be changed to the value of the new _DefaultWidth
            If _MaximumWidth < Value.DefaultWidth Then
                _MaximumWidth = Value.DefaultWidth
                If chkUseMaximumWidth.Checked Then
                    txtMaximumWidth.Text = _MaximumWidth.ToString()
                End If
            End If

            'Set the value of _DefaultWidth and text box to the value of the 
            'DefaultWidth property (will also add changes to MinWidth and MaxWidth if needed)
            _DefaultWidth = Value.DefaultWidth

            ' Setting chkUseDefaultWidth.Checked above may run its handler, which fills the box
            ' from the old _DefaultWidth. This rewrite shows the new value.
            If chkUseDefaultWidth.Checked Then
                txtDefaultWidth.Text = _DefaultWidth.ToString()
            End If

            'Set values for MinimumWidth
            chkUseMinimumWidth.Checked = Value.UseMinimumWidth

            'If the new MinimumWidth is outside the range, all bets are off on 
            'expectations of proper functionality and the user is warned
            If Value.MinimumWidth < 1 Or Value.MinimumWidth > MAXIMUM_WidthValue Then
                Throw New System.ArgumentOutOfRangeException("MinimumWidth", Value.MinimumWidth, _
                    "The Minimum Width property value must be between 1 and " & _
                    MAXIMUM_WidthValue.ToString)
            End If
            'If the _MaximumWidth value is less than the new _MinimumWidth, it
            'needs to be changed to the value of the new _MinimumWidth
            If _MaximumWidth < Value.MinimumWidth Then
                _MaximumWidth = Value.MinimumWidth
                If chkUseMaximumWidth.Checked Then
                    txtMaximumWidth.Text = _MaximumWidth.ToString()
                End If
            End If
            'If the _DefaultWidth value is less than the new _MinimumWidth, it
            'needs to be changed to the value of the new _MinimunWidth
            If _DefaultWidth < Value.MinimumWidth Then
                _DefaultWidth = Value.MinimumWidth
                If chkUseDefaultWidth.Checked Then
                    txtDefaultWidth.Text = _DefaultWidth.ToString()
                End If
            End If

            'Set the value of _MinimumWidth and text box to the value of the 
            'MinimumWidth property (will also add changes to DefaultWidth and MaxWidth if needed)
            _MinimumWidth = Value.MinimumWidth

            If chkUseMinimumWidth.Checked Then
                txtMinimumWidth.Text = _MinimumWidth.ToString()
            End If

            'Set values for MaximumWidth
            chkUseMaximumWidth.Checked = Value.UseMaximumWidth

            'If the new MaximumWidth is outside the range, all bets are off on 
            'expectations of proper functionality and the user is warned
            If Value.MaximumWidth < 1 Or Value.MaximumWidth > MAXIMUM_WidthValue Then
                Throw New System.ArgumentOutOfRangeException("MaximumWidth", Value.MaximumWidth, _
                    "The Maximum Width property value must be between 1 and " & _
                    MAXIMUM_WidthValue.ToString)
            End If
            'If the _MinimumWidth value is greater than the new _MaximumWidth, it
            'needs to be changed to the value of the new _MaximumWidth
            If _MinimumWidth > Value.MaximumWidth Then
                _MinimumWidth = Value.MaximumWidth
                If chkUseMinimumWidth.Checked Then
                    txtMinimumWidth.Text = _MinimumWidth.ToString()
                End If
            End If
            'If the _DefaultWidth value is greater than the new _MaximumWidth, it
            'needs to be changed to the value of the new _MaximunWidth
            If _DefaultWidth > Value.MaximumWidth Then
                _DefaultWidth = Value.MaximumWidth
                If chkUseDefaultWidth.Checked Then
                    txtDefaultWidth.Text = _DefaultWidth.ToString()
                End If
            End If

            'Set the value of _MaximumWidth and text box to the value of the 
            'MaximumWidth property (will also add changes to DefaultWidth and MinWidth if needed)
            _MaximumWidth = Value.MaximumWidth

            If chkUseMaximumWidth.Checked Then
                txtMaximumWidth.Text = _MaximumWidth.ToString()
            End If

        End Set

    End Property

    'IsAbleToBeRun property
    '(All four of these fields need to have a value for the command to work. 
    ' Therefore, if this property is true it can be used with the aggregating
    ' input task panel's --RunnableChanged-- (delegate) event.)
    ReadOnly Property IsAbleToBeRun() As Boolean
        Get
            ' This checks only that each field is filled or selected. It does not revalidate the
            ' name's syntax.
            Return ((txtFormatName.Text.Trim.Length > 0) And _
                    (Not combPictureType.SelectedIndex = -1) And _
                    (Not combServer.SelectedIndex = -1) And _
                    (Not combLibrary.SelectedIndex = -1))
        End Get

    End Property

#End Region

#Region "private methods"

    'Private LoadServers function 
    'Called from the OnLoad and Consumer Property procedures
    'This takes in the value of the newServer passed in to the function
    'then goes through the list of available servers (names are obtained
    'from the SAS Task Consumer) searchinh for a match with the "new server" 
    'server name. If a match isn't found, then the index of the server named 
    'LOCAL is used as the new index default. If no such server is found, 
    'nothing is selected and the function returns False.
    Private Function LoadServers(ByVal newServer As String) As Boolean
        ' -1 means not found for both indexes until the loop below assigns them.
        Dim _tmpNewServerIdx As Integer = (-1)
        Dim _tmpLocalIdx As Integer = (-1)

        If _Consumer Is Nothing Then
            Throw New Exception _
                ("A valid Consumer was not available at the time the list of " & _
                "servers was to be enumerated. The consumer's value is " & _
                "currently Nothing.")
        End If

        'Cycle through the collection of available servers returned from the
        '_Consumer.Servers method and add to the Servers combobox.
        Dim _tmpServerName As String
        Dim _tmpSC() As String = Nothing

        ' Servers fills _tmpSC and returns its count. A count of zero or less throws instead of
        ' leaving an empty list.
        If _Consumer.Servers(_tmpSC) <= 0 Then
            'Something is wrong. There should be at least one server name
            'returned from .Servers
            Throw New Exception _
                ("There were no server names returned by the consumer.Servers() " & _
                "method. At least one server needs to be defined.")
        End If

        ' The list is rebuilt from scratch on every call, so any earlier selection index is
        ' discarded before the new one is chosen.
        combServer.Items.Clear()
        For Each _tmpServerName In _tmpSC
            combServer.Items.Add(_tmpServerName.Trim)
            ' The requested server is matched case-sensitively after trimming, while LOCAL is
            ' matched in any case. With duplicates, the last match wins.
            If _tmpServerName.Trim = newServer.Trim Then
                _tmpNewServerIdx = combServer.Items.Count - 1
            End If
            If _tmpServerName.Trim.ToUpper = "LOCAL" Then
                _tmpLocalIdx = combServer.Items.Count - 1
            End If
        Next
        ' The requested server takes priority over LOCAL. Only when both are absent is nothing
        ' selected and False returned.
        If _tmpNewServerIdx = -1 Then
            'There was no server matching the assigned server value
            'Look for one with a server name of LOCAL
            If _tmpLocalIdx = -1 Then
                'Nothing found - there is no longer a "default" value for
                '_ServerName, so show an empty string in the combserver 
                'dropdown list box
                combServer.SelectedIndex = -1
                Return False
            Else
                ' The stored name comes from the list item, keeping the server's own spelling
                ' rather than "LOCAL".
                _ServerName = CType(combServer.Items(_tmpLocalIdx), String)
                combServer.SelectedIndex = _tmpLocalIdx
            End If
        Else
            _ServerName = newServer.Trim
            combServer.SelectedIndex = _tmpNewServerIdx
        End If
        Return True
    End Function

    'Private LoadLibraries function 
    'Called from the Consumer Property and the combServer_SelectedIndexChanged events
    'This uses the value of _ServerName (class level variable).
    'The list of libararies is then retrieved from the Consumer object and
    'a check is made for both WORK and _LibraryName (class-level variable)
    'If _LibraryName is found, then the combobox is set to its index. 
    'If _LibraryName was not found, the index for the WORK library is used. 
    'If neither WORK nor _LibraryName were found, then nothing is selected.
    Private Function LoadLibraries() As Boolean

        Dim _tmpWorkIdx As Integer = (-1)
        Dim _tmpNewLibraryIdx As Integer = (-1)

        If _Consumer Is Nothing Then
            Throw New Exception("A valid Consumer is required at the time the form is displayed." & vbCrLf & _
                "The consumer's value is currently Nothing.")
        End If

        'Cast the _Consumer object as an ISASTaskConsumer2 so the 
        'ISasTaskConsumer2.Libraries method can be accessed.
        Dim sasConsumer As ISASTaskConsumer2 = CType(_Consumer, ISASTaskConsumer2)

        If sasConsumer Is Nothing Then
            Throw New Exception("Unable to obtain an ISASTaskConsumer2 interface " & _
            "from the supplied consumer.")
        End If

        'Cycle through the collection of libraries available for the specified
        'server (as provided by the consumer)
        'and add it to the combLibrary combobox
        Dim _tmpLibraryName As String
        Dim _tmpML() As String = Nothing

        ' Only libraries the consumer reports as writable are offered. None at all is treated as
        ' an error, not as an empty list.
        If sasConsumer.Libraries(_ServerName, LibraryType.WorkToBeWritableLibRef, _tmpML) <= 0 Then
            'Something is wrong. There should be at least one library name
            'returned from .Libraries
            Throw New Exception("There were no writeable library names returned by the " & _
                "ISASTaskConsumer2.Libraries() method for the server " & _
                _ServerName & ". At least one writeable library needs " & _
                "to be available.")
        End If

        ' The list is rebuilt for the current _ServerName, so a library picked on the previous
        ' server is kept only if the new server also lists it.
        combLibrary.Items.Clear()
        For Each _tmpLibraryName In _tmpML
            combLibrary.Items.Add(_tmpLibraryName.Trim)
            ' Names are compared in upper case, so a saved name matches whatever its case.
            If _tmpLibraryName.Trim.ToUpper = _LibraryName.ToUpper Then
                _tmpNewLibraryIdx = combLibrary.Items.Count - 1
            End If
            If _tmpLibraryName.Trim.ToUpper = "WORK" Then
                _tmpWorkIdx = combLibrary.Items.Count - 1
            End If
        Next

        ' When neither the saved library nor WORK is listed, _tmpWorkIdx is -1 and the combo ends
        ' with nothing selected.
        If _tmpNewLibraryIdx <> -1 Then
            combLibrary.SelectedIndex = _tmpNewLibraryIdx
        Else
            combLibrary.SelectedIndex = _tmpWorkIdx
        End If

        ' Returns True when either the saved library or WORK was found, even if the saved one was
        ' not.
        If _tmpNewLibraryIdx = -1 And _tmpWorkIdx = -1 Then
            Return False
        Else
            Return True
        End If

    End Function

#End Region

End Class
End Namespace
