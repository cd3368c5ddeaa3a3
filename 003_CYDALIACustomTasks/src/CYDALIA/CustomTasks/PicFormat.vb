' Defines a SAS add-in task that collects the settings for a PICTURE format, lets the user edit
' them in a wizard dialog, and turns them into PROC FORMAT code. RangeItem, GeneralParameters and
' DefinitionParameters are plain data holders, and PicFormat owns one instance of each of the last
' two between dialog sessions. The host must call Connect before Show, because Show refuses to run
' without a consumer. XmlState saves and restores the same fields through WriteXML and ReadXML,
' which must keep the same element order. SasCode rebuilds the code from the current fields on
' each read, through BuildSASCode and BuildSASCodeForRange.
Imports SAS.Shared.AddIns
Imports System.IO
Imports System.Text
Imports System.Windows.Forms
Imports System.Xml

Namespace CYDALIA.CustomTasks
#Region "RangeItem, GeneralParameters, DefinitionParameters Classes"
	''' <summary>
	''' One row of the picture definition. Low and High mean the bound is open (LOW or HIGH), and
	''' then StartValue or EndValue is ignored. The Include flags decide whether a closed bound is
	''' inclusive. Mask is the picture, and the Use flags gate the matching option values.
	''' </summary>
	Public Class RangeItem
		Public Low As Boolean
		Public StartValue As Double
		Public IncludeStartValue As Boolean
		Public High As Boolean
		Public EndValue As Double
		Public IncludeEndValue As Boolean
		Public Mask As String
		Public NoEdit As Boolean
		Public UseFillChar As Boolean
		Public FillChar As Char
		Public UsePrefix As Boolean
		Public Prefix As String
		Public UseMultiplier As Boolean
		Public Multiplier As Double

		Public Sub New()
			Reset()
		End Sub

		''' <summary>
		''' Copies every field one by one. All fields are value types or immutable strings, so the
		''' copy can be edited without affecting the original.
		''' </summary>
		Public Function Clone() As RangeItem
			Dim r As New RangeItem()
			r.Low = Low
			r.StartValue = StartValue
			r.IncludeStartValue = IncludeStartValue
			r.High = High
			r.EndValue = EndValue
			r.IncludeEndValue = IncludeEndValue
			r.Mask = Mask
			r.NoEdit = NoEdit
			r.UseFillChar = UseFillChar
			r.FillChar = FillChar
			r.UsePrefix = UsePrefix
			r.Prefix = Prefix
			r.UseMultiplier = UseMultiplier
			r.Multiplier = Multiplier
			Return r
		End Function

		''' <summary>
		''' Compares only the two bounds. Mask and the options are not part of the comparison.
		''' </summary>
		Public Function IsEqualTo(ByVal otherRange As RangeItem) As Boolean
			Return (IsStartEqualTo(otherRange) And IsEndEqualTo(otherRange))
		End Function

		''' <summary>
		''' Two starts match when both are open at LOW, whatever StartValue holds, or when both are
		''' closed with the same value and inclusion. For example, Low=True with StartValue 5
		''' matches Low=True with StartValue 9. Values are compared with exact Double equality.
		''' </summary>
		Public Function IsStartEqualTo(ByVal otherRange As RangeItem) As Boolean
			If ((Low = otherRange.Low And Low) Or (Low = otherRange.Low And (Not Low) And (StartValue = otherRange.StartValue) And (IncludeStartValue = otherRange.IncludeStartValue))) Then
				Return True
			End If
			Return False
		End Function

		''' <summary>
		''' Mirrors IsStartEqualTo for the end bound: both open at HIGH, or both closed with an
		''' equal EndValue and IncludeEndValue.
		''' </summary>
		Public Function IsEndEqualTo(ByVal otherRange As RangeItem) As Boolean
			If ((High = otherRange.High And High) Or (High = otherRange.High And (Not High) And (EndValue = otherRange.EndValue) And (IncludeEndValue = otherRange.IncludeEndValue))) Then
				Return True
			End If
			Return False
		End Function

		''' <summary>
		''' A row whose mask is blank after trimming and which lacks NOEDIT counts as not filled in,
		''' and BuildSASCodeForRange skips it. Mask must be non-Nothing here, and both Reset and
		''' ReadXML assign it a string.
		''' </summary>
		Public ReadOnly Property IsUndefinedRange() As Boolean
			Get
				Return ((Mask.Trim().Length = 0) And (Not NoEdit))
			End Get
		End Property

		''' <summary>
		''' Defaults to an inclusive LOW-HIGH range with an empty mask, a space fill character and
		''' multiplier 1. A freshly constructed row is therefore undefined until a mask or NoEdit is
		''' set.
		''' </summary>
		Public Sub Reset()
			Low = True
			StartValue = 0
			IncludeStartValue = True
			High = True
			EndValue = 0
			IncludeEndValue = True
			Mask = String.Empty
			NoEdit = False
			UseFillChar = False
			FillChar = " "c
			UsePrefix = False
			Prefix = String.Empty
			UseMultiplier = False
			Multiplier = 1
		End Sub
	End Class

	''' <summary>
	''' Statement-level settings for the PICTURE line. The width values 12, 1 and 40 are written to
	''' the code only when the matching Use flag is True.
	''' </summary>
	Public Class GeneralParameters
		Public FormatName As String
		Public PictureType As Integer
		Public ServerName As String
		Public LibraryName As String
		Public UseDefaultWidth As Boolean
		Public DefaultWidth As Integer
		Public UseMinimumWidth As Boolean
		Public MinimumWidth As Integer
		Public UseMaximumWidth As Boolean
		Public MaximumWidth As Integer

		Public Sub New()
			FormatName = String.Empty
			' Stored as an Integer and compared against PictureTypes members when the code is
			' generated and bounds are formatted.
			PictureType = PictureTypes.Numeric
			ServerName = String.Empty
			LibraryName = String.Empty
			UseDefaultWidth = False
			DefaultWidth = 12
			UseMinimumWidth = False
			MinimumWidth = 1
			UseMaximumWidth = False
			MaximumWidth = 40
		End Sub
	End Class

	''' <summary>
	''' Range rows plus the missing and OTHER labels. RangeItems is an untyped ArrayList whose
	''' entries are cast back to RangeItem when read.
	''' </summary>
	Public Class DefinitionParameters
		Public RangeItems As ArrayList
		Public UseMissingLabel As Boolean
		Public MissingLabel As String
		Public UseOTHERLabel As Boolean
		Public OTHERLabel As String
		Public TestValues() As Double

		Public Sub New()
			RangeItems = New ArrayList
			' Seeds one default row, which is undefined by RangeItem's rule, so a new task starts
			' with one editable but empty range.
			RangeItems.Add(New RangeItem)
			UseMissingLabel = False
			MissingLabel = String.Empty
			UseOTHERLabel = False
			OTHERLabel = String.Empty
			' Gives TestValues a zero-length array rather than Nothing, so WriteXML's GetLength(0)
			' returns 0 instead of failing.
			ReDim TestValues(-1)
		End Sub
	End Class
#End Region

	''' <summary>
	''' Bridges the host interfaces to the wizard form and keeps the settings and last wizard page
	''' between Show calls and saved states.
	''' </summary>
	Public Class PicFormat
		Implements ISASTask
		Implements ISASTaskAddin
		Implements ISASTaskDescription

		''' <summary>
		''' Set by Connect and cleared by Disconnect. Show throws while it is Nothing.
		''' </summary>
		Private _consumer As ISASTaskConsumer = Nothing
		Private GeneralParams As New GeneralParameters()
		Private DefinitionParams As New DefinitionParameters
		''' <summary>
		''' The wizard page to reopen on. It is saved in the XML state so a reopened task returns to
		''' the same page.
		''' </summary>
		Private CurrentPage As Integer = 1
		''' <summary>
		''' Used as the dialog title and exposed through the Label property.
		''' </summary>
		Private _label As String = "Create Picture Format"

#Region "ISASTask Implementation"
		Public ReadOnly Property RunLog() As String Implements ISASTask.RunLog
			Get
				Return Nothing
			End Get
		End Property

		''' <summary>
		''' Reading builds new XML from the current fields each time. Writing overwrites the fields
		''' in place via ReadXML, and empty or unreadable text leaves them as they are.
		''' </summary>
		Public Property XmlState() As String Implements ISASTask.XmlState
			Get
				Return WriteXML()
			End Get
			Set(ByVal Value As String)
				ReadXML(Value)
			End Set
		End Property

		Public Sub Terminate() Implements ISASTask.Terminate
		End Sub

		Public Function OutputDataInfo(ByVal Index As Integer, ByRef Source As String, ByRef Label As String) As OutputData Implements ISASTask.OutputDataInfo
			Source = Nothing
			Label = Nothing
			Return OutputData.Html
		End Function

		Public ReadOnly Property OutputDataCount() As Integer Implements ISASTask.OutputDataCount
			Get
				Return 0
			End Get
		End Property
#End Region

#Region "ISASTaskAddIn Implementation"
		''' <summary>
		''' Regenerated from the current parameters on every read, so it always reflects the last
		''' accepted dialog or restored state.
		''' </summary>
		Public ReadOnly Property SasCode() As String Implements ISASTaskAddin.SasCode
			Get
				Return BuildSASCode(GeneralParams, DefinitionParams)
			End Get
		End Property

		Public Function Initialize() As Boolean Implements ISASTaskAddin.Initialize
			' We can initialize our module-level variables in here, or load them
			' from the registry. For these purposes we have default values for these
			' variables initialized in their class definitions. This is also a good place
			' to perform license checking etc, in out of process task COM servers see the
			' discussion in the help documentation for more information on license 
			' enforcement.

			Return True
		End Function

		Public Function Show(ByVal Owner As System.Windows.Forms.IWin32Window) As ShowResult Implements ISASTaskAddin.Show
			' Create the form we are going to display, set its properties, and show it. 

			If _consumer Is Nothing Then
				' If there is no consumer, we cannot proceed at all and should
				' throw an AddinException.
				Throw New AddInException("No consumer available.", ErrorType.None)
			End If

			' The form receives the current parameter objects and the remembered page before it is
			' shown.
			Dim dlg As PicFormatWizardForm = New PicFormatWizardForm
			dlg.Text = _label
			dlg.Consumer = _consumer
			dlg.GeneralParams = GeneralParams
			dlg.DefinitionParams = DefinitionParams
			dlg.CurrentPage = CurrentPage

			' Only OK takes the form's parameter objects and page back into the task. The form is
			' disposed after those values have been read from it.
			If (DialogResult.OK = dlg.ShowDialog(Owner)) Then
				GeneralParams = dlg.GeneralParams
				DefinitionParams = dlg.DefinitionParams
				CurrentPage = dlg.CurrentPage
				dlg.Dispose()

				' Since the Add-in is "assigned to a server", we need to change the server name used by the consumer
				' to agree with the server selected in the Add-in.
				If (_consumer.AssignedServer <> GeneralParams.ServerName) Then _consumer.AssignedServer = GeneralParams.ServerName

				' Accepting the dialog asks the host to run the generated code immediately.
				Return ShowResult.RunNow
			End If

			' On any other result the task's fields are not reassigned, and the task reports a
			' cancel.
			dlg.Dispose()
			Return ShowResult.Canceled
		End Function

#Region "Localizable/Configurable Properties"
		''' <summary>
		''' The text shown in the dialog's title bar, defaulting to the task name.
		''' </summary>
		Public Property Label() As String Implements ISASTaskAddin.Label
			Get
				Return _label
			End Get
			Set(ByVal Value As String)
				_label = Value
			End Set
		End Property
