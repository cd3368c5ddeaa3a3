Imports System
Imports System.IO
Imports System.Text
Imports System.Xml
Imports System.Reflection
Imports System.Collections.Generic
Imports System.Windows.Forms
Imports SAS.Shared.AddIns


Namespace MergeData

Public Class MergeDataTask
    Implements ISASTask, ISASTaskAddIn, ISASTaskDescription

#Region " Constant Class Properties "

    ''' <summary>
    ''' sLabel is the only one of these that can change at run time, through Label. It also becomes
    ''' the dialog title.
    ''' </summary>
    Private sLabel As String = "Merge Data (VB.NET)"
    Private sAddInName As String = "Merge Data (VB.NET)"
    Private sAddInDescription As String = "Merge Data (VB.NET)"
    Private sProductsReq As String = "BASE"
    Private sProductsOpt As String = ""
    '----------Begin Microsoft Windows (Visual Basic .NET) metadata---------
    Private sTaskName As String = "Merge Data (VB.NET)"
    Private sCategory As String = "SAS Custom Task"
    Private sTaskDescription As String = "Merge Data (VB.NET)"
    Private sFriendlyName As String = "Merge Data (VB.NET)"
    Private sWhatIsDescription As String = "The Merge Data Custom Example Task uses the SAS DATA step to accomplish simple match merges.  This example is implemented with VB.NET."
    '----------End Microsoft Windows (Visual Basic .NET) metadata---------

#End Region

    Public Sub New()
        MyBase.New()
    End Sub

    ' Called optionally right after instantiating.
    Public Function Initialize() As Boolean Implements SAS.Shared.AddIns.ISASTaskAddIn.Initialize
        ' Create a random output filename which can be used to prevent write-lock errors when subsequently running the task
        ' Since there is no UI in the DO routine, there would otherwise be no way to change the output name.
        Dim randomGenerator As New Random
        ' Next's upper bound is exclusive, so the suffix runs from 1000 to 99999, giving names
        ' like "MERGEDATA4821".
        Me.sOutputMemberName = "MERGEDATA" + randomGenerator.Next(1000, 100000).ToString

        Return True
    End Function

#Region " ISASTask Interface Properties and Methods "

    Private consumer As ISASTaskConsumer = Nothing

    ' Shown in Flow window
    Public Property Label() As String Implements SAS.Shared.AddIns.ISASTask.Label
        Get
            Return sLabel
        End Get
        Set(ByVal Value As String)
            sLabel = Value
        End Set
    End Property

    Public ReadOnly Property OutputDataCount() As Integer Implements SAS.Shared.AddIns.ISASTask.OutputDataCount
        Get
            Return 1
        End Get
    End Property

    ''' <summary>
    ''' Index is ignored, because OutputDataCount reports a single output. Source becomes something
    ''' like "WORK.MERGEDATA4821".
    ''' </summary>
    Public Function OutputDataInfo(ByVal Index As Integer, ByRef Source As String, ByRef Label As String) As SAS.Shared.AddIns.OutputData Implements SAS.Shared.AddIns.ISASTask.OutputDataInfo

        ' Adding output data is optional.

        Source = _sOutputLibrary + "." + _sOutputMemberName
        Label = "Merged " + sOutputLibrary + "." + sOutputMemberName

        Return Nothing

    End Function


    ' Submits or receives dropped SAS code.
    Public ReadOnly Property RunLog() As String Implements SAS.Shared.AddIns.ISASTask.RunLog
        Get
            Return ""
        End Get
    End Property

    ''' <summary>
    ''' The code is rebuilt on every read from the current settings and the consumer's inputs.
    ''' Nothing is cached.
    ''' </summary>
    Public ReadOnly Property SasCode() As String Implements SAS.Shared.AddIns.ISASTask.SasCode
        Get
            Dim sb As StringBuilder
            ' Datasetorder and any other unlisted value fall through to the position merge.
            Select Case Me.MergeType
                Case eMergeType.CommonVariable
                    sb = GenerateCommonVariableMergeCode()
                Case eMergeType.CommonVariableMergeOutputMatches
                    sb = GenerateCommonVriableMergeOutputMatchesCode()
                Case eMergeType.MasterAndTransaction
                    sb = GenerateMasterAndTransactionCode()
                Case Else
                    sb = GenerateDatasetOrderCode()
            End Select
            Return sb.ToString()
        End Get
    End Property

    Public Function Show(ByVal Owner As IWin32Window) As ShowResult Implements SAS.Shared.AddIns.ISASTask.Show


        ' Show your user interface with the specified owner. If you use a 
        ' dialog box, display it modally and return ShowResult.strOK or
        ' ShowResult.strCancel.
        Dim dialog As New MergeDataTaskForm

        dialog.Text = sLabel
        ' This is the consumer stored by Connect. It is Nothing before Connect or after
        ' Disconnect.
        dialog.Consumer = Me._consumer

        dialog.taskModel = Me

        ' Any result other than OK, including closing the window, counts as cancel.
        Dim result As Windows.Forms.DialogResult = dialog.ShowDialog(Owner)
        dialog.Dispose()
        If result = Windows.Forms.DialogResult.OK Then
            Return ShowResult.strOK
        End If
        Return ShowResult.strCancel

    End Function

    Public Sub Terminate() Implements SAS.Shared.AddIns.ISASTask.Terminate


        ' Necessary only if the user interface file reference data or 
        ' other SAS resources.

    End Sub

    Public Property XmlState() As String Implements SAS.Shared.AddIns.ISASTask.XmlState
        Get
            Return WriteXML()
        End Get
        Set(ByVal Value As String)
            ReadXML(Value)
        End Set
    End Property

