''' <summary>
''' Each handler replaces TextBox1's text, so the box shows only the latest calendar event.
''' </summary>
Public Class WebForm1
    Inherits System.Web.UI.Page


#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Put user code to initialize the page here
    End Sub
    Private Sub Hitcalender1_hyearchanged(ByVal sender As System.Object, ByVal year As Long, ByVal e As System.EventArgs) Handles Hitcalender1.hyearchanged
        TextBox1.Text = "year : " & year & " selected"

    End Sub

    ''' <summary>
    ''' The first line assigns and the next two append, so text left by an earlier event is
    ''' discarded.
    ''' </summary>
    Private Sub Hitcalender1_hmonthchanged(ByVal sender As System.Object, ByVal day As Integer, ByVal month As Integer, ByVal year As Long, ByVal caldate As Date, ByVal e As System.EventArgs) Handles Hitcalender1.hmonthchanged
        TextBox1.Text = "day : " & day
        TextBox1.Text += "  month : " & month
        TextBox1.Text += "  year : " & year & " selected"
    End Sub

    Private Sub Hitcalender1_hdateselected(ByVal sender As System.Object, ByVal day As Integer, ByVal month As Integer, ByVal year As Long, ByVal caldate As Date, ByVal e As System.EventArgs) Handles Hitcalender1.hdateselected
        ' The Date becomes text through the current culture, so the shown format depends on server
        ' settings.
        TextBox1.Text = "date : " & caldate & " selected"
    End Sub
End Class
