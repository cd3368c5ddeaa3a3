' Implements a SAS task add-in that builds a PROC COMPARE step comparing one column against
' another in the consumer's active data set. The host passes in a consumer through Connect, and
' both SasCode and Show read it, so Connect has to run before either of them. Show opens
' CompareForm with this object as its model, and the form writes the chosen columns and options
' straight into the four private fields. SasCode turns those fields into program text. XmlState
' saves the same fields as a small XML document and restores them from it.
Imports SAS.Shared.AddIns
Imports System.IO
Imports System.IO.StringReader
Imports System.Xml
Imports System.Text

Namespace CYDALIA.Compare 

Public Class Compare : Implements ISASTaskAddIn, ISASTaskDescription, ISASTask

    ''' <summary>
    ''' Set only by Connect. SasCode reads ActiveData through it and Show hands it to the form, so a
    ''' call to either before Connect would find it empty.
    ''' </summary>
    Private _consumer As ISASTaskConsumer
    ''' <summary>
    ''' Column names for the VAR and WITH statements. An empty string means no column is chosen; the
    ''' form tests for this with &lt;&gt; "" and sets it back to "" when a column is removed from
    ''' its role.
    ''' </summary>
    Dim _referenceVar As String = ""
    Dim _withVar As String = ""
    ''' <summary>
    ''' When True, these emit the BRIEFSUMMARY and ALLSTATS options. The form shows BriefSummary
    ''' inverted, as its verbose-output checkbox.
    ''' </summary>
    Dim _briefSummary As Boolean = False
    Dim _allStats As Boolean = False

    ''' <summary>
    ''' These four public accessors let CompareForm read the saved selection when it loads and write
    ''' each change back as the user makes it.
    ''' </summary>
    Public Property ReferenceVar() As String
        Get
            Return (_referenceVar)
        End Get
        Set(ByVal Value As String)
            _referenceVar = Value
        End Set
    End Property

    Public Property WithVar() As String
        Get
            Return (_withVar)
        End Get
        Set(ByVal Value As String)
            _withVar = Value
        End Set
    End Property

    Public Property BriefSummary() As Boolean
        Get
            Return (_briefSummary)
        End Get
        Set(ByVal Value As Boolean)
            _briefSummary = Value
        End Set
    End Property

    Public Property AllStats() As Boolean
        Get
            Return (_allStats)
        End Get
        Set(ByVal Value As Boolean)
            _allStats = Value
        End Set
    End Property
    '/*------------------------------------------------------------------------------------------*
    '* In this region we implement ISASTaskDescription and all of its public
    '* properties. 
    '*------------------------------------------------------------------------------------------*/
    ReadOnly Property AddInDescription() As String Implements SAS.Shared.AddIns.ISASTaskDescription.AddInDescription
        Get
            Return "Compare two columns in a single data set."
        End Get
    End Property

    ReadOnly Property AddInName() As String Implements SAS.Shared.AddIns.ISASTaskDescription.AddInName
        Get
            Return "Compare Columns"
        End Get
    End Property
    '*------------------------------------------------------------------------------------------*/

    '/*------------------------------------------------------------------------------------------*
    '* In this region we implement ISASTaskAddIn and its corresponding
    '* public methods and properties.
    '*----------------------------------------------------------------------------------------  */
    Public Function Connect(ByVal inConsumer As ISASTaskConsumer) As Boolean Implements SAS.Shared.AddIns.ISASTaskAddIn.Connect
        ' Keeps the consumer for SasCode and Show. Returning True accepts the connection.
        _consumer = inConsumer
        Return True
    End Function

    Sub Disconnect() Implements SAS.Shared.AddIns.ISASTaskAddIn.Disconnect
    End Sub

    WriteOnly Property Language() As String Implements SAS.Shared.AddIns.ISASTaskAddIn.Language
        Set(ByVal Value As String)
        End Set
    End Property

    ''' <summary>
    ''' Replaces the ByRef array with a one-element array holding a single culture and returns its
    ''' length, 1.
    ''' </summary>
    Function Languages(ByRef Items() As String) As Integer Implements SAS.Shared.AddIns.ISASTaskAddIn.Languages
        Items = New String(0) {}
        Items(0) = "en-US"
        Return 1
    End Function

    ReadOnly Property VisibleInManager() As Boolean Implements SAS.Shared.AddIns.ISASTaskAddIn.VisibleInManager
        Get
            Return True
        End Get
    End Property
    '*------------------------------------------------------------------------------------------*/

    '/*------------------------------------------------------------------------------------------*
    '* In this region we implement ISASTask and its corresponding
    '* public methods and properties.
    '*----------------------------------------------------------------------------------------  */
    ReadOnly Property Clsid() As String Implements SAS.Shared.AddIns.ISASTask.Clsid
        Get
            Return "4e9d4e6c-308b-43e8-af65-1cd7a14198c6"
        End Get
    End Property

    ReadOnly Property FriendlyName() As String Implements SAS.Shared.AddIns.ISASTask.FriendlyName
        Get
            Return "Compare Columns"
        End Get
    End Property

    ReadOnly Property GeneratesListOutput() As Boolean Implements SAS.Shared.AddIns.ISASTask.GeneratesListOutput
        Get
            Return True
        End Get
    End Property

    ReadOnly Property GeneratesSasCode() As Boolean Implements SAS.Shared.AddIns.ISASTask.GeneratesSasCode
        Get
            Return True
        End Get
    End Property

    ReadOnly Property IconAssembly() As String Implements SAS.Shared.AddIns.ISASTaskDescription.IconAssembly
        Get
            Return System.Reflection.Assembly.GetExecutingAssembly().Location
        End Get
    End Property

    ReadOnly Property IconName() As String Implements SAS.Shared.AddIns.ISASTaskDescription.IconName
        Get
            Return "CYDALIA.CustomTasks.compare.ico"
        End Get
    End Property

    ReadOnly Property MajorVersion() As Integer Implements SAS.Shared.AddIns.ISASTask.MajorVersion
        Get
            Return 1
        End Get
    End Property

    ReadOnly Property MinorVersion() As Integer Implements SAS.Shared.AddIns.ISASTask.MinorVersion
        Get
            Return 0
        End Get
    End Property

    ReadOnly Property NumericColsRequired() As Integer Implements SAS.Shared.AddIns.ISASTaskDescription.NumericColsRequired
        Get
            Return 0
        End Get
    End Property

    ReadOnly Property ProcsUsed() As String Implements SAS.Shared.AddIns.ISASTask.ProcsUsed
        Get
            Return "COMPARE"
        End Get
    End Property

    ReadOnly Property ProductsOptional() As String Implements SAS.Shared.AddIns.ISASTask.ProductsOptional
        Get
            Return ""
        End Get
    End Property

    ReadOnly Property ProductsRequired() As String Implements SAS.Shared.AddIns.ISASTask.ProductsRequired
        Get
            Return "BASE"
        End Get
    End Property

    ReadOnly Property RequiresData() As Boolean Implements SAS.Shared.AddIns.ISASTask.RequiresData
        Get
            Return True
        End Get
    End Property

    ReadOnly Property StandardCategory() As Boolean Implements SAS.Shared.AddIns.ISASTask.StandardCategory
        Get
            Return False
        End Get
    End Property

    ReadOnly Property TaskCategory() As String Implements SAS.Shared.AddIns.ISASTask.TaskCategory
        Get
            Return [Global].Category
        End Get
    End Property

    ReadOnly Property TaskDescription() As String Implements SAS.Shared.AddIns.ISASTask.TaskDescription
        Get
            Return "Compares two columns in a single data set"
        End Get
    End Property

    ReadOnly Property TaskName() As String Implements SAS.Shared.AddIns.ISASTask.TaskName
        Get
            Return "Compare Columns"
        End Get
    End Property

    ReadOnly Property TaskType() As SAS.Shared.AddIns.ShowType Implements SAS.Shared.AddIns.ISASTask.TaskType
        Get
            Return SAS.Shared.AddIns.ShowType.Modal
        End Get
    End Property

    ReadOnly Property Validation() As String Implements SAS.Shared.AddIns.ISASTask.Validation
        Get
            Return "SAS-supplied example"
        End Get
    End Property

    ReadOnly Property WhatIsDescription() As String Implements SAS.Shared.AddIns.ISASTask.WhatIsDescription
        Get
            Return "Compare two columns in a single data set"
        End Get
    End Property

    Function Initialize() As Boolean Implements SAS.Shared.AddIns.ISASTask.Initialize
        ' Nothing needs preparing here, so initialization always reports success.
        Return True
    End Function

    Property Label() As String Implements SAS.Shared.AddIns.ISASTask.Label
        Get
            Return "Compare Columns"
        End Get
        Set(ByVal Value As String)
        End Set
    End Property

    ReadOnly Property OutputDataCount() As Integer Implements SAS.Shared.AddIns.ISASTask.OutputDataCount
        Get
            Return 0
        End Get
    End Property

    ''' <summary>
    ''' OutputDataCount is 0, so every index gives None, with both ByRef outputs cleared.
    ''' </summary>
    Function OutputDataInfo(ByVal Index As Integer, ByRef Source As String, ByRef Label As String) As SAS.Shared.AddIns.OutputData Implements SAS.Shared.AddIns.ISASTask.OutputDataInfo
        Source = Nothing
        Label = Nothing
        Return SAS.Shared.AddIns.OutputData.None
    End Function

    ReadOnly Property RunLog() As String Implements SAS.Shared.AddIns.ISASTask.RunLog
        Get
            Return Nothing
        End Get
    End Property

    ReadOnly Property SasCode() As String Implements SAS.Shared.AddIns.ISASTask.SasCode
        Get
            ' Example: with library WORK, member CLASS, ReferenceVar Height, WithVar Weight,
            ' BriefSummary True and AllStats False, the lines are "PROC COMPARE DATA=WORK.CLASS",
            ' " BRIEFSUMMARY", " ;VAR Height;", "WITH Weight;", "RUN;".
            Dim sb As New StringBuilder

            ' The data set reference is library.member taken from the active data, which needs
            ' _consumer to be set.
            sb.AppendFormat("PROC COMPARE DATA={0}.{1}{2}", _
                            _consumer.ActiveData.Library, _
                            _consumer.ActiveData.Member, _
                            Environment.NewLine)
            ' Each chosen option goes on its own line before the semicolon that closes the PROC
            ' statement. With neither option chosen, the semicolon follows the DATA= line
            ' directly.
            If _briefSummary Then sb.Append(" BRIEFSUMMARY" & Environment.NewLine)
            If _allStats Then sb.Append(" ALLSTATS" & Environment.NewLine)
            ' No line break follows this semicolon, so VAR continues on the same line. SAS ends a
            ' statement at the semicolon, so it is still read as a separate statement.
            sb.Append(" ;")
            ' Column names are inserted exactly as stored. If both are empty, the statements come
            ' out as "VAR ;" and "WITH ;".
            sb.AppendFormat("VAR {0};{1}", _referenceVar, Environment.NewLine)
            sb.AppendFormat("WITH {0};{1}", _withVar, Environment.NewLine)
            sb.Append("RUN;" & Environment.NewLine)

            Return sb.ToString
        End Get
    End Property

    Function Show(ByVal Owner As System.Windows.Forms.IWin32Window) As SAS.Shared.AddIns.ShowResult Implements SAS.Shared.AddIns.ISASTask.Show
        ' The form gets this object as its model and changes it directly, so there is no copy to
        ' merge back after the dialog closes.
        Dim dlg As New CompareForm
        dlg.Consumer = _consumer
        dlg.TaskModel = Me
        ' you can use ShowDialog(wrapped parent window) if you want to use a parent window
        Dim result As System.Windows.Forms.DialogResult = dlg.ShowDialog(Owner)
        ' The result is captured before disposal, so releasing the form here loses nothing the
        ' method still needs.
        dlg.Dispose()
        ' Any result other than OK, including closing the window, maps to Cancel. Whatever the
        ' user changed in the dialog is already stored in the fields either way.
        If (result = System.Windows.Forms.DialogResult.OK) Then
            Return SAS.Shared.AddIns.ShowResult.OK
        End If
        Return SAS.Shared.AddIns.ShowResult.Cancel
    End Function

    Sub Terminate() Implements SAS.Shared.AddIns.ISASTask.Terminate
    End Sub

    Property XmlState() As String Implements SAS.Shared.AddIns.ISASTask.XmlState
        Get
            ' Example output with no XML declaration, because WriteStartDocument is never called:
            ' <CompareColumns><ReferenceVariable>Height</ReferenceVariable><WithVariable>Weight</WithVariable><AllStats>false</AllStats><BriefSummary>true</BriefSummary></CompareColumns>.
            Dim sw As New StringWriter
            Dim writer As New XmlTextWriter(sw)
            writer.WriteStartElement("CompareColumns")
            writer.WriteElementString("ReferenceVariable", _referenceVar)
            writer.WriteElementString("WithVariable", _withVar)
            writer.WriteElementString("AllStats", XmlConvert.ToString(_allStats))
            writer.WriteElementString("BriefSummary", XmlConvert.ToString(_briefSummary))
            writer.WriteEndElement()
            ' Closing flushes the writer into sw, so sw holds the complete document only after
            ' this call.
            writer.Close()
            Return sw.ToString
        End Get
        Set(ByVal Value As String)
            ' In VB, = with Nothing treats Nothing as an empty string, so both null and "" skip
            ' the restore and keep the current field values.
            If Not (Value = Nothing) AndAlso Value.Length > 0 Then
                ' Any failure while parsing is swallowed. Fields already assigned keep their new
                ' values and the rest keep their old ones, so a truncated document can leave a
                ' partial restore.
                Try
                    Dim sr As New StringReader(Value)
                    Dim reader As New XmlTextReader(sr)
                    ' With no resolver, the reader does not fetch external resources that the text
                    ' refers to.
                    reader.XmlResolver = Nothing
                    ' Elements must appear in exactly the order the getter writes them.
                    ' ReadStartElement and ReadElementString throw on any other name or order.
                    reader.ReadStartElement("CompareColumns")
                    _referenceVar = reader.ReadElementString("ReferenceVariable")
                    _withVar = reader.ReadElementString("WithVariable")
                    ' XmlConvert.ToBoolean accepts true/false and 1/0. Any other text throws, and
                    ' the restore stops at that point.
                    _allStats = XmlConvert.ToBoolean(reader.ReadElementString("AllStats"))
                    _briefSummary = XmlConvert.ToBoolean(reader.ReadElementString("BriefSummary"))
                    reader.ReadEndElement()
                    reader.Close()
                Catch
                End Try
            End If
        End Set
    End Property
    '*------------------------------------------------------------------------------------------*/

End Class

End Namespace