#End Region

		Public ReadOnly Property VisibleInManager() As Boolean Implements ISASTaskAddin.VisibleInManager
			Get
				Return True
			End Get
		End Property

#End Region

#Region "ISASTaskAddInDefinition Implementation"
		Public ReadOnly Property AddInName() As String Implements ISASTaskAddin.AddInName
			Get
				Return "Create Picture Format"
			End Get
		End Property

		''' <summary>
		''' After this, Show throws until Connect supplies a consumer again.
		''' </summary>
		Public Sub Disconnect() Implements ISASTaskAddin.Disconnect
			' The version of the Disconnect function that accepts no parameters is deprecated,
			' but kept in the interface as optional (non-breaking change). This method will
			' still be called in the old code path.

			' Clear the member variable that "remembers" the consumer
			_consumer = Nothing
		End Sub

		''' <summary>
		''' Exactly one culture is reported, and the returned count of 1 matches the single array
		''' element.
		''' </summary>
		Public Function Languages(ByRef Items() As String) As Integer Implements ISASTaskAddin.Languages
			ReDim Items(0)
			Items(0) = "en-US"

			' We are not going to allow the user to override this. In the .NET world, you need
			' to know how to implement a great UI that has resource files (.resx). You can do 
			' this yourelf using the .resx files and allow the user to override the culture set
			' to localize the UI.
			Return 1
		End Function

		Public ReadOnly Property AddInDescription() As String Implements ISASTaskAddin.AddInDescription
			Get
				Return "Creates a PICTURE based SAS format."
			End Get
		End Property

		Public Function Connect(ByVal Consumer As ISASTaskConsumer) As Boolean Implements ISASTaskAddin.Connect
			_consumer = Consumer

			' This is the only way you can check for the consumer being Nothing
			' if this class is late-bound. Otherwise, you will get an error such as:
			' System.InvalidCastException: Specified cast is not valid.
			If (_consumer Is Nothing) Then Throw New AddInException("Did not receive a valid consumer in the Connect function.", ErrorType.None)
			Return True
		End Function

		Public WriteOnly Property Language() As String Implements ISASTaskAddin.Language
			Set(ByVal Value As String)
				' This version of the Language property is deprecated, but kept in the interface 
				' as optional (non-breaking change). This method is still called in the old code path.

				' See other comments in the Languages method for more information.
			End Set
		End Property

		Public ReadOnly Property ProductsRequired() As String Implements ISASTaskAddin.ProductsRequired
			Get
				Return "BASE"
			End Get
		End Property

		Public ReadOnly Property ProductsOptional() As String Implements ISASTaskAddin.ProductsOptional
			Get
				Return String.Empty
			End Get
		End Property

		''' <summary>
		''' Matches the PROC FORMAT step that BuildSASCode emits.
		''' </summary>
		Public ReadOnly Property ProcsUsed() As String Implements ISASTaskAddin.ProcsUsed
			Get
				Return "FORMAT"
			End Get
		End Property

		Public ReadOnly Property StandardCategory() As Boolean Implements ISASTaskAddin.StandardCategory
			Get
				Return False
			End Get
		End Property

		Public ReadOnly Property GeneratesListOutput() As Boolean Implements ISASTaskAddin.GeneratesListOutput
			Get
				Return False
			End Get
		End Property

		Public ReadOnly Property TaskName() As String Implements ISASTaskAddin.TaskName
			Get
				Return "Create Picture Format"
			End Get
		End Property

		Public ReadOnly Property Validation() As String Implements ISASTaskAddin.Validation
			Get
				Return "SAS Sample"
			End Get
		End Property

		Public ReadOnly Property TaskCategory() As String Implements ISASTaskAddin.TaskCategory
			Get
				Return "Add-in Examples"
			End Get
		End Property

		''' <summary>
		''' Points the host at this assembly's file, and IconName names the icon inside it.
		''' </summary>
		Public ReadOnly Property IconAssembly() As String Implements ISASTaskAddin.IconAssembly
			Get
				Return System.Reflection.Assembly.GetExecutingAssembly.Location
			End Get
		End Property

		Public ReadOnly Property IconName() As String Implements ISASTaskAddin.IconName
			Get
				Return "CYDALIA.CustomTasks.PicFormat.ico"
			End Get
		End Property

		Public ReadOnly Property Clsid() As String Implements ISASTaskAddin.Clsid
			Get
				Return "C1999BE1-D97B-469d-9A70-AA0F89810B4E"
			End Get
		End Property

		''' <summary>
		''' Consistent with Show, which blocks in ShowDialog until the user closes the wizard.
		''' </summary>
		Public ReadOnly Property TaskType() As ShowType Implements ISASTaskAddin.TaskType
			Get
				Return ShowType.Modal
			End Get
		End Property

		''' <summary>
		''' The format is built from the dialog settings alone, so no input table or numeric columns
		''' are needed.
		''' </summary>
		Public ReadOnly Property RequiresData() As Boolean Implements ISASTaskAddin.RequiresData
			Get
				Return False
			End Get
		End Property

		Public ReadOnly Property NumericColsRequired() As Integer Implements ISASTaskAddin.NumericColsRequired
			Get
				Return 0
			End Get
		End Property

		Public ReadOnly Property MajorVersion() As Integer Implements ISASTaskAddin.MajorVersion
			Get
				Return 1
			End Get
		End Property

		Public ReadOnly Property MinorVersion() As Integer Implements ISASTaskAddin.MinorVersion
			Get
				Return 0
			End Get
		End Property

		Public ReadOnly Property TaskDescription() As String Implements ISASTaskAddin.TaskDescription
			Get
				Return "Creates a PICTURE based SAS format."
			End Get
		End Property

		Public ReadOnly Property GeneratesSasCode() As Boolean Implements ISASTaskAddin.GeneratesSasCode
			Get
				Return True
			End Get
		End Property

		Public ReadOnly Property FriendlyName() As String Implements ISASTaskDescription.FriendlyName
			Get
				Return "Create Picture Format"
			End Get
		End Property

		Public ReadOnly Property WhatIsDescription() As String Implements ISASTaskDescription.WhatIsDescription
			Get
				Return "Creates a PICTURE based SAS format."
			End Get
		End Property

