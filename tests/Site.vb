Imports System.Collections.Specialized
Imports System.Net
Imports System.Net.Sockets
Imports System.Text.RegularExpressions

''' <summary>
''' Runs the project's start script on a free loopback port, and posts back to its page as a
''' browser does.
''' </summary>
Public Class Site
    Implements IDisposable

    Private ReadOnly server As Process
    Private ReadOnly url As String

    Public Sub New()
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        Dim port = CType(listener.LocalEndpoint, IPEndPoint).Port
        listener.Stop()
        url = "http://127.0.0.1:" & port & "/webform1.aspx"
        Dim root = IO.Path.GetFullPath(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../.."))
        server = Process.Start(New ProcessStartInfo("bash", "-c 'exec ./start.sh " & port & " >/dev/null 2>&1'") With {.WorkingDirectory = root, .UseShellExecute = False})
        Dim deadline = Now.AddMinutes(3)
        Do
            Try
                Open()
                Exit Do
            Catch ex As WebException When Now < deadline
                Threading.Thread.Sleep(1000)
            End Try
        Loop
    End Sub

    Public Function Open() As String
        Using client As New WebClient
            Return client.DownloadString(url)
        End Using
    End Function

    ''' <summary>
    ''' Posts the page's fields in page order: hidden and text fields with their values, each list
    ''' with its selected option (or value for the list named choose), and of the submit buttons
    ''' only the clicked one.
    ''' </summary>
    Public Function Post(html As String, Optional clicked As String = Nothing, Optional target As String = "", Optional argument As String = "", Optional choose As String = Nothing, Optional value As String = Nothing) As String
        Dim form As New NameValueCollection
        For Each field As Match In Regex.Matches(html, "<(input|select)\b((?:'[^']*'|""[^""]*""|[^'"">])*)>", RegexOptions.IgnoreCase)
            Dim attributes = field.Groups(2).Value
            Dim name = Regex.Match(attributes, "name=['""]([^'""]*)").Groups(1).Value
            If field.Groups(1).Value = "select" Then
                Dim options = html.Substring(field.Index, html.IndexOf("</select>", field.Index) - field.Index)
                form.Add(name, If(name = choose, value, Regex.Match(options, "value=""(\d+)""\s+selected").Groups(1).Value))
            ElseIf attributes.Contains("'submit'") Then
                If name = clicked Then form.Add(name, "")
            Else
                form.Add(name, WebUtility.HtmlDecode(Regex.Match(attributes, "value=""([^""]*)""").Groups(1).Value))
            End If
        Next
        form("__EVENTTARGET") = target
        form("__EVENTARGUMENT") = argument
        Using client As New WebClient
            Return Text.Encoding.UTF8.GetString(client.UploadValues(url, form))
        End Using
    End Function

    ''' <summary>
    ''' Chooses from the month or year list as its onchange script posts.
    ''' </summary>
    Public Function Choose(html As String, list As String, value As Integer) As String
        Return Post(html, target:="Hitcalender1" & list, argument:="Hitcalender1" & list & "changed", choose:="Hitcalender1" & list, value:=CStr(value))
    End Function

    Public Shared Function Title(html As String) As String
        Return Regex.Match(html, "<b>([^<]*)</b>").Groups(1).Value
    End Function

    Public Shared Function TextBox1(html As String) As String
        Return WebUtility.HtmlDecode(Regex.Match(html, "value=""([^""]*)"" name=""TextBox1""").Groups(1).Value)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Process.Start("kill", "-TERM " & server.Id).WaitForExit()
        server.WaitForExit()
    End Sub
End Class
