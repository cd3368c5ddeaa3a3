Imports System
Imports System.IO

Imports System.Xml 
Imports System.Resources
Imports System.Reflection
Imports System.Text
Imports System.Windows.Forms

Imports SAS.Shared.AddIns

#Region "Example Namespace"
#End Region

#Region "Add-In Class"

Public Class ClassicHat
    Implements ISASTaskAddIn, ISASTaskDescription, ISASTask
    #Region "Property Implementations"
    'Add-in properties
    Public ReadOnly Property AddInDescription() As String Implements ISASTaskAddIn.AddInDescription
        Get
            Return "The classic hat example implemented in Visual Basic.NET"
        End Get
    End Property

    Public ReadOnly Property AddInName() As String Implements ISASTaskAddIn.AddInName
        Get
            Return "Classic Hat (VB)"
        End Get
    End Property

    Public Function Connect(ByVal Consumer As ISASTaskConsumer) As Boolean Implements ISASTaskAddIn.Connect
        Return True
    End Function

    Public Sub Disconnect() Implements ISASTaskAddIn.Disconnect

    End Sub

    Public WriteOnly Property Language() As String Implements ISASTaskAddIn.Language
        Set(ByVal Value As String)

        End Set
    End Property

    Function Languages(ByRef Items() As String) As Integer Implements ISASTaskAddIn.Languages
        Items = New String() {"en-US"}
        ' Returns the number of entries placed in Items.
        Return 1
    End Function

    Public ReadOnly Property VisibleInManager() As Boolean Implements ISASTaskAddIn.VisibleInManager
        Get
            Return True
        End Get
    End Property

    'Task Properties
    Public ReadOnly Property Clsid() As String Implements ISASTask.Clsid
        Get
            Return "b99ccb91-8ec7-451c-a440-7af399c9d744"
        End Get
    End Property

    Public ReadOnly Property FriendlyName() As String Implements ISASTask.FriendlyName
        Get
            Return "Classic Hat (VB)"
        End Get
    End Property

    Public ReadOnly Property GeneratesListOutput() As Boolean Implements ISASTask.GeneratesListOutput
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property GeneratesSasCode() As Boolean Implements ISASTask.GeneratesSasCode
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property IconAssembly() As String Implements ISASTask.IconAssembly
        Get
            ' The icon is looked up in this assembly's own file.
            Return System.Reflection.Assembly.GetExecutingAssembly.Location
        End Get
    End Property

    Public ReadOnly Property IconName() As String Implements ISASTask.IconName
        Get
            ' Must match the name of the icon embedded in this assembly, including its namespace
            ' prefix.
            Return "CYDALIA.CustomTasks.SurfaceGraph.ico"
        End Get
    End Property

    Public ReadOnly Property MajorVersion() As Integer Implements ISASTask.MajorVersion
        Get
            Return 1
        End Get
    End Property

    Public ReadOnly Property MinorVersion() As Integer Implements ISASTask.MinorVersion
        Get
            Return 0
        End Get
    End Property

    Public ReadOnly Property NumericColsRequired() As Integer Implements ISASTask.NumericColsRequired
        Get
            Return 0
        End Get
    End Property

    Public ReadOnly Property ProcsUsed() As String Implements ISASTask.ProcsUsed
        Get
            Return "DATA step; G3D"
        End Get
    End Property

    Public ReadOnly Property ProductsOptional() As String Implements ISASTask.ProductsOptional
        Get
            Return ""
        End Get
    End Property

    Public ReadOnly Property ProductsRequired() As String Implements ISASTask.ProductsRequired
        Get
            Return "BASE; GRAPH"
        End Get
    End Property

    Public ReadOnly Property RequiresData() As Boolean Implements ISASTask.RequiresData
        Get
            Return False
        End Get
    End Property

    Public ReadOnly Property StandardCategory() As Boolean Implements ISASTask.StandardCategory
        Get
            Return False
        End Get
    End Property

    Public ReadOnly Property TaskCategory() As String Implements ISASTask.TaskCategory
        Get
            Return "Add-in Examples"
        End Get
    End Property

    Public ReadOnly Property TaskDescription() As String Implements ISASTask.TaskDescription
        Get
            Return "The classic hat example implemented in Visual Basic .NET"
        End Get
    End Property

    Public ReadOnly Property TaskName() As String Implements ISASTask.TaskName
        Get
            Return "Classic Hat (VB)"
        End Get
    End Property

    Public ReadOnly Property TaskType() As ShowType Implements ISASTask.TaskType
        Get
            Return ShowType.Editor
        End Get
    End Property

    Public ReadOnly Property Validation() As String Implements ISASTask.Validation
        Get
            Return "SAS-supplied example"
        End Get
    End Property

    Public ReadOnly Property WhatIsDescription() As String Implements ISASTask.WhatIsDescription
        Get
            Return "The classic hat example implemented in Visual Basic .NET"
        End Get
    End Property

    'Task Methods
    Public Function Initialize() As Boolean Implements ISASTask.Initialize
        Return True
    End Function

    'Instance Properties
    Public Property Label() As String Implements ISASTask.Label
        Get
            Return "Classic Hat (VB)"
        End Get
        Set(ByVal Value As String)

        End Set
    End Property

    Public ReadOnly Property OutputDataCount() As Integer Implements ISASTask.OutputDataCount
        Get
            Return 0
        End Get
    End Property

    ''' <summary>
    ''' With OutputDataCount at 0, no index is valid; the ByRef arguments are cleared and no output
    ''' is reported.
    ''' </summary>
    Public Function OutputDataInfo(ByVal Index As Integer, ByRef Source As String, ByRef Label As String) As OutputData Implements ISASTask.OutputDataInfo
        Source = Nothing
        Label = Nothing
        Return OutputData.None
    End Function

    Public ReadOnly Property RunLog() As String Implements ISASTask.RunLog
        Get
            Return Nothing
        End Get
    End Property

    'Create a string that contains valid SAS task code
    Public ReadOnly Property SasCode() As String Implements ISASTask.SasCode
        Get
            ' The step of .5 is fixed, so each axis has 4 × HatSize + 1 points and the row count
            ' grows with the square of HatSize.
            Dim code As StringBuilder = New StringBuilder()
            code.Append("data hat;" & Environment.NewLine)
            ' HatSize fills both bounds; with HatSize 5 the loop runs from -5 to 5 by .5, which is
            ' 21 values.
            code.AppendFormat("do x = -{0} to {0} by .5;" & Environment.NewLine, HatSize)
            ' The inner loop repeats the same range, so HatSize 5 gives 21 by 21, or 441 rows, one
            ' per output statement.
            code.AppendFormat("do y = -{0} to {0} by .5;" & Environment.NewLine, HatSize)
            ' z depends only on the distance from the origin, which makes the surface circularly
            ' symmetric: the hat shape.
            code.Append("z = sin(sqrt(y*y + x*x));" & Environment.NewLine)
            code.Append("output;" & Environment.NewLine)
            code.Append("end;" & Environment.NewLine)
            code.Append("end;" & Environment.NewLine)
            ' G3D draws z as the height over the x-y grid built by the loops above.
            code.Append("proc g3d; plot y*x=z; run;" & Environment.NewLine)

            Return code.ToString()
        End Get
    End Property

    Public Function Show(ByVal Owner As System.Windows.Forms.IWin32Window) As ShowResult Implements ISASTask.Show
        'Display a dialog for the user to set what hat size they want
        Dim dialog As ClassicHatForm = New ClassicHatForm()

        'Initialize the dialog to the current value for HatSize
        dialog.HatSize = Me.HatSize

        'Show the dialog
        Dim result As DialogResult = dialog.ShowDialog(Owner)
        dialog.Dispose()

        ' The form updates its own HatSize as the user types; it is copied back only on OK, so
        ' Cancel leaves the task's value untouched.
        If result = DialogResult.OK Then
            'Store the result on the back
            Me.HatSize = dialog.HatSize
            Return ShowResult.OK
        Else
            Return ShowResult.Cancel
        End If
    End Function

    Public Sub Terminate() Implements ISASTask.Terminate

    End Sub

    'Since we only have one variable, the hat size, we can just store it as a member variable.
    Dim HatSize As Integer = 5

    'A task state should fully describe what a user has typed in or selected in the task panel.
    Public Property XmlState() As String Implements ISASTask.XmlState
        Get
            'An XML-ified version of the state members would go here. This example
            'has only one value, the hat size, and since XML is supposed to be human-
            'readable, we'll just store it as a string in XML. Note that if we had
            'more parameters, there are other kinds of controls (combo boxes, radio
            'buttons) that let users select from a certain set of options, you could
            'choose to store the index of each selection rather than the string value; 
            'that might make it easier for you to update this file in a new release that
            'does not change the meaning of your analysis, but does change the words
            'displayed to the user.

            'Use a StringWriter so there's no I/O operation involved, just a string
            Dim mystream As StringWriter = New StringWriter()

            'XmlTextWriter will write directly to a stream
            Dim myXmlWriter As XmlTextWriter = New XmlTextWriter(mystream)

            ' These element names must match the ones read back in the setter, or the restored
            ' state is silently ignored.
            myXmlWriter.WriteStartElement("ClassicHat")
            ' XmlConvert writes the number culture-invariantly, matching XmlConvert.ToInt32 on the
            ' way back.
            myXmlWriter.WriteElementString("Size", XmlConvert.ToString(HatSize))

            myXmlWriter.WriteEndElement()

            ' Closing flushes the writer, so the string returned below holds the complete element.
            myXmlWriter.Close()

            Return mystream.ToString()
        End Get
        Set(ByVal Value As String)
            'If the passed in value is empty, don't bother restoring task state
            If Not Value = Nothing AndAlso Value.Length > 0 Then
                ' Malformed state is swallowed by the empty Catch, so HatSize keeps its earlier
                ' value unless Size was already read.
                Try
                    Dim myXmlReader As XmlTextReader
                    Dim myStream As StringReader = New StringReader(Value)

                    myXmlReader = New XmlTextReader(myStream)
                    ' With no resolver, the reader does not fetch external entities or DTDs named
                    ' in the incoming state string.
                    myXmlReader.XmlResolver = Nothing

                    'Function will throw an exception if this doesn't read a node called ClassicHat
                    myXmlReader.ReadStartElement("ClassicHat")

                    'Now read the size and restore it
                    HatSize = XmlConvert.ToInt32(myXmlReader.ReadElementString("Size"))

                    ' If this end tag fails, HatSize has already been replaced by the value read
                    ' above.
                    myXmlReader.ReadEndElement()

                    myXmlReader.Close()
                Catch

                End Try

            End If

        End Set
    End Property

#End Region

End Class
#End Region