#End Region

#Region "Methods"
		''' <summary>
		''' Writes one PicFormat element whose children appear in a fixed order. ReadXML reads them
		''' back strictly in sequence, so any field added here must be added there at the same
		''' position. XmlConvert keeps numbers and booleans culture-invariant.
		''' </summary>
		Private Function WriteXML() As String
			Dim sw As New StringWriter()
			Dim writer As New XmlTextWriter(sw)
			writer.WriteStartElement("PicFormat")
			writer.WriteElementString("CurrentPage", XmlConvert.ToString(CurrentPage))
			writer.WriteElementString("FormatName", GeneralParams.FormatName)
			writer.WriteElementString("PictureType", XmlConvert.ToString(GeneralParams.PictureType))
			writer.WriteElementString("ServerName", GeneralParams.ServerName)
			writer.WriteElementString("LibraryName", GeneralParams.LibraryName)
			writer.WriteElementString("UseDefaultWidth", XmlConvert.ToString(GeneralParams.UseDefaultWidth))
			writer.WriteElementString("DefaultWidth", XmlConvert.ToString(GeneralParams.DefaultWidth))
			writer.WriteElementString("UseMinimumWidth", XmlConvert.ToString(GeneralParams.UseMinimumWidth))
			writer.WriteElementString("MinimumWidth", XmlConvert.ToString(GeneralParams.MinimumWidth))
			writer.WriteElementString("UseMaximumWidth", XmlConvert.ToString(GeneralParams.UseMaximumWidth))
			writer.WriteElementString("MaximumWidth", XmlConvert.ToString(GeneralParams.MaximumWidth))

			' The range rows are preceded by their count and named by index. For example, two rows
			' produce RangeItemCount 2, then RangeItem0 and RangeItem1.
			writer.WriteStartElement("RangeItems")
			writer.WriteElementString("RangeItemCount", XmlConvert.ToString(DefinitionParams.RangeItems.Count))
			Dim i As Integer
			For i = 0 To DefinitionParams.RangeItems.Count - 1
				writer.WriteStartElement(String.Format("RangeItem{0}", i.ToString(System.Globalization.NumberFormatInfo.InvariantInfo)))
				Dim item As RangeItem = DirectCast(DefinitionParams.RangeItems.Item(i), RangeItem)
				writer.WriteElementString("Low", XmlConvert.ToString(item.Low))
				writer.WriteElementString("StartValue", XmlConvert.ToString(item.StartValue))
				writer.WriteElementString("IncludeStartValue", XmlConvert.ToString(item.IncludeStartValue))
				writer.WriteElementString("High", XmlConvert.ToString(item.High))
				writer.WriteElementString("EndValue", XmlConvert.ToString(item.EndValue))
				writer.WriteElementString("IncludeEndValue", XmlConvert.ToString(item.IncludeEndValue))
				writer.WriteElementString("Mask", item.Mask)
				writer.WriteElementString("NoEdit", XmlConvert.ToString(item.NoEdit))
				writer.WriteElementString("UsePrefix", XmlConvert.ToString(item.UsePrefix))
				writer.WriteElementString("Prefix", item.Prefix)
				writer.WriteElementString("UseFillChar", XmlConvert.ToString(item.UseFillChar))
				' The fill character is stored as a one-character string, and ReadXML takes it
				' back with CChar.
				writer.WriteElementString("FillChar", CStr(item.FillChar))
				writer.WriteElementString("UseMultiplier", XmlConvert.ToString(item.UseMultiplier))
				writer.WriteElementString("Multiplier", XmlConvert.ToString(item.Multiplier))
				writer.WriteEndElement()
			Next i
			writer.WriteEndElement()

			writer.WriteElementString("UseMissingLabel", XmlConvert.ToString(DefinitionParams.UseMissingLabel))
			writer.WriteElementString("MissingLabel", DefinitionParams.MissingLabel)
			writer.WriteElementString("UseOTHERLabel", XmlConvert.ToString(DefinitionParams.UseOTHERLabel))
			writer.WriteElementString("OTHERLabel", DefinitionParams.OTHERLabel)

			writer.WriteStartElement("TestValueItems")
			' An empty TestValues array writes a count of 0 and no item elements.
			writer.WriteElementString("TestValueItemCount", XmlConvert.ToString(DefinitionParams.TestValues.GetLength(0)))
			Dim ii As Integer
			For ii = 0 To DefinitionParams.TestValues.GetLength(0) - 1
				writer.WriteElementString(String.Format("TestValueItem{0}", ii.ToString(System.Globalization.NumberFormatInfo.InvariantInfo)), XmlConvert.ToString(DefinitionParams.TestValues(ii)))
			Next ii
			writer.WriteEndElement()

			writer.WriteEndElement()
			' Closing the writer flushes the XML into the StringWriter before its text is taken.
			writer.Close()
			Return sw.ToString()
		End Function

		''' <summary>
		''' Nothing or empty text leaves the state untouched. Fields are assigned as they are read,
		''' and every exception is swallowed, so a failure partway leaves the earlier fields updated
		''' and the later ones at their previous values.
		''' </summary>
		Private Sub ReadXML(ByVal xml As String)
			If (Not xml Is Nothing AndAlso xml.Length > 0) Then
				Try
					Dim sr As New StringReader(xml)
					Dim reader As New XmlTextReader(sr)
					' Each ReadStartElement and ReadElementString call expects the exact element
					' name in WriteXML's order, so a reordered or renamed element raises an
					' exception and ends the load.
					reader.ReadStartElement("PicFormat")
					CurrentPage = XmlConvert.ToInt32(reader.ReadElementString("CurrentPage"))
					GeneralParams.FormatName = reader.ReadElementString("FormatName")
					GeneralParams.PictureType = XmlConvert.ToInt32(reader.ReadElementString("PictureType"))
					GeneralParams.ServerName = reader.ReadElementString("ServerName")
					GeneralParams.LibraryName = reader.ReadElementString("LibraryName")
					GeneralParams.UseDefaultWidth = XmlConvert.ToBoolean(reader.ReadElementString("UseDefaultWidth"))
					' Widths are parsed as Double and then rounded by CInt, which rounds halves to
					' even. For example, "12.5" becomes 12 and "13.5" becomes 14.
					GeneralParams.DefaultWidth = CInt(XmlConvert.ToDouble(reader.ReadElementString("DefaultWidth")))
					GeneralParams.UseMinimumWidth = XmlConvert.ToBoolean(reader.ReadElementString("UseMinimumWidth"))
					GeneralParams.MinimumWidth = CInt(XmlConvert.ToDouble(reader.ReadElementString("MinimumWidth")))
					GeneralParams.UseMaximumWidth = XmlConvert.ToBoolean(reader.ReadElementString("UseMaximumWidth"))
					GeneralParams.MaximumWidth = CInt(XmlConvert.ToDouble(reader.ReadElementString("MaximumWidth")))

					reader.ReadStartElement("RangeItems")
					Dim numRangeItems As Integer = XmlConvert.ToInt32(reader.ReadElementString("RangeItemCount"))
					' The list is cleared before filling, so a saved count of 0 leaves no rows,
					' unlike the constructor's single default row.
					DefinitionParams.RangeItems.Clear()
					Dim i As Integer
					For i = 0 To numRangeItems - 1
						reader.ReadStartElement(String.Format("RangeItem{0}", i.ToString(System.Globalization.NumberFormatInfo.InvariantInfo)))
						Dim rangeItem As New RangeItem
						rangeItem.Low = XmlConvert.ToBoolean(reader.ReadElementString("Low"))
						rangeItem.StartValue = XmlConvert.ToDouble(reader.ReadElementString("StartValue"))
						rangeItem.IncludeStartValue = XmlConvert.ToBoolean(reader.ReadElementString("IncludeStartValue"))
						rangeItem.High = XmlConvert.ToBoolean(reader.ReadElementString("High"))
						rangeItem.EndValue = XmlConvert.ToDouble(reader.ReadElementString("EndValue"))
						rangeItem.IncludeEndValue = XmlConvert.ToBoolean(reader.ReadElementString("IncludeEndValue"))
						rangeItem.Mask = reader.ReadElementString("Mask")
						rangeItem.NoEdit = XmlConvert.ToBoolean(reader.ReadElementString("NoEdit"))
						rangeItem.UsePrefix = XmlConvert.ToBoolean(reader.ReadElementString("UsePrefix"))
						rangeItem.Prefix = reader.ReadElementString("Prefix")
						rangeItem.UseFillChar = XmlConvert.ToBoolean(reader.ReadElementString("UseFillChar"))
						rangeItem.FillChar = CChar(reader.ReadElementString("FillChar"))
						rangeItem.UseMultiplier = XmlConvert.ToBoolean(reader.ReadElementString("UseMultiplier"))
						rangeItem.Multiplier = XmlConvert.ToDouble(reader.ReadElementString("Multiplier"))

						DefinitionParams.RangeItems.Add(rangeItem)

						reader.ReadEndElement()
					Next i

					reader.ReadEndElement()

					DefinitionParams.UseMissingLabel = XmlConvert.ToBoolean(reader.ReadElementString("UseMissingLabel"))
					DefinitionParams.MissingLabel = reader.ReadElementString("MissingLabel")
					DefinitionParams.UseOTHERLabel = XmlConvert.ToBoolean(reader.ReadElementString("UseOTHERLabel"))
					DefinitionParams.OTHERLabel = reader.ReadElementString("OTHERLabel")

					reader.ReadStartElement("TestValueItems")
					Dim testValueCount As Integer = XmlConvert.ToInt32(reader.ReadElementString("TestValueItemCount"))
					' ReDim to count minus one, so a count of 0 gives an upper bound of -1, the
					' same zero-length array the constructor creates.
					ReDim DefinitionParams.TestValues(testValueCount - 1)
					Dim j As Integer
					For j = 0 To testValueCount - 1
						DefinitionParams.TestValues(j) = XmlConvert.ToDouble(reader.ReadElementString(String.Format("TestValueItem{0}", j.ToString(System.Globalization.NumberFormatInfo.InvariantInfo))))
					Next j
					reader.ReadEndElement()

					' Consumes the closing PicFormat tag after the test values.
					reader.ReadEndElement()
					reader.Close()
				Catch
					' Ignore all exceptions.
				End Try
			End If
		End Sub

		''' <summary>
		''' Builds one PROC FORMAT step with a single PICTURE statement. LIBRARY= is omitted only
		''' when LibraryName is exactly "WORK", and the comparison is case-sensitive.
		''' </summary>
		Public Shared Function BuildSASCode(ByVal GeneralParams As GeneralParameters, ByVal DefinitionParams As DefinitionParameters) As String
			Dim sb As New StringBuilder

			sb.Append("PROC FORMAT")
			If (GeneralParams.LibraryName <> "WORK") Then
				sb.AppendFormat(" LIBRARY={0}", GeneralParams.LibraryName)
			End If
			sb.AppendFormat(";{0}", ControlChars.CrLf)

			sb.AppendFormat("    PICTURE {0}", GeneralParams.FormatName)
			' The option group is written only if at least one width flag is set. The separator
			' starts empty and becomes a space after the first option, so DEFAULT 12 with MAX 40
			' yields "PICTURE name (DEFAULT=12 MAX=40)".
			If (GeneralParams.UseDefaultWidth Or GeneralParams.UseMinimumWidth Or GeneralParams.UseMaximumWidth) Then
				Dim comma As String = String.Empty
				sb.Append(" (")
				If (GeneralParams.UseDefaultWidth) Then
					sb.AppendFormat("{0}DEFAULT={1}", comma, GeneralParams.DefaultWidth)
					comma = " "
				End If
				If (GeneralParams.UseMinimumWidth) Then
					sb.AppendFormat("{0}MIN={1}", comma, GeneralParams.MinimumWidth)
					comma = " "
				End If
				If (GeneralParams.UseMaximumWidth) Then
					sb.AppendFormat("{0}MAX={1}", comma, GeneralParams.MaximumWidth)
					comma = " "
				End If
				sb.Append(")")
			End If
			sb.Append(ControlChars.CrLf)

			' The range lines come next. The closing semicolon then goes on its own line, followed
			' by RUN and a blank line.
			sb.Append(BuildSASCodeForRange(DefinitionParams, GeneralParams.PictureType))

			' Finish up the SAS code
			sb.AppendFormat("{0}{1}", ("        ;"), ControlChars.CrLf)
			sb.AppendFormat("{0}{1}{2}", ("RUN;"), ControlChars.CrLf, ControlChars.CrLf)
			Return sb.ToString()
		End Function

		''' <summary>
		''' Emits one "start-end = mask (options)" line per defined range, then the missing and
		''' OTHER lines. Numeric bounds use invariant formatting, while date, time and datetime
		''' bounds go through the UtilityMethods converters. An exclusive start puts "&lt;" after
		''' the value, and an exclusive end puts it before, so start 0 exclusive to end 10 inclusive
		''' gives "0&lt;-10".
		''' </summary>
		Public Shared Function BuildSASCodeForRange(ByVal dp As DefinitionParameters, ByVal pictureType As Integer) As String
			Dim sb As New StringBuilder
			Dim comma As String = String.Empty
			Dim labelText As String
			Dim r As RangeItem

			' Generate the SAS code for the defined ranges
			For Each r In dp.RangeItems
				If (Not r.IsUndefinedRange) Then
					sb.Append("        ")
					If (r.Low) Then
						sb.Append("LOW")
					Else
						Select Case pictureType
							Case PictureTypes.Numeric
								sb.Append(r.StartValue.ToString(Globalization.NumberFormatInfo.InvariantInfo))
							Case PictureTypes.SASDate
								' The date value is converted to Integer with rounding before it
								' is formatted.
								sb.Append(UtilityMethods.SASDateToString(CType(r.StartValue, Integer), True))
							Case PictureTypes.SASTime
								sb.Append(UtilityMethods.SASTimeToString(r.StartValue, True))
							Case PictureTypes.SASDateTime
								sb.Append(UtilityMethods.SASDateTimeToString(r.StartValue, True))
						End Select
						If (Not r.IncludeStartValue) Then sb.Append("<")
					End If
					sb.Append("-")
					If (r.High) Then
						sb.Append("HIGH")
					Else
						If (Not r.IncludeEndValue) Then sb.Append("<")

						Select Case pictureType
							Case PictureTypes.Numeric
								sb.Append(r.EndValue.ToString(Globalization.NumberFormatInfo.InvariantInfo))

							Case PictureTypes.SASDate
								sb.Append(UtilityMethods.SASDateToString(CType(r.EndValue, Integer), True))

							Case PictureTypes.SASTime
								sb.Append(UtilityMethods.SASTimeToString(r.EndValue, True))

							Case PictureTypes.SASDateTime
								sb.Append(UtilityMethods.SASDateTimeToString(r.EndValue, True))

						End Select
					End If

					' An empty mask becomes one space, so the quoted label is never empty. This is
					' reachable only for NOEDIT rows, because rows with a blank mask and no NOEDIT
					' were skipped above.
					labelText = CType(IIf(r.Mask.Length = 0, " ", r.Mask), String)
					sb.AppendFormat(" = {0}", UtilityMethods.QuoteString(labelText, False))

					' Non-numeric types always open the option group, because DATATYPE must be
					' written for them. A numeric row opens it only when NOEDIT, PREFIX, FILL or
					' MULTIPLIER applies, so a numeric row with only a multiplier of 1000 gets
					' "(MULTIPLIER=1000)".
					If (r.NoEdit Or r.UsePrefix Or r.UseFillChar Or ((pictureType <> PictureTypes.Numeric) Or ((pictureType = PictureTypes.Numeric) And r.UseMultiplier))) Then
						' The separator is reset for each row, so an option group never begins
						' with a space.
						comma = String.Empty
						sb.Append(" (")
						If (r.NoEdit) Then
							sb.AppendFormat("{0}NOEDIT", comma)
							comma = " "
						End If
						If (r.UsePrefix) Then
							' An empty prefix is also replaced by one space before quoting.
							labelText = CType(IIf(r.Prefix.Length = 0, " ", r.Prefix), String)
							sb.AppendFormat("{0}PREFIX={1}", comma, UtilityMethods.QuoteString(labelText, False))
							comma = " "
						End If
						If (r.UseFillChar) Then
							sb.AppendFormat("{0}FILL={1}", comma, UtilityMethods.QuoteString(CStr(r.FillChar), False))
							comma = " "
						End If

						Select Case pictureType
							Case PictureTypes.SASDate
								sb.AppendFormat("{0}DATATYPE=DATE", comma)
								comma = " "

							Case PictureTypes.SASTime
								sb.AppendFormat("{0}DATATYPE=TIME", comma)
								comma = " "

							Case PictureTypes.SASDateTime
								sb.AppendFormat("{0}DATATYPE=DATETIME", comma)
								comma = " "
						End Select

						' MULTIPLIER is written only for numeric pictures, and UseMultiplier is
						' ignored for the date and time types.
						If (pictureType = PictureTypes.Numeric) Then
							If (r.UseMultiplier) Then
								sb.AppendFormat("{0}MULTIPLIER={1}", comma, r.Multiplier.ToString(Globalization.NumberFormatInfo.InvariantInfo))
								comma = " "
							End If
						End If
						sb.Append(")")
					End If
					sb.Append(ControlChars.CrLf)
				End If
			Next

			' Deal with the missing value label, if needed, and any OTHER label specified
			If (dp.UseMissingLabel) Then
				' The missing-value line maps "." to the label with NOEDIT, so the label text is
				' shown literally rather than treated as a picture.
				labelText = CType(IIf(dp.MissingLabel.Length = 0, " ", dp.MissingLabel), String)
				sb.AppendFormat("        . = {0} (NOEDIT){1}", UtilityMethods.QuoteString(labelText, False), ControlChars.CrLf)
			End If

			If (dp.UseOTHERLabel) Then
				labelText = CType(IIf(dp.OTHERLabel.Length = 0, " ", dp.OTHERLabel), String)
				sb.AppendFormat("        OTHER = {0} (NOEDIT){1}", UtilityMethods.QuoteString(labelText, False), ControlChars.CrLf)
			Else
				' Without an OTHER label, the date and time types still get an OTHER line with a
				' fixed directive picture, so values outside every range are displayed. Numeric
				' pictures get no OTHER line.
				Select Case pictureType
					Case PictureTypes.SASDate
						sb.AppendFormat("        OTHER = '%0d%b%Y' (DATATYPE=DATE){0}", ControlChars.CrLf)

					Case PictureTypes.SASTime
						sb.AppendFormat("        OTHER = '%0H:%0M:%0S' (DATATYPE=TIME){0}", ControlChars.CrLf)

					Case PictureTypes.SASDateTime
						sb.AppendFormat("        OTHER = '%0d%b%Y:%0H:%0M:%0S' (DATATYPE=DATETIME){0}", ControlChars.CrLf)

				End Select
			End If
			Return sb.ToString()
		End Function
#End Region

	End Class

End Namespace
