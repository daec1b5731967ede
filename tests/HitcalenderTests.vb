Imports System.Drawing
Imports System.Web.UI.WebControls
Imports Xunit

''' <summary>
''' Jobs 7 and 8: the control created from code, as a page's code would create it.
''' </summary>
Public Class HitcalenderTests

    ''' <summary>
    ''' Each style property is set on a control built in code, then looked for in the HTML that
    ''' ShowCalender returns, so a renamed or dropped style shows up as a missing fragment.
    ''' </summary>
    <Fact>
    Public Sub PropertiesStyleTheCalendar()
        Dim cal As New Syterex.Hitcalender With {.ID = "Hitcalender1", .ShowDateSelect = False}
        cal.BackColor = Color.Pink
        cal.ForeColor = Color.Navy
        cal.TitlebarColor = Color.Maroon
        cal.TitlebarFontColor = Color.Yellow
        cal.TodayBGColor = Color.Lime
        cal.SelectedDateColor = Color.Teal
        cal.HCmdButtonsmouseovercolor = Color.Olive
        cal.Width = Unit.Pixel(350)
        cal.Height = Unit.Pixel(380)
        cal.Font.Name = "Courier New"
        Dim html = cal.ShowCalender()

        Assert.Contains("width=""350"" height=""380""", html)
        ' The expected button height is 300 over the week count, rounded by CInt: five weeks give
        ' 60 and six weeks give 50.
        Assert.Contains("HEIGHT:'" & CInt(300 / cal.WeeksInMonth) & "' ; WIDTH:'50' ; COLOR:'Navy'", html)
        Assert.Contains("bgcolor=""Maroon""", html)
        Assert.Contains("color=""Yellow""", html)
        Assert.Contains("backgroundColor='Olive'", html)
        Assert.Contains("FONT-FAMILY:'Courier New'", html)
        ' Today's button has to carry both TodayBGColor as its background and SelectedDateColor in
        ' its own markup.
        Dim today = DayButton(html, Date.Today.Day)
        Assert.Contains("BACKGROUND-COLOR:'Lime'", today)
        Assert.Contains("backgroundColor='Teal'", today)
        ' Day 1 is used, or day 2 when today is the 1st, so the checked button is never today's
        ' and must show the plain BackColor.
        Assert.Contains("BACKGROUND-COLOR:'Pink'", DayButton(html, If(Date.Today.Day = 1, 2, 1)))
        Assert.DoesNotContain("<select", html)

        Dim other As New Syterex.Hitcalender With {.ID = "Hitcalender1", .ShowDateSelect = False}
        ' A control with no BackColor set is expected to fall back to LightGray, written in
        ' whatever form ColorTranslator.ToHtml gives.
        Assert.Contains("BACKGROUND-COLOR:'" & ColorTranslator.ToHtml(Color.LightGray) & "'", DayButton(other.ShowCalender(), If(Date.Today.Day = 1, 2, 1)))
    End Sub

    <Fact>
    Public Sub ReadsTheShownMonth()
        Dim cal As New Syterex.Hitcalender With {.ID = "Hitcalender1", .ShowDateSelect = False}
        ' The properties read below are only checked after a render, so the test expects
        ' ShowCalender to fill them.
        cal.ShowCalender()
        Dim first = New Date(Date.Today.Year, Date.Today.Month, 1)
        Dim days = Date.DaysInMonth(first.Year, first.Month)

        Assert.Equal(Date.Today, cal.GetDate.Date)
        Assert.Equal(days, cal.DaysInMonth)
        ' Leading blanks (DayOfWeek, with Sunday as 0) plus the month's days decide the rows: a
        ' 31-day month starting on Saturday gives 6 + 31 = 37, which is over 35, so 6 weeks;
        ' otherwise 5.
        Assert.Equal(If(first.DayOfWeek + days > 35, 6, 5), cal.WeeksInMonth)
        Assert.Equal("1", cal.Days(0).dy)
        ' Days is zero-based, so the last day sits at index days - 1.
        Assert.Equal(CStr(days), cal.Days(days - 1).dy)
    End Sub

    ''' <summary>
    ''' The closing quote keeps day 1 ("Hitcalender11'") apart from day 11 ("Hitcalender111'"), and
    ''' the slice ends just before the button's runat=server&gt;.
    ''' </summary>
    Friend Shared Function DayButton(html As String, day As Integer) As String
        Dim start = html.IndexOf("name='Hitcalender1" & day & "'")
        Return html.Substring(start, html.IndexOf("runat=server>", start) - start)
    End Function
End Class