#End Region   ' ISASTask Interface Properties and Methods 

#Region " ISASTaskAddIn Interface Properties and Methods "

    Public ReadOnly Property AddInDescription() As String Implements SAS.Shared.AddIns.ISASTaskAddIn.AddInDescription
        Get
            Return sAddInDescription
        End Get
    End Property

    Public ReadOnly Property AddInName() As String Implements SAS.Shared.AddIns.ISASTaskAddIn.AddInName
        Get
            Return sAddInName
        End Get
    End Property

    Private _consumer As ISASTaskConsumer
    Private _label As String

    ' Creates a connection between the 
    Function Connect(ByVal Consumer As ISASTaskConsumer) As Boolean Implements SAS.Shared.AddIns.ISASTaskAddIn.Connect
        ' The code generators and the dialog rely on this reference. After Disconnect they see
        ' Nothing.
        _consumer = Consumer
        Return True
    End Function

    Public Sub Disconnect() Implements SAS.Shared.AddIns.ISASTaskAddIn.Disconnect
        _consumer = Nothing
    End Sub

    Public WriteOnly Property Language() As String Implements SAS.Shared.AddIns.ISASTaskAddIn.Language
        Set(ByVal Value As String)
            ' Do nothing
        End Set
    End Property

    Public Function Languages(ByRef Items As String()) As Integer Implements SAS.Shared.AddIns.ISASTaskAddIn.Languages
        ' The returned count must match the number of entries in Items.
        Items = New String() {"en-US"}

        Return 1
    End Function

    Public ReadOnly Property VisibleInManager() As Boolean Implements SAS.Shared.AddIns.ISASTaskAddIn.VisibleInManager
        Get
            Return True
        End Get
    End Property

#End Region   ' ISASTaskAddIn Interface Properties and Methods 

