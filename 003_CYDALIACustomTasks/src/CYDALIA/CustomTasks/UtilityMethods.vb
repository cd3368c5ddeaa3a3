Imports System.Globalization

Namespace CYDALIA.CustomTasks

    ''' <summary>
    ''' The kinds of picture format, in the order of the picture type list on the first page.
    ''' </summary>
    Public Enum PictureTypes
        Numeric = 0
        SASDate = 1
        SASTime = 2
        SASDateTime = 3
    End Enum

    ''' <summary>
    ''' Conversions between SAS values and .NET dates, and SAS quoting. A SAS date counts days since
    ''' 1 January 1960, a SAS time seconds since midnight, and a SAS datetime seconds since
    ''' 1 January 1960 00:00.
    ''' </summary>
    Public NotInheritable Class UtilityMethods
        Private Shared ReadOnly SASEpoch As New Date(1960, 1, 1)

        Private Sub New()
        End Sub

        ''' <summary>01JAN1960, or as a constant for a range bound '01JAN1960'd.</summary>
        Public Shared Function SASDateToString(ByVal sasDate As Integer, ByVal asConstant As Boolean) As String
            Dim text As String = SASEpoch.AddDays(sasDate).ToString("ddMMMyyyy", CultureInfo.InvariantCulture).ToUpperInvariant()
            Return If(asConstant, "'" & text & "'d", text)
        End Function

        ''' <summary>13:45:00, or as a constant for a range bound '13:45:00't.</summary>
        Public Shared Function SASTimeToString(ByVal sasTime As Double, ByVal asConstant As Boolean) As String
            Dim seconds As Long = CLng(Math.Floor(sasTime))
            Dim text As String = String.Format(CultureInfo.InvariantCulture, "{0:00}:{1:00}:{2:00}", seconds \ 3600, (seconds Mod 3600) \ 60, seconds Mod 60)
            Return If(asConstant, "'" & text & "'t", text)
        End Function

        ''' <summary>01JAN1960:13:45:00, or as a constant for a range bound '01JAN1960:13:45:00'dt.</summary>
        Public Shared Function SASDateTimeToString(ByVal sasDateTime As Double, ByVal asConstant As Boolean) As String
            Dim text As String = SASEpoch.AddSeconds(Math.Floor(sasDateTime)).ToString("ddMMMyyyy:HH:mm:ss", CultureInfo.InvariantCulture).ToUpperInvariant()
            Return If(asConstant, "'" & text & "'dt", text)
        End Function

        ''' <summary>The date, rounded to whole days (half to even), kept within the dates a date picker accepts.</summary>
        Public Shared Function SASDateToDotNetDateTime(ByVal sasDate As Double) As Date
            Return SASDateTimeToDotNetDateTime(Math.Round(sasDate) * 86400.0)
        End Function

        ''' <summary>A date whose time of day is the SAS time (for a time picker).</summary>
        Public Shared Function SASTimeToDotNetDateTime(ByVal sasTime As Double) As Date
            Return SASDateTimeToDotNetDateTime(sasTime)
        End Function

        ''' <summary>The datetime, kept within the dates a date picker accepts.</summary>
        Public Shared Function SASDateTimeToDotNetDateTime(ByVal sasDateTime As Double) As Date
            Dim lowest As Double = (DateTimePicker.MinimumDateTime - SASEpoch).TotalSeconds
            Dim highest As Double = (DateTimePicker.MaximumDateTime - SASEpoch).TotalSeconds
            Return SASEpoch.AddSeconds(Math.Max(lowest, Math.Min(highest, Math.Floor(sasDateTime))))
        End Function

        Public Shared Function DotNetDateTimeToSASDate(ByVal value As Date) As Integer
            Return (value.Date - SASEpoch).Days
        End Function

        Public Shared Function DotNetDateTimeToSASTime(ByVal value As Date) As Double
            Return Math.Floor(value.TimeOfDay.TotalSeconds)
        End Function

        ''' <summary>The SAS datetime of the date part of dateValue at the time of day of timeValue.</summary>
        Public Shared Function DotNetDateAndTimeToSASDateTime(ByVal dateValue As Date, ByVal timeValue As Date) As Double
            Return DotNetDateTimeToSASDate(dateValue) * 86400.0 + DotNetDateTimeToSASTime(timeValue)
        End Function

        Public Shared Function DotNetDateTimeDropMillisecs(ByVal value As Date) As Date
            Return New Date(value.Ticks - value.Ticks Mod TimeSpan.TicksPerSecond, value.Kind)
        End Function

        ''' <summary>
        ''' The text in single quotes (False) or double quotes (True), the quote doubled inside. Single
        ''' quotes keep the % directives of a mask from being taken as macro calls.
        ''' </summary>
        Public Shared Function QuoteString(ByVal text As String, ByVal doubleQuotes As Boolean) As String
            Dim quote As String = If(doubleQuotes, """", "'")
            Return quote & text.Replace(quote, quote & quote) & quote
        End Function
    End Class

End Namespace
