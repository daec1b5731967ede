' Renders a month calendar as HTML. Each day is a submit button, with previous and next month
' buttons in a title bar and optional month and year lists underneath. Render calls ShowCalender,
' which runs procSetDate to work out the shown month. ShowCalender then sizes the cells, fills
' default colour strings, and has InitDays build one CalendarDay per day; each day's Draw output
' forms the table body. On a postback, the Load handler reads the posted form to move or select
' the date held in ViewState through SetDate, then raises the year, month or date event. It does
' this before Render, so the new month is drawn.
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Drawing
Imports System.ComponentModel


''' <summary>
''' These attributes serve the designer. The default tag places the control absolutely with z-index
''' 1001, and OnInit reads any left and top entries in the tag's style.
''' </summary>
<ToolboxBitmap(GetType(System.Web.UI.WebControls.Image), "HitWebcompi.bmp")> _
<ToolboxData("<{0}:Hitcalender style='position: absolute; Z-index: 1001' runat=server></{0}:Hitcalender>")> _
<DefaultProperty("About")> _
<Bindable(True)> _
<DefaultEventAttribute("hdateselected")> _
<DescriptionAttribute("This Generic Buttons Control is Developed By Jane Example.")> _
Public Class Hitcalender
    'Class Hitcalender
    Inherits WebControls.WebControl
    Implements System.Web.UI.IPostBackEventHandler

    Private _text As String

    ''' <summary>
    ''' Pixel offsets written into the wrapping div by ShowCalender. OnInit fills them from the
    ''' tag's style through CalenderLeft and CalenderTop.
    ''' </summary>
    Public Top As Double = 0
    Public Left As Double = 0
    ''' <summary>
    ''' Table size in pixels. ShowCalender derives cell sizes from these: width divided by 7, and
    ''' height less 80 divided by 5 or 6 rows. The Width and Height overrides overwrite them.
    ''' </summary>
    Public cWidth As Double = 300
    Public cHeight As Double = 300
    Public Position As String = "absolute"
    ''' <summary>
    ''' OnInit forces this to 1001, and ShowCalender writes it into the div's style.
    ''' </summary>
    Public ZIndex As Integer
    Public TitlebarFont As String = "arial"
    ''' <summary>
    ''' The cell sizes of this calendar. Each ShowCalender sets these before InitDays reads them.
    ''' </summary>
    Public gnCellWidth
    Public gnCellHeight

    ''' <summary>
    ''' Raised from raisecontrolspostevents when the year list posts back. The year argument is the
    ''' newly chosen year.
    ''' </summary>
    Public Event hyearchanged(ByVal sender As Object, ByVal year As Long, ByVal e As System.EventArgs)


    ''' <summary>
    ''' Raised when a day button is clicked. caldate is built from the shown month and year of
    ''' SetDate plus the clicked day number.
    ''' </summary>
    Public Event hdateselected(ByVal sender As Object, ByVal day As Integer, ByVal month As Integer, ByVal year As Long, ByVal caldate As Date, ByVal e As System.EventArgs)
    ''' <summary>
    ''' Raised for the previous and next buttons and for the month list. In each case the day
    ''' argument is 1.
    ''' </summary>
    Public Event hmonthchanged(ByVal sender As Object, ByVal day As Integer, ByVal month As Integer, ByVal year As Long, ByVal caldate As Date, ByVal e As System.EventArgs)


    ' -------------------------------------------------------------------
    ' create a Cell class  to use for each day
    ' -------------------------------------------------------------------
    Private Class CalendarDay
        ''' <summary>
        ''' Short-date text of this day. Draw compares it with today's short-date text, so both
        ''' sides use the same culture formatting.
        ''' </summary>
        Public DateString As String
        Public OnClick As String
        ''' <summary>
        ''' ClientID followed by the day number, used as the button's name. For a ClientID of X, day
        ''' 15 posts the form key X15, and raisecontrolspostevents strips X to get 15.
        ''' </summary>
        Public mainclassClientID As String
        ''' <summary>
        ''' Owning control. Draw reads its HTML colour strings and the cell sizes gnCellHeight and
        ''' gnCellWidth from it.
        ''' </summary>
        Public mainclass As Hitcalender
        ''' <summary>
        ''' Day number as text. It is both the button label and the value compared with
        ''' cSelectedDate.
        ''' </summary>
        Public dy As String
        ''' <summary>
        ''' True when this day falls in the seventh (Saturday) column of its row.
        ''' </summary>
        Public bNextline As Boolean
        ''' <summary>
        ''' Day-of-month number of SetDate only, so any day with that number in the shown month is
        ''' marked selected.
        ''' </summary>
        Public cSelectedDate As String
        ''' <summary>
        ''' Font flags and font text are copied from the owning control's Font when InitDays creates
        ''' this day.
        ''' </summary>
        Public Cfontbold As Boolean
        Public CfontItalic As Boolean
        Public Cfontname As String
        Public Cfontsize As String
        Public CStrikeout As Boolean
        Public CUnderline As Boolean
        Public COverline As Boolean

        ''' <summary>
        ''' Builds one table cell holding a submit button for the day. Clicking it posts the form
        ''' with the button's name as a key, which drives the date-selected branch of
        ''' raisecontrolspostevents. Draw starts as an empty string, so the result is this cell's
        ''' line, plus a row pair when bNextline is set.
        ''' </summary>
        Function Draw() As String
            Dim s As String
            Try

                ' The button's name carries ClientID and the day number, and this name is the only
                ' thing the postback handler uses to tell which day was clicked.
                s = "<INPUT type='submit' value='" & dy & "' name='" & mainclassClientID & "'" & vbCrLf.ToString()

                ' Hover colour is the selected-date colour for the selected day and the mouse-over
                ' colour for all other days.
                If dy.ToString().Trim() = cSelectedDate.ToString().Trim() Then
                    s = s & " onmouseover=""javascript:{{this.style.backgroundColor='" & mainclass.SelecteddateColorvalue.ToString() & "'}}"""
                Else
                    s = s & " onmouseover=""javascript:{{this.style.backgroundColor='" & mainclass.HCmdButtonsmouseovercolorvalue.ToString() & "'}}"""
                End If

                ' The whole date is compared, so today is marked only in its own month and year.
                If DateString = FormatDateTime(DateTime.Today, DateFormat.ShortDate) Then
                    ' Leaving the button restores the same background that the style below gives
                    ' it, so the hover effect undoes itself.
                    s = s & " onmouseout=""javascript:{{this.style.backgroundColor='" & mainclass.TodayBGColorvalue.ToString() & "'}}"""
                Else
                    If dy.ToString().Trim() = cSelectedDate.ToString().Trim() Then
                        s = s & " onmouseout=""javascript:{{this.style.backgroundColor='" & mainclass.SelecteddateColorvalue.ToString() & "'}}"""
                    Else
                        s = s & " onmouseout=""javascript:{{this.style.backgroundColor='" & mainclass.HCmdButtonsBackcolorvalue.ToString() & "'}}"""
                    End If
                End If

                ' Sizes come from the owning control's cell width and height set by ShowCalender.
                ' Each value is quoted inside the double-quoted Style attribute.
                s = s & " Style=""HEIGHT:" & "'" & mainclass.gnCellHeight & "' ;"
                s = s & " WIDTH:" & "'" & mainclass.gnCellWidth & "' ;"
                s = s & " COLOR:" & "'" & mainclass.HCmdButtonsForecolorvalue.ToString() & "' ;"

                If Cfontbold = True Then
                    s = s & " FONT-WEIGHT:bold ; "
                End If
                If CfontItalic = True Then
                    s = s & " FONT-STYLE: italic ; "

                End If

                s = s & " FONT-FAMILY:" & "'" & Cfontname.ToString() & "' ;"
                s = s & " FONT-SIZE:" & "'" & Cfontsize.ToString() & "' ;"
                ' Combines the three font decoration flags into one value. With none set, the
                ' value is only spaces. IIf evaluates both branches, which is harmless here
                ' because they are string literals.
                s += " TEXT-DECORATION:'" & IIf((CUnderline = True), " underline ", " ") & IIf((COverline = True), " overline ", " ") & IIf((CStrikeout = True), " line-through ", " ") & "' ;"
                ' Background precedence is today, then the selected day, then the normal button
                ' colour. A day that is both today and selected rests in the today colour but
                ' hovers in the selected colour.
                If DateString = FormatDateTime(DateTime.Today, DateFormat.ShortDate) Then
                    s = s & " BACKGROUND-COLOR:" & "'" & mainclass.TodayBGColorvalue.ToString() & "'"""
                ElseIf dy.ToString().Trim() = cSelectedDate.ToString().Trim() Then
                    s = s & " BACKGROUND-COLOR:" & "'" & mainclass.SelecteddateColorvalue.ToString() & "'"""
                Else
                    s = s & " BACKGROUND-COLOR:'" + mainclass.HCmdButtonsBackcolorvalue.ToString() + "'"""
                End If
                ' runat=server here is only text in the emitted markup; ASP.NET does not process a
                ' string written out during rendering.
                s = s & " runat=server>" & vbCrLf.ToString()

                ' Wraps the trimmed button in a cell whose height and width attributes repeat the
                ' cell sizes.
                Draw = Draw & Hitcalender.send("<td height=""" & mainclass.gnCellHeight & """ width=""" & mainclass.gnCellWidth & """align=""center"">" & s.Trim() & "</td>")
                ' After a Saturday cell, a row-closing and row-opening pair of lines is appended
                ' in the form written below.
                If bNextline = True Then
                    Draw = Draw & Hitcalender.send("<tr>")
                    Draw = Draw & Hitcalender.send("</tr>")

                End If

            Catch ex As Exception
                ' Rethrows with the original stack, so any failure reaches Render, which also
                ' rethrows.
                Throw
            End Try
        End Function
    End Class


    ' -------------------------------------------------------------------
    ' declare our variables/properties
    ' -------------------------------------------------------------------
    Dim mdDate As Date
    Dim msToday
    Dim mnDay As Integer
    Dim mnMonth As Integer
    ''' <summary>
    ''' Year of the shown month, kept as Long, and passed to the events as Long.
    ''' </summary>
    Dim mnYear As Long
    ''' <summary>
    ''' Column of the month's first day, from 1 for Sunday to 7 for Saturday. It sets the leading
    ''' blank cells, the row breaks and WeeksInMonth.
    ''' </summary>
    Dim mnDayMonthStarts As Integer
    Dim mnDaysInMonth As Integer
    ''' <summary>
    ''' Holds one CalendarDay per day of the shown month. Index 0 is day 1.
    ''' </summary>
    Dim mcolDays As New ArrayList
    ''' <summary>
    ''' Set once InitDays has run, so the Days property builds the list only on first use.
    ''' </summary>
    Dim mbDaysInitialized As Boolean = False
    Protected WithEvents cal As New System.Web.UI.WebControls.Calendar
    Dim strunregmessage As String

    '----------------------------------------------------------
    '-the Enum directive creates a customized data type
    '-it is limited to the values included between the
    '-Enum

    Public Enum eabout
        About = 0
        AboutControl = 1
    End Enum
    'create a private variable of datatype eabout

    Private _About As eabout

    Private _Days
    ''' <summary>
    ''' Concatenated day cells from InitDays, which ShowCalender writes between the blank cells.
    ''' </summary>
    Private _CalenderDrawHtml As String
    Private _setdate As Date = DateTime.Now

    ''' <summary>
    ''' Returns the date procSetDate recorded. It holds the default Date until ShowCalender has run
    ''' on the current instance.
    ''' </summary>
    Public ReadOnly Property GetDate() As DateTime
        Get
            Return mdDate
        End Get
    End Property

    Public ReadOnly Property DaysInMonth() As Integer
        Get
            Return mnDaysInMonth
        End Get
    End Property

    ''' <summary>
    ''' Counts the rows needed: the cells up to the last day beyond 35 need a sixth row. A 31-day
    ''' month starting on Friday (6) gives 6+31-1=36, so 6 rows; one starting on Sunday gives 31, so
    ''' 5.
    ''' </summary>
    Public ReadOnly Property WeeksInMonth() As Integer
        Get
            If mnDayMonthStarts + mnDaysInMonth - 1 > 35 Then
                Return 6
            Else
                Return 5
            End If
        End Get
    End Property

    ''' <summary>
    ''' Builds the day list on first access. It then returns the CalendarDay at the given zero-based
    ''' index as Object, or Nothing when the list is empty, as it is when no month has been worked
    ''' out yet. An index past Count-1 throws from ArrayList.
    ''' </summary>
    Default Public ReadOnly Property Days(ByVal nIndex As Object) As Object
        Get
            If Not mbDaysInitialized Then InitDays()
            Dim dayobj As Object = Nothing
            If mcolDays.Count > 0 Then dayobj = mcolDays(CInt(nIndex))
            Return dayobj
        End Get
    End Property

    Private ReadOnly Property CalenderDrawHtml() As String
        Get
            Return _CalenderDrawHtml

        End Get
    End Property

    ''' <summary>
    ''' The current date, kept in ViewState so it survives postbacks. An absent entry converts to
    ''' the default DateTime first, then is replaced by DateTime.Now.
    ''' </summary>
    Private Property SetDate() As DateTime
        Get
            Dim thisdate = ViewState("setdate")
            _setdate = CType(thisdate, DateTime)
            If thisdate Is Nothing Then
                _setdate = DateTime.Now
            End If

            Return _setdate

        End Get
        Set(ByVal Value As DateTime)
            ' Writing to ViewState is what carries the new month or day into the next request;
            ' _setdate alone is rebuilt per request.
            ViewState("setdate") = Value
            _setdate = Value
        End Set
    End Property

    Private _ShowDateSelect As Boolean = True
    ''' <summary>
    ''' Backed by a plain field, not ViewState, so it returns to True on each request unless markup
    ''' or code sets it again.
    ''' </summary>
    Public Property ShowDateSelect() As Boolean
        Get
            Return _ShowDateSelect
        End Get
        Set(ByVal Value As Boolean)
            _ShowDateSelect = Value
        End Set
    End Property
    Private _HCmdButtonsmouseovercolor As System.Drawing.Color
    Private _HCmdButtonsmouseovercolorvalue As String

    ''' <summary>
    ''' The Color field starts as Color.Empty, so the getter returns that until set. Meanwhile the
    ''' markup uses the LightGray default that ShowCalender fills in.
    ''' </summary>
    <Description("This Represents MouseOverColor of Buttons")> _
    Public Property HCmdButtonsmouseovercolor() As System.Drawing.Color
        Get
            Return _HCmdButtonsmouseovercolor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            _HCmdButtonsmouseovercolor = Value
            ' The setter also stores the colour's HTML string form, which is the value the emitted
            ' markup uses.
            HCmdButtonsmouseovercolorvalue = System.Drawing.ColorTranslator.ToHtml(_HCmdButtonsmouseovercolor)

        End Set
    End Property

    ''' <summary>
    ''' HTML string form read by Draw and the navigation buttons. It stays Nothing until the colour
    ''' is set or ShowCalender fills its default.
    ''' </summary>
    Private Property HCmdButtonsmouseovercolorvalue() As String


        Get
            Return _HCmdButtonsmouseovercolorvalue
        End Get
        Set(ByVal Value As String)
            _HCmdButtonsmouseovercolorvalue = Value
        End Set
    End Property
    '
    Private _Backcolor As System.Drawing.Color = System.Drawing.Color.LightGray
    Private _HCmdButtonsBackcolorvalue As String

    ''' <summary>
    ''' Keeps the colour in this control's own field, defaulting to LightGray, and its HTML form
    ''' becomes the day and navigation buttons' background.
    ''' </summary>
    <Description("This Represents BackColor of Buttons")> _
    Public Overrides Property BackColor() As System.Drawing.Color
        Get
            Return _Backcolor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            _Backcolor = Value
            HCmdButtonsBackcolorvalue = System.Drawing.ColorTranslator.ToHtml(_Backcolor)
        End Set
    End Property

    Private Property HCmdButtonsBackcolorvalue() As String


        Get
            Return _HCmdButtonsBackcolorvalue
        End Get
        Set(ByVal Value As String)
            _HCmdButtonsBackcolorvalue = Value
        End Set
    End Property
    '
    Private _ForeColor As System.Drawing.Color = System.Drawing.Color.Black
    Private _HCmdButtonsForecolorvalue As String

    ''' <summary>
    ''' Its HTML form becomes the text colour of the day buttons only; the navigation buttons use
    ''' the title bar font colour.
    ''' </summary>
    <Description("This Represents ForeColor of Buttons")> _
    Public Overrides Property ForeColor() As System.Drawing.Color
        Get
            Return _ForeColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            _ForeColor = Value
            HCmdButtonsForecolorvalue = System.Drawing.ColorTranslator.ToHtml(_ForeColor)
        End Set
    End Property

    Private Property HCmdButtonsForecolorvalue() As String


        Get
            Return _HCmdButtonsForecolorvalue
        End Get
        Set(ByVal Value As String)
            _HCmdButtonsForecolorvalue = Value
        End Set
    End Property
    '
    Private _TitlebarColor As System.Drawing.Color = System.Drawing.Color.RoyalBlue
    Private _TitlebarColorvalue As String

    ''' <summary>
    ''' Its HTML form colours the title row and the row holding the month and year lists.
    ''' </summary>
    <Description("This Represents TitlebarColor of Calender")> _
    Public Property TitlebarColor() As System.Drawing.Color
        Get
            Return _TitlebarColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            _TitlebarColor = Value
            TitlebarColorvalue = System.Drawing.ColorTranslator.ToHtml(_TitlebarColor)
        End Set
    End Property

    Private Property TitlebarColorvalue() As String


        Get
            Return _TitlebarColorvalue
        End Get
        Set(ByVal Value As String)
            _TitlebarColorvalue = Value
        End Set
    End Property
    '
    Private _TodayBGColor As System.Drawing.Color = System.Drawing.Color.Orange
    Private _TodayBGColorvalue As String

    ''' <summary>
    ''' Its HTML form is the background for the cell whose short date equals today.
    ''' </summary>
    <Description("This Represents Today BackGround Color of Calender")> _
    Public Property TodayBGColor() As System.Drawing.Color
        Get
            Return _TodayBGColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            _TodayBGColor = Value
            TodayBGColorvalue = System.Drawing.ColorTranslator.ToHtml(_TodayBGColor)
        End Set
    End Property

    Private Property TodayBGColorvalue() As String


        Get
            Return _TodayBGColorvalue
        End Get
        Set(ByVal Value As String)
            _TodayBGColorvalue = Value
        End Set
    End Property
    '
    Private _TitlebarFontColor As System.Drawing.Color = System.Drawing.Color.White
    Private _TitlebarFontColorvalue As String

    ''' <summary>
    ''' Its HTML form colours the previous and next buttons' text and the month and year title.
    ''' </summary>
    <Description("This Represents Titlebar FontColor of Calender")> _
    Public Property TitlebarFontColor() As System.Drawing.Color
        Get
            Return _TitlebarFontColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            _TitlebarFontColor = Value
            TitlebarFontColorvalue = System.Drawing.ColorTranslator.ToHtml(_TitlebarFontColor)
        End Set
    End Property

    Private Property TitlebarFontColorvalue() As String


        Get
            Return _TitlebarFontColorvalue
        End Get
        Set(ByVal Value As String)
            _TitlebarFontColorvalue = Value
        End Set
    End Property
    '
    Private _SelecteddateColor As System.Drawing.Color = System.Drawing.Color.DarkCyan
    Private _SelecteddateColorvalue As String

    ''' <summary>
    ''' Its HTML form colours the selected day's background and every day's hover when that day is
    ''' the selected one.
    ''' </summary>
    <Description("This Represents Selected Date Color of Calender")> _
    Public Property SelectedDateColor() As System.Drawing.Color
        Get
            Return _SelecteddateColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            _SelecteddateColor = Value
            SelecteddateColorvalue = System.Drawing.ColorTranslator.ToHtml(_SelecteddateColor)
        End Set
    End Property

    Private Property SelecteddateColorvalue() As String

        Get
            Return _SelecteddateColorvalue
        End Get
        Set(ByVal Value As String)
            _SelecteddateColorvalue = Value
        End Set
    End Property
    '

    Private _Width As WebControls.Unit
    ''' <summary>
    ''' Keeps only the number of the Unit for layout, whatever its unit type, so 350px gives a
    ''' cWidth of 350.
    ''' </summary>
    Public Overrides Property Width() As WebControls.Unit
        Get
            Return _Width
        End Get
        Set(ByVal Value As WebControls.Unit)
            _Width = Value
            cWidth = _Width.Value


        End Set
    End Property

    Private _Height As WebControls.Unit
    ''' <summary>
    ''' Keeps only the Unit's number for layout. ShowCalender reserves 80 of it for the title,
    ''' header and list rows.
    ''' </summary>
    Public Overrides Property Height() As WebControls.Unit
        Get
            Return _Height
        End Get
        Set(ByVal Value As WebControls.Unit)
            _Height = Value
            cHeight = _Height.Value

        End Set
    End Property
    Private _left As WebControls.Unit
    ''' <summary>
    ''' Set from OnInit when the tag's style has a left entry. It also copies the pixel number into
    ''' Left.
    ''' </summary>
    Private Property CalenderLeft() As WebControls.Unit
        Get
            Return _left
        End Get
        Set(ByVal Value As WebControls.Unit)
            _left = Value
            Left = _left.Value

        End Set
    End Property
    Private _top As WebControls.Unit
    Private Property CalenderTop() As WebControls.Unit
        Get
            Return _top
        End Get
        Set(ByVal Value As WebControls.Unit)
            _top = Value
            Top = _top.Value

        End Set
    End Property
    Private _lft As String
    Public Property lft() As String
        Get
            Return _lft
        End Get
        Set(ByVal Value As String)
            _lft = Value
        End Set
    End Property

    ''' <summary>
    ''' These read WebControl.Font on each call, so a font change made before rendering reaches both
    ''' the day buttons and the navigation buttons.
    ''' </summary>
    Private ReadOnly Property _CFontBold() As Boolean
        Get
            Return Font.Bold
        End Get

    End Property
    Private ReadOnly Property _CFontItalic() As Boolean
        Get
            Return Font.Italic
        End Get

    End Property
    Private ReadOnly Property _CFontName() As String
        Get
            Return Font.Name
        End Get

    End Property
    Private ReadOnly Property _CFontSize() As String
        Get
            Return Font.Size.ToString()
        End Get

    End Property
    Private ReadOnly Property _CFontUnderline() As Boolean
        Get
            Return Font.Underline
        End Get

    End Property
    Private ReadOnly Property _CFontOverline() As Boolean
        Get
            Return Font.Overline
        End Get

    End Property
    Private ReadOnly Property _CFontStrikeout() As Boolean
        Get
            Return Font.Strikeout
        End Get

    End Property
    '-this Property is the help text of our control
    <Category("Appearance"), DefaultValue(""), Bindable(True)> _
    Private Property eText() As String
        Get
            Return _text
        End Get
        Set(ByVal Value As String)
            _text = Value
        End Set
    End Property
    ' -------------------------------------------------------------------
    'routine to initialise Days  as a collection
    ' ------------------------------------------------------------------
    Private Sub InitDays()
        ' A new CalendarDay is filled for every day, so each entry added to mcolDays holds its
        ' own day's values.
        _CalenderDrawHtml = ""
        ' Clearing first keeps repeated calls, from ShowCalender and from Days, from adding a
        ' second set of days.
        If mcolDays.Count > 0 Then mcolDays.Clear()
        For O As Integer = 1 To mnDaysInMonth
            Dim cday As New CalendarDay
            With cday
                ' Built from the shown year and month with this loop's day, for the today
                ' comparison in Draw.
                .DateString = FormatDateTime(DateSerial(mnYear, mnMonth, O), DateFormat.ShortDate)
                .dy = O.ToString()
                .mainclassClientID = Me.ClientID.ToString() + O.ToString().Trim()
                .mainclass = Me
                .bNextline = False
                ' Reads SetDate through ViewState for each day. Only its day number is kept.
                .cSelectedDate = SetDate.Day.ToString()
                .Cfontbold = _CFontBold
                .CfontItalic = _CFontItalic
                .Cfontname = _CFontName
                .Cfontsize = _CFontSize
                .CUnderline = _CFontUnderline
                .COverline = _CFontOverline
                .CStrikeout = _CFontStrikeout


                ' Marks the day that fills the seventh column, that is, where the leading blanks
                ' (mnDayMonthStarts-1) plus the day number is a multiple of 7. For a month
                ' starting on Wednesday (4), 3 blanks plus day 4 fills the first row, then days
                ' 11, 18 and 25 end the next rows.
                If mnDayMonthStarts = 1 Then
                    If O = 7 Then .bNextline = True
                    If O = 14 Then .bNextline = True
                    If O = 21 Then .bNextline = True
                    If O = 28 Then .bNextline = True
                End If
                If mnDayMonthStarts = 2 Then
                    If O = 6 Then .bNextline = True
                    If O = 13 Then .bNextline = True
                    If O = 20 Then .bNextline = True
                    If O = 27 Then .bNextline = True
                End If
                If mnDayMonthStarts = 3 Then
                    If O = 5 Then .bNextline = True
                    If O = 12 Then .bNextline = True
                    If O = 19 Then .bNextline = True
                    If O = 26 Then .bNextline = True
                End If
                If mnDayMonthStarts = 4 Then
                    If O = 4 Then .bNextline = True
                    If O = 11 Then .bNextline = True
                    If O = 18 Then .bNextline = True
                    If O = 25 Then .bNextline = True
                End If
                If mnDayMonthStarts = 5 Then
                    If O = 3 Then .bNextline = True
                    If O = 10 Then .bNextline = True
                    If O = 17 Then .bNextline = True
                    If O = 24 Then .bNextline = True
                End If
                If mnDayMonthStarts = 6 Then
                    If O = 2 Then .bNextline = True
                    If O = 9 Then .bNextline = True
                    If O = 16 Then .bNextline = True
                    If O = 23 Then .bNextline = True
                    If O = 30 Then .bNextline = True
                End If

                If mnDayMonthStarts = 7 Then
                    If O = 1 Then .bNextline = True
                    If O = 8 Then .bNextline = True
                    If O = 15 Then .bNextline = True
                    If O = 22 Then .bNextline = True
                    If O = 29 Then .bNextline = True
                End If
                ' Day cells are appended in day order, and ShowCalender writes this string right
                ' after the leading blanks.
                _CalenderDrawHtml = _CalenderDrawHtml + .Draw()

                ' Each day is added only after its HTML is built, so Days returns objects whose
                ' Draw has already run once.
                mcolDays.Add(cday)
            End With
        Next
        ' Tells Days not to rebuild the list. ShowCalender still calls InitDays each time it runs.
        mbDaysInitialized = True

    End Sub
    ' -------------------------------------------------------------------
    'routine to build the calendar HTML
    ' ------------------------------------------------------------------
    Public Function ShowCalender() As String


        ' Must run first: every size, blank-cell count and day below depends on the month fields
        ' it sets from SetDate.
        procSetDate(SetDate)

        Dim Totaldays As Int32
        Dim nCellHeight As Object
        Dim nCellWidth As Object
        Dim gnFontsize
        Dim nSpacer As Object

        ' Position of the last day's cell. With 300 pixels height, 5 rows give CInt(220/5)=44 and
        ' 6 rows give CInt(220/6)=37.
        Totaldays = mnDayMonthStarts + mnDaysInMonth - 1
        ' With the default 300 pixels width, CInt(300/7) rounds 42.86 to 43 pixels per column.
        nCellWidth = CInt(cWidth / 7)
        If Totaldays > 35 Then
            nCellHeight = CInt((cHeight - 80) / 6)
        Else
            nCellHeight = CInt((cHeight - 80) / 5)
        End If
        ' A default applies only while a value is still Nothing, so a colour set on this control
        ' stays. These must be filled before InitDays, because Draw calls ToString on them.
        If HCmdButtonsmouseovercolorvalue Is Nothing Then HCmdButtonsmouseovercolorvalue = System.Drawing.ColorTranslator.ToHtml(System.Drawing.Color.LightGray)
        If HCmdButtonsBackcolorvalue Is Nothing Then HCmdButtonsBackcolorvalue = System.Drawing.ColorTranslator.ToHtml(System.Drawing.Color.LightGray)
        If HCmdButtonsForecolorvalue Is Nothing Then HCmdButtonsForecolorvalue = System.Drawing.ColorTranslator.ToHtml(System.Drawing.Color.Black)
        If TitlebarColorvalue Is Nothing Then TitlebarColorvalue = System.Drawing.ColorTranslator.ToHtml(System.Drawing.Color.RoyalBlue)
        If TitlebarFontColorvalue Is Nothing Then TitlebarFontColorvalue = System.Drawing.ColorTranslator.ToHtml(System.Drawing.Color.White)
        If TodayBGColorvalue Is Nothing Then TodayBGColorvalue = System.Drawing.ColorTranslator.ToHtml(System.Drawing.Color.Orange)
        If SelecteddateColorvalue Is Nothing Then SelecteddateColorvalue = System.Drawing.ColorTranslator.ToHtml(System.Drawing.Color.DarkCyan)

        ' These are set before InitDays because Draw reads these sizes for every day cell.
        gnCellWidth = nCellWidth
        gnCellHeight = nCellHeight
        ' Fix truncates, so 300 pixels wide gives 1, and the title font size below becomes 2.5.
        gnFontsize = Fix(cWidth / 200)
        ' Builds the day cells now, after the sizes and colour strings exist.
        InitDays()
        ' write out the calendar HTML
        Dim write_html As String = ""
        Dim calender_nav As String = ""
        ' now draw the next , prev buttons that alter the calender


        calender_nav = "<INPUT type='submit' value='<<' name='" & Me.ClientID & "prev'" & vbCrLf.ToString()
        ' The previous button posts the form key ClientID followed by prev, which
        ' raisecontrolspostevents turns into a one-month step back.
        calender_nav = calender_nav & " onmouseover=""javascript:{{this.style.backgroundColor='" & HCmdButtonsmouseovercolorvalue.ToString() & "'}}"""
        calender_nav = calender_nav & " onmouseout=""javascript:{{this.style.backgroundColor='" & HCmdButtonsBackcolorvalue.ToString() & "'}}"""
        calender_nav = calender_nav & " Style=""HEIGHT:" & "'" & gnCellHeight & "' ;"
        calender_nav = calender_nav & " WIDTH:" & "'" & gnCellWidth & "' ;"
        ' Navigation text uses the title bar font colour, while the day buttons use ForeColor.
        calender_nav = calender_nav & " COLOR:" & "'" & TitlebarFontColorvalue.ToString() & "' ;"
        calender_nav += " TEXT-DECORATION:'" & IIf(_CFontUnderline, " underline ", " ") & IIf(_CFontOverline = True, " overline ", " ") & IIf(_CFontStrikeout = True, " line-through ", " ") & "' ;"
        If (_CFontBold) Then
            calender_nav += " FONT-WEIGHT:bold ; "
        End If
        If (_CFontItalic) Then
            calender_nav += " FONT-STYLE: italic ; "
        End If

        calender_nav = calender_nav & " FONT-FAMILY:" & "'" & _CFontName.ToString() & "' ;"
        calender_nav = calender_nav & " FONT-SIZE:" & "'" & _CFontSize.ToString() & "' ;"
        calender_nav = calender_nav & " BACKGROUND-COLOR:" & "'" & HCmdButtonsBackcolorvalue.ToString() & "'"""

        calender_nav = calender_nav & " runat=server>" & vbCrLf.ToString()


        ' Top and Left come from OnInit's reading of the tag's style, and the z-index from ZIndex.
        write_html = write_html & Hitcalender.send("<div id=""calendar"" style=""top: " & Top & "px; position: absolute ; left: " & Left & "px;  Z-index: " & ZIndex & """>")

        ' The outer table takes the full cWidth by cHeight, and the rows are sized from the cell
        ' values above.
        write_html = write_html & Hitcalender.send("<table border=""1"" width=""" & cWidth & """ height=""" & cHeight & """ cellspacing=""0"" style=""FONT-SIZE: 10pt; FONT-FAMILY: Verdana; FONT-WEIGHT:Bold;"">")

        ' day and navigation bar
        write_html = write_html & Hitcalender.send("<tr><td colspan=""7"" height=""10"" bgcolor=""" & TitlebarColorvalue & """>")
        write_html = write_html & Hitcalender.send("	<table border=""0"" width=""100%"" cellspacing=0>")
        write_html = write_html & Hitcalender.send("	<tr>")
        write_html = write_html & Hitcalender.send("	<td align=""left"">" & calender_nav.Trim() & "</td>")
        ' Shows the full month name and the year between the two navigation buttons.
        write_html = write_html & Hitcalender.send("	<td align=""center""><font size=""" & gnFontsize + 1.5 & """ face=""" & _CFontName.ToString() & """ color=""" & TitlebarFontColorvalue & """><b>" & MonthName(mnMonth, False) & " " & mnYear & "</b></font></td>")

        ' Same as the previous button except for its label and the name suffix next, which steps
        ' forward a month on postback.
        calender_nav = "<INPUT type='submit' value='>>' name='" & Me.ClientID & "next'" & vbCrLf.ToString()
        calender_nav = calender_nav & " onmouseover=""javascript:{{this.style.backgroundColor='" & HCmdButtonsmouseovercolorvalue.ToString() & "'}}"""
        calender_nav = calender_nav & " onmouseout=""javascript:{{this.style.backgroundColor='" & HCmdButtonsBackcolorvalue.ToString() & "'}}"""
        calender_nav = calender_nav & " Style=""HEIGHT:" & "'" & gnCellHeight & "' ;"
        calender_nav = calender_nav & " WIDTH:" & "'" & gnCellWidth & "' ;"
        calender_nav = calender_nav & " COLOR:" & "'" & TitlebarFontColorvalue.ToString() & "' ;"
        calender_nav += " TEXT-DECORATION:'" & IIf(_CFontUnderline, " underline ", " ") & IIf(_CFontOverline = True, " overline ", " ") & IIf(_CFontStrikeout = True, " line-through ", " ") & "' ;"

        If (_CFontBold) Then
            calender_nav += " FONT-WEIGHT:bold ; "
        End If
        If (_CFontItalic) Then
            calender_nav += " FONT-STYLE: italic ; "
        End If
        calender_nav = calender_nav & " FONT-FAMILY:" & "'" & _CFontName.ToString() & "' ;"
        calender_nav = calender_nav & " FONT-SIZE:" & "'" & _CFontSize.ToString() & "' ;"
        calender_nav = calender_nav & " BACKGROUND-COLOR:" & "'" & HCmdButtonsBackcolorvalue.ToString() & "'"""

        calender_nav = calender_nav & " runat=server>" & vbCrLf.ToString()


        write_html = write_html & Hitcalender.send("	<td align=""right"">" & calender_nav.Trim() & "</td>")
        write_html = write_html & Hitcalender.send("	</tr>")
        write_html = write_html & Hitcalender.send("	</table>")
        write_html = write_html & Hitcalender.send("</td></tr>")

        ' days of the week
        write_html = write_html & Hitcalender.send("<tr>")
        ' The header starts on Sunday to match mnDayMonthStarts, where Sunday is 1.
        write_html = write_html & Hitcalender.send("<td height=""15"" width=""" & nCellWidth & """ align=""center""><small>Sun</small></td>")
        write_html = write_html & Hitcalender.send("<td height=""15"" width=""" & nCellWidth & """ align=""center""><small>Mon</small></td>")
        write_html = write_html & Hitcalender.send("<td height=""15"" width=""" & nCellWidth & """ align=""center""><small>Tue</small></td>")
        write_html = write_html & Hitcalender.send("<td height=""15"" width=""" & nCellWidth & """ align=""center""><small>Wed</small></td>")
        write_html = write_html & Hitcalender.send("<td height=""15"" width=""" & nCellWidth & """ align=""center""><small>Thur</small></td>")
        write_html = write_html & Hitcalender.send("<td height=""15"" width=""" & nCellWidth & """ align=""center""><small>Fri</small></td>")
        write_html = write_html & Hitcalender.send("<td height=""15"" width=""" & nCellWidth & """ align=""center""><small>Sat</small></td>")
        write_html = write_html & Hitcalender.send("</tr>")
        ' Opens the first week's row. Later rows are opened and closed around Saturday cells by
        ' Draw.
        write_html = write_html & Hitcalender.send("<tr>")

        ' first blank spaces  as required
        For nSpacer = 1 To mnDayMonthStarts - 1
            ' Writes mnDayMonthStarts-1 grey blank cells before day 1. A month starting on Sunday
            ' gets none.
            write_html = write_html & Hitcalender.send("<td height=""" & nCellHeight & """ width=""" & nCellWidth & """ bgcolor=""#dddddd"">&nbsp;</td>")
        Next

        ' A For loop leaves its counter one past the limit, and at its start value when it never
        ' runs. Either way nSpacer becomes mnDayMonthStarts, and minus 1 it equals the blank
        ' count.
        nSpacer = nSpacer - 1 'This traps the previous for/next into the next variable
        write_html = write_html & Hitcalender.send(Me.CalenderDrawHtml)
        Dim nCollSpacer As Object
        ' Steps through the days, wrapping 7 back to 0 before each step, so nSpacer ends as the
        ' last day's column, from 1 to 7.
        For nCollSpacer = 1 To mcolDays.Count
            If nSpacer = 7 Then nSpacer = 0
            nSpacer = nSpacer + 1
        Next

        ' Pads the last row to seven cells. Starting on Wednesday with 30 days, there are 3 blanks
        ' and the last day sits in column 5, so 2 blank cells are added for 35 cells in total.
        If nSpacer < 7 Then
            For nSpacer = nSpacer To 6
                write_html = write_html & Hitcalender.send("<td height=""" & nCellHeight & """ width=""" & nCellWidth & """ bgcolor=""#dddddd"">&nbsp;</td>")
            Next
        End If

        write_html = write_html & Hitcalender.send("</tr>")


        ' The month and year lists are drawn in a full-width row coloured like the title bar.
        If ShowDateSelect = True Then
            ' send closes only the opening part, so the Style attribute and closing bracket follow
            ' on the same output line.
            write_html = write_html & Hitcalender.send("<tr><td height=""30"" colspan=""7"" align=""center""") & " Style="" BACKGROUND-COLOR:'" & TitlebarColorvalue.ToString() & "'"""
            write_html = write_html & " >"
            write_html = write_html & DrawDateSelect()

            write_html = write_html & Hitcalender.send("</td></tr>")
        End If

        write_html = write_html & Hitcalender.send("</table>")
        write_html = write_html & Hitcalender.send("</div>")


        ' The whole block is returned as one string for Render to write.
        ShowCalender = write_html

    End Function

    ''' <summary>
    ''' Builds two select lists that post back by script when changed. The month list offers all
    ''' twelve months, and the year list offers the year before, the year of and the year after
    ''' SetDate. The list matching mdDate is preselected in each.
    ''' </summary>
    Private Function DrawDateSelect() As String

        Dim nMonth As Integer
        Dim nCount As Integer
        Dim nStartYear As Integer
        Dim nEndYear As Integer
        ' A DropDownList that is never added to the page, used only to obtain a postback script
        ' call for the onchange handler.
        Dim listcontrol As New DropDownList
        listcontrol.ID = Me.ClientID & "month"

        Dim months As String = ""
        months = months & Hitcalender.send("	<table border=""0"">")
        months = months & Hitcalender.send("	<tr>")
        ' The script places ClientID followed by monthchanged in __EVENTARGUMENT, which
        ' raisecontrolspostevents checks before any form key. The list's own name carries the
        ' chosen month value.
        months = months & Hitcalender.send("	<td><select name='" & Me.ClientID & "month' onchange=""" & Page.GetPostBackEventReference(listcontrol, Me.ClientID & "monthchanged") & """>")

        For nMonth = 1 To 12
            months = months & "<option value=""" & CStr(nMonth) & """"
            ' Marks the option for the month procSetDate recorded, so the list opens on the shown
            ' month.
            If nMonth = Month(mdDate) Then
                months = months & Hitcalender.send(" selected>" & MonthName(nMonth, True) & "</option>")
            Else
                months = months & Hitcalender.send(">" & MonthName(nMonth, True) & "</option>")
            End If
        Next

        ' A second throwaway list gives the year list its own postback reference, with the
        ' argument ClientID followed by yearchanged.
        listcontrol = New DropDownList
        listcontrol.ID = Me.ClientID & "year"
        months = months & Hitcalender.send("	</select></td>")

        ' Only three years are offered, so a year further away is reached through repeated changes
        ' or the navigation buttons.
        nStartYear = Year(SetDate) - 1
        nEndYear = Year(SetDate) + 1
        months = months & Hitcalender.send("	<td><select name='" & Me.ClientID & "year' onchange=""" & Page.GetPostBackEventReference(listcontrol, Me.ClientID & "yearchanged") & """>")


        For nCount = nStartYear To nEndYear

            months = months & "<option value=""" & CStr(nCount) & """"
            If nCount = Year(mdDate) Then
                months = months & "  selected"
            End If
            months = months & Hitcalender.send(">" & nCount & "</option>")

        Next

        months = months & Hitcalender.send("	</select></td>")
        months = months & Hitcalender.send("	</tr></table>")

        ' Only the last list is disposed; neither list is part of the control tree.
        listcontrol.Dispose()

        DrawDateSelect = months

    End Function

    ' -------------------------------------------------------------------
    'obtain current date/time and pass to procSetDate
    ' -------------------------------------------------------------------
    Private Sub procSetDate(ByVal dDate As Date)
        ' record date values
        mdDate = dDate
        ' These month fields feed WeeksInMonth, the cell sizes, the day loop and the title.
        mnDay = dDate.Day
        mnMonth = dDate.Month
        mnYear = dDate.Year
        ' DateTime.DaysInMonth gives 29 for a leap-year February.
        mnDaysInMonth = DateTime.DaysInMonth(mnYear, mnMonth)
        ' The inner Calendar is given the first of the shown month.
        cal.SelectedDate = DateSerial(mnYear, mnMonth, 1)           'and work out start/end cells

        ' DayOfWeek counts Sunday as 0, so adding 1 maps Sunday to column 1 and Saturday to column
        ' 7.
        mnDayMonthStarts = DateSerial(mnYear, mnMonth, 1).DayOfWeek
        mnDayMonthStarts = mnDayMonthStarts + 1
    End Sub
    ' helper to output HTML followed by a CR/LF
    Shared Function send(ByVal sHtml As String) As String
        ' Each piece of markup ends with a CR/LF, which puts every emitted tag on its own line.
        send = sHtml & vbCrLf
    End Function
    ' -------------------------------------------------------------------
    Protected Overrides Sub OnInit(ByVal e As EventArgs)
        ' The base initialisation runs first, so Style already holds the tag's declared entries
        ' when they are read.
        MyBase.OnInit(e)

        Dim s As String
        Try

            For Each s In Me.Style.Keys
                ' Val reads the leading number of the style value, so 120px gives 120. The key
                ' match ignores case.
                If s.ToLower = "left" Then CalenderLeft = WebControls.Unit.Pixel(Val(Me.Style(s)))
                If s.ToLower = "top" Then CalenderTop = WebControls.Unit.Pixel(Val(Me.Style(s)))

            Next

            ' Set after reading the style, so any z-index in the tag has no effect on the rendered
            ' div.
            Me.ZIndex = 1001

        Catch ex As System.Exception

        End Try
    End Sub
    ''' <summary>
    ''' Writes an empty span whose onclick posts back with this control as the target. It then
    ''' writes the calendar markup from ShowCalender.
    ''' </summary>
    Protected Overrides Sub Render(ByVal output As System.Web.UI.HtmlTextWriter)
        Try
            ' The onclick goes on an empty span of the control's own: around the calendar it would
            ' post back as soon as its month or year list is clicked open.
            output.AddAttribute("onclick", Page.GetPostBackEventReference(Me))
            output.RenderBeginTag(HtmlTextWriterTag.Span)
            output.RenderEndTag()
            ' ShowCalender rebuilds the whole table from SetDate on every render.
            output.Write(ShowCalender())

        Catch ex As System.Exception
            Throw
        End Try

    End Sub
    ''' <summary>
    ''' Runs only on postbacks, during Load, so SetDate is updated before Render draws the month.
    ''' </summary>
    Private Sub Hitcalender_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        If Page.IsPostBack Then raisecontrolspostevents(sender, e)
    End Sub

    ''' <summary>
    ''' Works out what the user did from the posted form. If a list changed, __EVENTARGUMENT names
    ''' it. Otherwise the first form key starting with ClientID names the clicked button, as prev,
    ''' next or a day number. It updates SetDate and raises the matching event. Any exception, such
    ''' as no key being found or a key that is not a number, ends in the empty Catch, and no event
    ''' is raised.
    ''' </summary>
    Private Sub raisecontrolspostevents(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Dim myday As Object
            Dim mymonth As Object
            Dim myyear As Object
            Dim mydate As Object
            Dim i As Long
            Dim Formdataname As String
            ' Takes the first key that starts with ClientID. A clicked button appears before the
            ' select lists in the markup, so its key is found ahead of them.
            For i = 0 To Page.Request.Form.Keys.Count - 1
                If Page.Request.Form.Keys(i).ToString.IndexOf(Me.ClientID.ToString(), 0) = 0 Then
                    Formdataname = Page.Request.Form.Keys(i).ToString
                    Exit For
                End If
            Next

            ' Set by the select lists' postback script. It is checked first, and each list branch
            ' exits before the button keys are read.
            Dim CallingControl As String = Page.Request.Form("__EVENTARGUMENT")
            If Not CallingControl Is Nothing Then


                If CallingControl = Me.ClientID + "yearchanged" Then
                    myyear = CLng(Page.Request.Form(Me.ClientID + "year"))
                    ' Keeps the shown month and moves to the chosen year on day 1, so day 1
                    ' becomes the selected day.
                    SetDate = DateSerial(CInt(myyear), SetDate.Month, 1)
                    RaiseEvent hyearchanged(Me, CLng(myyear), e)

                    Exit Sub
                ElseIf CallingControl = Me.ClientID + "monthchanged" Then
                    myday = "1"
                    ' Keeps SetDate's year and moves to the chosen month on day 1.
                    mymonth = CInt(Page.Request.Form(Me.ClientID + "month"))
                    myyear = SetDate.Year.ToString()
                    mydate = DateSerial(CInt(myyear), CInt(mymonth), CInt(myday))
                    SetDate = CDate(mydate)
                    RaiseEvent hmonthchanged(Me, CInt(myday), CInt(mymonth), CLng(myyear), CDate(mydate), e)
                    Exit Sub
                End If
            End If

            ' Removing ClientID from the found key leaves prev, next or the clicked day number.
            Dim str As String = Formdataname
            str = str.Replace(Me.ClientID, "")

            If str.ToString().ToLower() = "next" Then
                ' AddMonths clamps the day, so a date on the 31st lands on the last day of a
                ' shorter month. The next lines then reset it to the 1st.
                SetDate = SetDate.AddMonths(1)
                myday = "1"
                mymonth = SetDate.Month.ToString()
                myyear = SetDate.Year.ToString()
                mydate = DateSerial(SetDate.Year, SetDate.Month, CInt(myday))
                SetDate = CDate(mydate)

                RaiseEvent hmonthchanged(Me, CInt(myday), CInt(mymonth), CLng(myyear), CDate(mydate), e)
            ElseIf str.ToString().ToLower() = "prev" Then
                ' The same one-month step back, again reset to the 1st of the new month.
                SetDate = SetDate.AddMonths(-1)
                myday = "1"
                mymonth = SetDate.Month.ToString()
                myyear = SetDate.Year.ToString()
                mydate = DateSerial(SetDate.Year, SetDate.Month, CInt(myday))
                SetDate = CDate(mydate)
                RaiseEvent hmonthchanged(Me, CInt(myday), CInt(mymonth), CLng(myyear), CDate(mydate), e)
            Else
                ' Any other suffix is taken as a day number. A text that is not a number makes
                ' CInt throw, which the Catch absorbs.
                myday = str.ToString().Trim

                mymonth = SetDate.Month.ToString()
                myyear = SetDate.Year.ToString()
                ' The clicked day is set within the month that was shown, and Draw highlights it
                ' on the next render.
                mydate = DateSerial(SetDate.Year, SetDate.Month, CInt(str))
                SetDate = CDate(mydate)


                RaiseEvent hdateselected(Me, CInt(myday), CInt(mymonth), CLng(myyear), CDate(mydate), e)

            End If

        Catch ex As System.Exception

        End Try
    End Sub
    ''' <summary>
    ''' Called by ASP.NET when the span's onclick posts back with this control as target. It toggles
    ''' a ViewState entry keyed by ID and argument between 1 and 0.
    ''' </summary>
    Public Sub RaisePostBackEvent(ByVal eventargs As String) Implements System.Web.UI.IPostBackEventHandler.RaisePostBackEvent
        ' An absent entry does not equal 1, so the first call for a key sets it to 1.
        If ViewState(Me.ID + eventargs) = 1 Then
            ViewState(Me.ID + eventargs) = 0
        Else
            ViewState(Me.ID + eventargs) = 1
        End If
    End Sub

End Class