#Region " ISASTaskDescription Interface Properties and Methods "

    ' Identifies the task. The ID must be 36 characters wide and contain a standard 
    ' string representation of a globally unique identifier (GUID).
    Public ReadOnly Property Clsid() As String Implements SAS.Shared.AddIns.ISASTaskDescription.Clsid
        Get
            Return "8413E3D1-CE59-4574-A07A-A0DBC84FED55"
        End Get
    End Property

    Public ReadOnly Property FriendlyName() As String Implements SAS.Shared.AddIns.ISASTaskDescription.FriendlyName
        Get
            Return sFriendlyName
        End Get
    End Property

    ' Identifies whether a task produces listing output.
    Public ReadOnly Property GeneratesListOutput() As Boolean Implements SAS.Shared.AddIns.ISASTaskDescription.GeneratesListOutput
        Get
            Return True
        End Get
    End Property

    ' Identifies whether a task produces SAS code.
    Public ReadOnly Property GeneratesSasCode() As Boolean Implements SAS.Shared.AddIns.ISASTaskDescription.GeneratesSasCode
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property IconAssembly() As String Implements SAS.Shared.AddIns.ISASTaskDescription.IconAssembly
        Get
            Return System.Reflection.Assembly.GetExecutingAssembly.Location()
        End Get
    End Property

    ' The name of the internal icon to use for the visual component of the 
    ' task in the Task List and the Process Flow.
    Public ReadOnly Property IconName() As String Implements SAS.Shared.AddIns.ISASTaskDescription.IconName
        Get
            ' Must match the name of the icon embedded as a manifest resource in the assembly at
            ' IconAssembly.
            Return "CYDALIA.CustomTasks.MergeDataTask.ico"
        End Get
    End Property

    Public ReadOnly Property MajorVersion() As Integer Implements SAS.Shared.AddIns.ISASTaskDescription.MajorVersion
        Get
            Return 1
        End Get
    End Property


    Public ReadOnly Property MinorVersion() As Integer Implements SAS.Shared.AddIns.ISASTaskDescription.MinorVersion
        Get
            Return 0
        End Get
    End Property

    ' Identifies how many numeric columns, as a minimum, must exist in the data table 
    ' that is available to a task.
    Public ReadOnly Property NumericColsRequired() As Integer Implements SAS.Shared.AddIns.ISASTaskDescription.NumericColsRequired
        Get
            Return 0
        End Get
    End Property

    ' Identifies the SAS procedures used.
    Public ReadOnly Property ProcsUsed() As String Implements SAS.Shared.AddIns.ISASTaskDescription.ProcsUsed
        Get
            Return ""
        End Get
    End Property

    ' Identifies the optional SAS products that the task requires.
    Public ReadOnly Property ProductsOptional() As String Implements SAS.Shared.AddIns.ISASTaskDescription.ProductsOptional
        Get
            Return sProductsOpt
        End Get
    End Property

    ' Identifies the required SAS products.
    Public ReadOnly Property ProductsRequired() As String Implements SAS.Shared.AddIns.ISASTaskDescription.ProductsRequired
        Get
            Return sProductsReq
        End Get
    End Property

    ' Identifies whether a task requires input data.
    Public ReadOnly Property RequiresData() As Boolean Implements SAS.Shared.AddIns.ISASTaskDescription.RequiresData
        Get
            Return False
        End Get
    End Property

    ' Identifies the base task category from which a subtask is derived.
    Public ReadOnly Property StandardCategory() As Boolean Implements SAS.Shared.AddIns.ISASTaskDescription.StandardCategory
        Get
            Return False
        End Get
    End Property

    ' Identifies the path in the Task List where a task appears.
    Public ReadOnly Property TaskCategory() As String Implements SAS.Shared.AddIns.ISASTaskDescription.TaskCategory
        Get
            Return sCategory
        End Get
    End Property

    ' Identifies a task's description.
    Public ReadOnly Property TaskDescription() As String Implements SAS.Shared.AddIns.ISASTaskDescription.TaskDescription
        Get
            Return sTaskDescription
        End Get
    End Property

    ' The name of the datatable in the Task List and the Process Flow. Latin-1 
    ' characters can be used in a task name. You can use Unicode characters if the 
    ' environment variable ENCODING=UTF8 precedes the character. Use a backward 
    ' slash to separate the name from other tasks names that need to be grouped 
    ' together in the Task List or Process Flow. This name will be typically the same 
    ' name as Label, FriendlyName.
    Public ReadOnly Property TaskName() As String Implements SAS.Shared.AddIns.ISASTaskDescription.TaskName
        Get
            Return sTaskName
        End Get
    End Property

    'Returns the generic access type for a task.
    Public ReadOnly Property TaskType() As SAS.Shared.AddIns.ShowType Implements SAS.Shared.AddIns.ISASTaskDescription.TaskType
        Get

            Return ShowType.ShowModal

        End Get
    End Property

    ' If present, indicates whether a task has been validated.	
    Public ReadOnly Property Validation() As String Implements SAS.Shared.AddIns.ISASTaskDescription.Validation
        Get
            Return ""
        End Get
    End Property

    ' Identifies the extended properties description that appears when clicking the
    ' WHAT IS link for a task in the Task List.
    Public ReadOnly Property WhatIsDescription() As String Implements SAS.Shared.AddIns.ISASTaskDescription.WhatIsDescription
        Get
            Return sWhatIsDescription
        End Get
    End Property

