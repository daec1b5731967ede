Imports System.Text.RegularExpressions
Imports Xunit

''' <summary>
''' Jobs 1 to 6 and the rules they rest on, through the page served by the start script.
''' </summary>
Public Class SiteTests
    Implements IClassFixture(Of Site)

    ''' <summary>
    ''' xUnit builds a new SiteTests for each test but shares one Site, and so one running server,
    ''' across the class, so each test starts from a fresh Open().
    ''' </summary>
    Private ReadOnly site As Site
    Private ReadOnly year As Integer = Date.Today.Year

    Public Sub New(site As Site)
        Me.site = site
    End Sub

    <Fact>
    Public Sub OpeningThePageShowsTheCurrentMonth()
        Dim html = site.Open()
        Assert.Equal(MonthName(Date.Today.Month) & " " & year, site.Title(html))
        Assert.Contains("top: 10px; position: absolute ; left: 10px", html)
        Assert.Matches("(?s)Sun.*Mon.*Tue.*Wed.*Thur.*Fri.*Sat", html)
        Assert.Contains("BACKGROUND-COLOR:'Orange'", HitcalenderTests.DayButton(html, Date.Today.Day))
        Assert.Contains("name='Hitcalender1prev'", html)
        Assert.Contains("name='Hitcalender1next'", html)
        Assert.Contains("<option value=""" & Date.Today.Month & """ selected>", html)
        ' The year list is centred on the shown year, with one year on either side.
        Assert.Equal({year - 1, year, year + 1}, YearList(html))
        Assert.Equal("", site.TextBox1(html))
    End Sub

    <Fact>
    Public Sub PickingADaySelectsIt()
        ' Day 12 exists in every month and is swapped for 13 when it is today, so the DarkCyan
        ' check is not hidden by today's colour.
        Dim day = If(Date.Today.Day = 12, 13, 12)
        Dim html = site.Post(site.Open(), clicked:="Hitcalender1" & day)
        Assert.Equal("date : " & CStr(New Date(year, Date.Today.Month, day)) & " selected", site.TextBox1(html))
        Assert.Contains("BACKGROUND-COLOR:'DarkCyan'", HitcalenderTests.DayButton(html, day))
    End Sub

    <Fact>
    Public Sub SteppingMonthsCrossesTheYearEnd()
        ' December is chosen first, then next is clicked on that page, so the step has to roll
        ' over into January of the next year; prev then has to roll back.
        Dim html = site.Post(site.Choose(site.Open(), "month", 12), clicked:="Hitcalender1next")
        Assert.Equal("January " & (year + 1), site.Title(html))
        Assert.Equal("day : 1  month : 1  year : " & (year + 1) & " selected", site.TextBox1(html))
        html = site.Post(html, clicked:="Hitcalender1prev")
        Assert.Equal("December " & year, site.Title(html))
        Assert.Equal("day : 1  month : 12  year : " & year & " selected", site.TextBox1(html))
    End Sub

    <Fact>
    Public Sub ChoosingAMonthShowsIt()
        ' This wraps 12 to 1 (12 Mod 12 + 1), while the year stays the same in the expected title.
        Dim month = Date.Today.Month Mod 12 + 1
        Dim html = site.Choose(site.Open(), "month", month)
        Assert.Equal(MonthName(month) & " " & year, site.Title(html))
        Assert.Equal("day : 1  month : " & month & "  year : " & year & " selected", site.TextBox1(html))
    End Sub

    <Fact>
    Public Sub ChoosingAYearShowsTheSameMonthThenAndCentresTheList()
        ' Choosing next year keeps the month and recentres the list, so it runs year to year + 2.
        Dim html = site.Choose(site.Open(), "year", year + 1)
        Assert.Equal(MonthName(Date.Today.Month) & " " & (year + 1), site.Title(html))
        Assert.Equal({year, year + 1, year + 2}, YearList(html))
        Assert.Equal("year : " & (year + 1) & " selected", site.TextBox1(html))
    End Sub

    <Fact>
    Public Sub APostbackToTheControlReachesItAndThePageComesBackWhole()
        Dim before = site.Open()
        ' Only the empty span posts back to the control; the test checks that TextBox1 has no
        ' onclick that could post instead.
        Assert.Contains("<span onclick=""__doPostBack(&#39;Hitcalender1&#39;,&#39;&#39;)""></span>", before)
        Assert.DoesNotContain("onclick", Regex.Match(before, "<input[^>]*name=""TextBox1""").Value)
        Dim html = site.Post(before, target:="Hitcalender1")
        ' The control only shows up in the view state after its own postback, while the title
        ' stays the same and the page still ends with </html>.
        Assert.DoesNotContain("Hitcalender1", ViewState(before))
        Assert.Contains("Hitcalender1", ViewState(html))
        Assert.Equal(site.Title(before), site.Title(html))
        Assert.Contains("</html>", html)
    End Sub

    <Fact>
    Public Sub AButtonSuffixThatIsNoDayRaisesNothing()
        ' A clicked name whose suffix is not a day number must leave the text box empty and the
        ' month unchanged.
        Dim html = site.Post(site.Open(), clicked:="Hitcalender1xyz")
        Assert.Equal("", site.TextBox1(html))
        Assert.Equal(MonthName(Date.Today.Month) & " " & year, site.Title(html))
    End Sub

    <Fact>
    Public Sub EachMonthIsLaidOutInWeeksOfSeven()
        Dim html = site.Open()
        Dim weeks As New List(Of Integer)
        For month As Integer = 1 To 12
            ' Each Choose posts from the previous month's HTML, so state carries through the whole
            ' year.
            html = site.Choose(html, "month", month)
            Dim blanks = New Date(year, month, 1).DayOfWeek
            Dim days = Date.DaysInMonth(year, month)
            Dim rows = Grid(html)
            Assert.All(rows, Sub(row) Assert.Equal(7, row.Count))
            Dim cells = rows.SelectMany(Function(row) row).ToList()
            ' The first cells are the zeros for the leading blanks, then 1 to days in order, and
            ' everything after them is zero.
            Assert.Equal(Enumerable.Repeat(0, blanks).Concat(Enumerable.Range(1, days)), cells.Take(blanks + days))
            Assert.All(cells.Skip(blanks + days), Sub(cell) Assert.Equal(0, cell))
            ' The row count is the ceiling of (blanks + days) / 7; for example, 6 blanks and 31
            ' days give 43 / 7, which is 6.
            Assert.Equal((blanks + days + 6) \ 7, rows.Count)
            weeks.Add(rows.Count)
        Next
        ' The test expects at least one month of the current year to need six weeks.
        Assert.Contains(6, weeks)
    End Sub

    Private Shared Function YearList(html As String) As Integer()
        ' Every option after the year list's name is read, up to the end of the page.
        Dim list = html.Substring(html.IndexOf("name='Hitcalender1year'"))
        Return Regex.Matches(list, "<option value=""(\d+)""").Cast(Of Match)().Select(Function(m) CInt(m.Groups(1).Value)).ToArray()
    End Function

    Private Shared Function ViewState(html As String) As String
        Dim value = Regex.Match(html, "id=""__VIEWSTATE"" value=""([^""]*)""").Groups(1).Value
        ' The view state is decoded from Base64 as UTF-8 text, only so that names can be searched
        ' in it.
        Return Text.Encoding.UTF8.GetString(Convert.FromBase64String(value))
    End Function

    ''' <summary>
    ''' The day grid as rows of cells: a day's number, or 0 for a grey blank cell.
    ''' </summary>
    Private Shared Function Grid(html As String) As List(Of List(Of Integer))
        ' The grid is scanned from just after the Sat header to the first list that follows it.
        Dim start = html.IndexOf("<small>Sat</small>")
        Dim rows As New List(Of List(Of Integer)) From {New List(Of Integer)}
        ' Grey blank cells, day buttons and row starts are matched in page order, giving 0, the
        ' day number or a row break.
        For Each cell As Match In Regex.Matches(html.Substring(start, html.IndexOf("<select", start) - start), "bgcolor=""#dddddd""|name='Hitcalender1(\d+)'|<tr>")
            If cell.Value = "<tr>" Then
                ' A new row opens only when the current row already has cells, so nothing before
                ' the first cell adds an empty row.
                If rows.Last().Count > 0 Then rows.Add(New List(Of Integer))
            Else
                rows.Last().Add(If(cell.Groups(1).Success, CInt(cell.Groups(1).Value), 0))
            End If
        Next
        ' A trailing row opened by a final <tr> with no cells is dropped.
        If rows.Last().Count = 0 Then rows.RemoveAt(rows.Count - 1)
        Return rows
    End Function
End Class
