Namespace CYDALIA.CustomTasks

    ''' <summary>
    ''' Says what a mask may hold: digit selectors for numeric pictures, directives for date, time
    ''' and datetime pictures.
    ''' </summary>
    Public Class RangesHelpForm
        Inherits System.Windows.Forms.Form

        ''' <summary>
        ''' The sections are joined with vbCrLf because a multiline TextBox breaks lines only on a
        ''' carriage return followed by a line feed. The two-column directive rows line up only
        ''' because the box uses a monospaced font, so changing the font or a directive's wording
        ''' means redoing the padding. A doubled quote inside the literal stands for one quote
        ''' character.
        ''' </summary>
        Private Const HelpText As String =
            "A mask is the template a value is written with." & vbCrLf & vbCrLf &
            "Numeric pictures" & vbCrLf &
            "  0   a digit selector: shows a digit, a leading zero is left out" & vbCrLf &
            "  9   a digit selector: shows a digit, a leading zero as 0" & vbCrLf &
            "  Any other character is written as it stands, for example 000,009.99." & vbCrLf &
            "  The multiplier scales the value before it is written; the prefix goes before it," & vbCrLf &
            "  and the fill character fills the unused places." & vbCrLf & vbCrLf &
            "Date, time and datetime pictures (directives)" & vbCrLf &
            "  %a  abbreviated weekday name      %A  full weekday name" & vbCrLf &
            "  %b  abbreviated month name        %B  full month name" & vbCrLf &
            "  %d  day of the month (1-31)       %j  day of the year (1-366)" & vbCrLf &
            "  %m  month (1-12)                  %w  weekday (1=Sunday, 7=Saturday)" & vbCrLf &
            "  %U  week number of the year       %y  year without century (0-99)" & vbCrLf &
            "  %Y  year with century" & vbCrLf &
            "  %H  hour, 24-hour clock (0-23)    %I  hour, 12-hour clock (1-12)" & vbCrLf &
            "  %M  minute (0-59)                 %S  second (0-59)" & vbCrLf &
            "  %p  AM or PM                      %%  the % character" & vbCrLf &
            "  A 0 between % and the letter, as in %0d, pads the number with a leading zero." & vbCrLf & vbCrLf &
            "With ""Treat the mask as text"" (NOEDIT) the mask is written as it stands."

        Public Sub New()
            MyBase.New()
            ' The box is read-only and fills the form. Word wrap stays at its default of on, so
            ' long lines fold at the form's width and only a vertical scroll bar is needed.
            Controls.Add(New TextBox With {.Name = "txtHelp", .Multiline = True, .ReadOnly = True, .ScrollBars = ScrollBars.Vertical,
                                           .Dock = DockStyle.Fill, .Font = New Font(FontFamily.GenericMonospace, 9), .Text = HelpText})
            ClientSize = New Size(600, 380)
            ShowInTaskbar = False
            ' CenterParent takes effect when the form is shown modally over an owner.
            StartPosition = FormStartPosition.CenterParent
            Name = "RangesHelpForm"
            Text = "Mask Help"
        End Sub
    End Class

End Namespace