#End Region   ' ISASTaskDescription Interface Properties and Methods 

    ''' <summary>
    ''' Values are persisted by member name, so renaming a member changes saved XML. ReadXML maps
    ''' names it does not know to Datasetorder.
    ''' </summary>
    Public Enum eMergeType
        CommonVariable = 0
        Datasetorder = 1
        MasterAndTransaction = 2
        CommonVariableMergeOutputMatches = 3
    End Enum

    Private _sID As String           ' Name assigned to the task.
    Private _sOutputServer As String = "LOCAL"   ' Name of the server the data will be saved to.
    Private _sOutputLibrary As String = "WORK"   ' Name of the library the data will be saved to.
    ''' <summary>
    ''' This default is replaced by Initialize when the host calls it, and again by ReadXML when
    ''' saved state is restored.
    ''' </summary>
    Private _sOutputMemberName As String = "MERGEDATA" ' Name of the SAS dataset to merge to.
    Private _eMergeType As eMergeType = eMergeType.CommonVariable

    ' Called by Process Flow to save the state of the task. 
    ' The state should be stored in XML format, in a manner that will allow
    ' the Read method to return the object to its previous state.
    ' The returned XML must be well-formed.
    Private Function WriteXML() As String
        Dim sWriter As New System.IO.StringWriter()
        Dim objXMLWriter As New System.Xml.XmlTextWriter(sWriter)

        ' Element names and order here are the contract ReadXML parses. Change both together, or
        ' saved tasks will stop restoring.
        objXMLWriter.WriteStartElement("MergeDataTask")
        objXMLWriter.WriteElementString("ID", sID)
        objXMLWriter.WriteElementString("OutputServer", sOutputServer)
        objXMLWriter.WriteElementString("OutputLibrary", sOutputLibrary)
        objXMLWriter.WriteElementString("OutputMemberName", sOutputMemberName)
        ' MergeType is saved by enum name, for example "MasterAndTransaction", not by number.
        objXMLWriter.WriteElementString("MergeType", MergeType.ToString)
        objXMLWriter.WriteEndElement()
        objXMLWriter.Close()
        Return sWriter.ToString()
    End Function

    ' Called by Process Flow to regenerate the task at a prior state.
    ' If a task does not restore state information successfully, 
    ' Process Flow returns a blank SAS program and stops. 
    Private Function ReadXML(ByVal xml As String) As String
        ' Null or empty state leaves every setting as it is.
        If (Not xml Is Nothing AndAlso xml.Length > 0) Then
            ' Values are assigned as they are read, so a failure partway keeps the fields read
            ' before it and the current values of the rest. Nothing is rolled back.
            Try
                Dim elem As String
                Dim objStringReader As New System.IO.StringReader(xml)
                Dim objXMLReader As New System.Xml.XmlTextReader(objStringReader)
                ' ReadStartElement and each ReadElementString must meet the elements in exactly
                ' the order WriteXML writes them: ID, OutputServer, OutputLibrary,
                ' OutputMemberName, MergeType. A missing, renamed or reordered element throws and
                ' ends the read.
                objXMLReader.ReadStartElement("MergeDataTask")
                Me.sID = objXMLReader.ReadElementString("ID")
                Me.sOutputServer = objXMLReader.ReadElementString("OutputServer")
                Me.sOutputLibrary = objXMLReader.ReadElementString("OutputLibrary")
                Me.sOutputMemberName = objXMLReader.ReadElementString("OutputMemberName")
                elem = objXMLReader.ReadElementString("MergeType")
                ' Any name not listed, including "Datasetorder" and empty text, restores as
                ' Datasetorder.
                Select Case elem
                    Case "CommonVariable"
                        Me.MergeType = eMergeType.CommonVariable
                    Case "CommonVariableMergeOutputMatches"
                        Me.MergeType = eMergeType.CommonVariableMergeOutputMatches
                    Case "MasterAndTransaction"
                        Me.MergeType = eMergeType.MasterAndTransaction
                    Case Else
                        Me.MergeType = eMergeType.Datasetorder

                End Select
                objXMLReader.ReadEndElement()
                objXMLReader.Close()

            Catch
                ' no element found -- do nothing
            End Try

        End If
    End Function

#Region "SAS Code Generators"
    ''' <summary>
    ''' This emits one macro variable per input (_DS1.._DSn) and sorts each input by &amp;_ID into
    ''' WORK.SORTSortedDSn. It then merges the sorted copies BY &amp;_ID, since a BY merge needs
    ''' inputs sorted by the BY variable. Numbering is 1-based in every loop so the names match.
    ''' </summary>
    Private Function GenerateCommonVariableMergeCode() As StringBuilder
        Dim sb As New Text.StringBuilder()

        ' With no consumer connected, the builder stays empty and SasCode returns "".
        Dim consumer2 As ISASTaskConsumer2 = Me._consumer
        If Not consumer2 Is Nothing Then


            Dim numDataSets As Integer = consumer2.InputData.Length


            For i As Integer = 0 To numDataSets - 1

                sb.Append(String.Format("%let _DS{0}={1};" & vbCrLf, i + 1, consumer2.InputData(i).File))

            Next

            ' sID is inserted as is into the BY statements as the key variable list.
            sb.Append(String.Format("%let _ID={0};" & vbCrLf & "%let _OUTLIBRARY={1};" & vbCrLf & "%let _OUTMEMNAME={2};" & vbCrLf, Me.sID, Me.sOutputLibrary, Me.sOutputMemberName))
            sb.Append(vbCrLf)
            sb.Append("/* ------------------------------------------------------------------- " & vbCrLf)
            sb.Append(vbTab & "  Sort the data by the common ID variable... " & vbCrLf)
            sb.Append("------------------------------------------------------------------- */ " & vbCrLf)
            sb.Append(vbCrLf)
            For i As Integer = 0 To numDataSets - 1
                sb.Append(String.Format("PROC SORT DATA=&_DS{0} " & vbCrLf, i + 1))
                ' Placeholder {0} appears twice. For the first input this writes:
                ' OUT=WORK.SORTSortedDS1(LABEL="Sorted &_DS1"). Double quotes let SAS resolve the
                ' macro reference in the label.
                sb.Append(String.Format(vbTab & "OUT=WORK.SORTSortedDS{0}(LABEL=""Sorted &_DS{0}"");" & vbCrLf, i + 1))
                sb.Append(vbTab & "BY &_ID; " & vbCrLf)
                sb.Append("RUN; " & vbCrLf)
                sb.Append(vbCrLf)
            Next

            sb.Append("/* ------------------------------------------------------------------- " & vbCrLf)
            sb.Append(vbTab & "Merge the Data... " & vbCrLf)
            sb.Append("------------------------------------------------------------------- */ " & vbCrLf)
            sb.Append(vbCrLf)
            ' The first dot ends the macro reference and the second separates library from member.
            ' For example, WORK and MERGEDATA4821 give WORK.MERGEDATA4821.
            sb.Append("DATA &_OUTLIBRARY..&_OUTMEMNAME; " & vbCrLf)
            sb.Append(vbTab & "MERGE")
            For i As Integer = 0 To numDataSets - 1
                sb.Append(String.Format(" WORK.SORTSortedDS{0}", i + 1))
            Next
            sb.Append("; " & vbCrLf)
            sb.Append(vbTab & "BY &_ID; " & vbCrLf)
            sb.Append("RUN; " & vbCrLf)
            sb.Append(vbCrLf)
            sb.Append("/* ------------------------------------------------------------------- " & vbCrLf)
            sb.Append(vbTab & "Show the merged data... " & vbCrLf)
            sb.Append("------------------------------------------------------------------- */ " & vbCrLf)
            sb.Append(vbCrLf)
            sb.Append("PROC PRINT DATA=&_OUTLIBRARY..&_OUTMEMNAME NOOBS; " & vbCrLf)
            sb.Append("RUN; " & vbCrLf)
        End If

        Return sb
    End Function
    Private Function GenerateCommonVriableMergeOutputMatchesCode() As StringBuilder
        Dim sb As New Text.StringBuilder()
        Dim consumer2 As ISASTaskConsumer2 = Me._consumer
        If Not consumer2 Is Nothing Then
            Dim numDataSets As Integer = consumer2.InputData.Length


            For i As Integer = 0 To numDataSets - 1
                sb.Append(String.Format("%let _DS{0}={1};" & vbCrLf, i + 1, consumer2.InputData(i).File))
            Next


            sb.Append(String.Format("%let _ID={0};" & vbCrLf & "%let _OUTLIBRARY={1};" & vbCrLf & "%let _OUTMEMNAME={2};" & vbCrLf, Me.sID, Me.sOutputLibrary, Me.sOutputMemberName))
            sb.Append(vbCrLf)
            sb.Append("/* ------------------------------------------------------------------- " & vbCrLf)
            sb.Append(vbTab & "  Sort the data by the common ID variable... " & vbCrLf)
            sb.Append("------------------------------------------------------------------- */ " & vbCrLf)
            sb.Append(vbCrLf)
            For i As Integer = 0 To numDataSets - 1
                sb.Append(String.Format("PROC SORT DATA=&_DS{0} " & vbCrLf, i + 1))
                sb.Append(String.Format(vbTab & "OUT=WORK.SORTSortedDS{0}(LABEL=""Sorted &_DS{0}"");" & vbCrLf, i + 1))
                sb.Append(vbTab & "BY &_ID; " & vbCrLf)
                sb.Append("RUN; " & vbCrLf)
                sb.Append(vbCrLf)
            Next


            sb.Append("/* ------------------------------------------------------------------- " & vbCrLf)
            sb.Append(vbTab & "Merge the Data..." & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbCrLf)
            sb.Append(vbTab & "The IN= variable is a boolean flag that resets when a BY-Group" & vbTab & vbTab & vbCrLf)
            sb.Append(vbTab & "changes. To output only matches from the MERGE, test for the" & vbTab & vbTab & vbCrLf)
            sb.Append(vbTab & "condition that the current BY-Group is found in all data sets." & vbTab & vbTab & vbCrLf)
            sb.Append("------------------------------------------------------------------- */ " & vbCrLf)
            sb.Append(vbCrLf)
            sb.Append("DATA &_OUTLIBRARY..&_OUTMEMNAME; " & vbCrLf)
            sb.Append(vbTab & "MERGE")
            For i As Integer = 0 To numDataSets - 1
                ' Each input gets its own flag, named after its 1-based position, so the IF below
                ' can refer to it. For example: WORK.SORTSortedDS2 (IN=IN2).
                sb.Append(String.Format(" WORK.SORTSortedDS{0} (IN=IN{0})", i + 1))
            Next
            sb.Append("; " & vbCrLf)
            sb.Append(vbTab & "BY &_ID; " & vbCrLf)
            sb.Append(vbTab & "IF")
            ' The loop writes every flag followed by "and", and the last flag is appended once
            ' more to close the expression. With 3 inputs this gives "IF IN1 and IN2 and IN3 and
            ' IN3;". Only BY groups found in every input are kept.
            For i As Integer = 0 To numDataSets - 1
                sb.Append(String.Format(" IN{0} and", i + 1))
            Next
            sb.Append(String.Format(" IN{0}; " & vbCrLf, numDataSets))
            sb.Append("RUN; " & vbCrLf)
            sb.Append(vbCrLf)
            sb.Append("/* ------------------------------------------------------------------- " & vbCrLf)
            sb.Append(vbTab & "Show the merged data... " & vbCrLf)
            sb.Append("------------------------------------------------------------------- */ " & vbCrLf)
            sb.Append(vbCrLf)
            sb.Append("PROC PRINT DATA=&_OUTLIBRARY..&_OUTMEMNAME NOOBS; " & vbCrLf)
            sb.Append("RUN; " & vbCrLf)
        End If
        Return sb
    End Function

    ''' <summary>
    ''' The first input table is the master. All inputs are sorted by the ID variable first, as in
    ''' the other keyed merges.
    ''' </summary>
    Private Function GenerateMasterAndTransactionCode() As StringBuilder
        Dim sb As New Text.StringBuilder()
        Dim consumer2 As ISASTaskConsumer2 = Me._consumer
        If Not consumer2 Is Nothing Then


            Dim numDataSets As Integer = consumer2.InputData.Length


            For i As Integer = 0 To numDataSets - 1

                sb.Append(String.Format("%let _DS{0}={1};" & vbCrLf, i + 1, consumer2.InputData(i).File))

            Next

            sb.Append(String.Format("%let _ID={0};" & vbCrLf & "%let _OUTLIBRARY={1};" & vbCrLf & "%let _OUTMEMNAME={2};" & vbCrLf, Me.sID, Me.sOutputLibrary, Me.sOutputMemberName))
            sb.Append(vbCrLf)
            sb.Append("/* ------------------------------------------------------------------- " & vbCrLf)
            sb.Append(vbTab & "  Sort the data by the common ID variable... " & vbCrLf)
            sb.Append("------------------------------------------------------------------- */ " & vbCrLf)
            sb.Append(vbCrLf)
            For i As Integer = 0 To numDataSets - 1
                sb.Append(String.Format("PROC SORT DATA=&_DS{0} " & vbCrLf, i + 1))
                sb.Append(String.Format(vbTab & "OUT=WORK.SORTSortedDS{0}(LABEL=""Sorted &_DS{0}"");" & vbCrLf, i + 1))
                sb.Append(vbTab & "BY &_ID; " & vbCrLf)
                sb.Append("RUN; " & vbCrLf)
                sb.Append(vbCrLf)
            Next
            sb.Append("/* ------------------------------------------------------------------- " & vbCrLf)
            sb.Append(vbTab & "Merge the Data... " & vbCrLf)
            sb.Append("------------------------------------------------------------------- */ " & vbCrLf)
            sb.Append(vbCrLf)
            sb.Append("DATA &_OUTLIBRARY..&_OUTMEMNAME; " & vbCrLf)
            sb.Append(vbTab & "INMASTER=0;" & vbCrLf)
            sb.Append(vbTab & "MERGE")
            sb.Append(String.Format(" WORK.SORTSortedDS1(IN=INMASTER)"))
            For i As Integer = 1 To numDataSets - 1
                sb.Append(String.Format(" WORK.SORTSortedDS{0}", i + 1))
            Next
            sb.Append("; " & vbCrLf)
            sb.Append(vbTab & "BY &_ID; " & vbCrLf)
            ' Only BY groups that occur in the first input, the master, are written.
            sb.Append(vbTab & "IF INMASTER; " & vbCrLf)
            sb.Append("RUN; " & vbCrLf)
            sb.Append(vbCrLf)
            sb.Append("/* ------------------------------------------------------------------- " & vbCrLf)
            sb.Append(vbTab & "Show the merged data... " & vbCrLf)
            sb.Append("------------------------------------------------------------------- */ " & vbCrLf)
            sb.Append(vbCrLf)
            sb.Append("PROC PRINT DATA=&_OUTLIBRARY..&_OUTMEMNAME NOOBS; " & vbCrLf)
            sb.Append("RUN; " & vbCrLf)
        End If

        Return sb
    End Function
    ''' <summary>
    ''' There is no BY statement and no sort, so rows are paired by position. The output has as many
    ''' rows as the longest input, and no ID variable is needed.
    ''' </summary>
    Private Function GenerateDatasetOrderCode() As StringBuilder
        Dim sb As New Text.StringBuilder()
        Dim consumer2 As ISASTaskConsumer2 = Me._consumer
        If Not consumer2 Is Nothing Then

            Dim numDataSets As Integer = consumer2.InputData.Length



            For i As Integer = 0 To numDataSets - 1

                sb.Append(String.Format("%let _DS{0}={1};" & vbCrLf, i + 1, consumer2.InputData(i).File))

            Next

            sb.Append(String.Format("%let _OUTLIBRARY={0};" & vbCrLf & "%let _OUTMEMNAME={1};" & vbCrLf, Me.sOutputLibrary, Me.sOutputMemberName))
            sb.Append("/* ------------------------------------------------------------------- " & vbCrLf)
            sb.Append(vbTab & "Merge the Data... " & vbCrLf)
            sb.Append("------------------------------------------------------------------- */ " & vbCrLf)
            sb.Append(vbCrLf)
            sb.Append("DATA &_OUTLIBRARY..&_OUTMEMNAME; " & vbCrLf)
            sb.Append(vbTab & "MERGE")
            For i As Integer = 0 To numDataSets - 1
                ' The macro variables point at the original inputs, because this mode creates no
                ' sorted copies.
                sb.Append(String.Format(" &_DS{0}", i + 1))
            Next
            sb.Append("; " & vbCrLf)
            sb.Append("RUN; " & vbCrLf)
            sb.Append(vbCrLf)
            sb.Append("/* ------------------------------------------------------------------- " & vbCrLf)
            sb.Append(vbTab & "Show the merged data... " & vbCrLf)
            sb.Append("------------------------------------------------------------------- */ " & vbCrLf)
            sb.Append(vbCrLf)
            sb.Append("PROC PRINT DATA=&_OUTLIBRARY..&_OUTMEMNAME NOOBS; " & vbCrLf)
            sb.Append("RUN; " & vbCrLf)
        End If

        Return sb
    End Function
#End Region

    ' we want to expose these public properties so that the dialog can set them
    Public Property sID() As String
        Get
            Return _sID
        End Get
        Set(ByVal Value As String)
            _sID = Value
        End Set
    End Property
    Public Property sOutputServer() As String
        Get
            Return _sOutputServer
        End Get
        Set(ByVal Value As String)
            _sOutputServer = Value
        End Set
    End Property
    Public Property sOutputLibrary() As String
        Get
            Return _sOutputLibrary
        End Get
        Set(ByVal Value As String)
            _sOutputLibrary = Value
        End Set
    End Property
    Public Property sOutputMemberName() As String
        Get
            Return _sOutputMemberName
        End Get
        Set(ByVal Value As String)
            _sOutputMemberName = Value
        End Set
    End Property

    Public Property MergeType() As eMergeType
        Get
            Return _eMergeType
        End Get
        Set(ByVal value As eMergeType)
            If value <> _eMergeType Then
                _eMergeType = value
            End If
        End Set
    End Property

End Class

End Namespace
