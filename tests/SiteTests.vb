Imports System.IO
Imports System.Net
Imports System.Net.Http
Imports System.Text
Imports System.Text.RegularExpressions
Imports Xunit

''' <summary>Runs ./start, as the README says, waits until the site answers, and ends it after.</summary>
Public Class Site
    Implements IDisposable

    Public ReadOnly Root As String = AppContext.BaseDirectory
    ''' <summary>
    ''' Redirects are turned off so the tests can read the 302 status and Location header themselves
    ''' instead of following them to the next page.
    ''' </summary>
    Public ReadOnly Client As New HttpClient(New HttpClientHandler With {.AllowAutoRedirect = False}) With {.BaseAddress = New Uri("http://127.0.0.1:8080/")}
    ''' <summary>
    ''' The output event handler and Printed run on different threads, so both take a lock on this
    ''' builder.
    ''' </summary>
    Private ReadOnly Output As New StringBuilder
    Private ReadOnly Start As Process

    Public Sub New()
        ' Walks up from the test binary folder one parent at a time until a folder holds the start
        ' script. Root then also serves as the base for the site's src folder.
        Do Until File.Exists(Path.Combine(Root, "start"))
            Root = Path.GetDirectoryName(Root)
        Loop
        Start = Process.Start(New ProcessStartInfo(Path.Combine(Root, "start")) With {.RedirectStandardOutput = True})
        ' Each line of standard output is appended as it arrives. At the end of the stream e.Data
        ' is Nothing, which adds an empty line.
        AddHandler Start.OutputDataReceived, Sub(s, e)
                                                 SyncLock Output
                                                     Output.AppendLine(e.Data)
                                                 End SyncLock
                                             End Sub
        Start.BeginOutputReadLine()
        Dim until = DateTime.Now.AddSeconds(90)
        ' Polls the home page until it returns 200. A refused connection surfaces from .Result as
        ' an AggregateException. The filter swallows it, and the loop sleeps 500 ms, only while
        ' under 90 seconds and while start is still running. Otherwise the exception escapes and
        ' fails the fixture.
        Do
            Try
                If Client.GetAsync("").Result.StatusCode = HttpStatusCode.OK Then Exit Do
            Catch ex As AggregateException When DateTime.Now < until AndAlso Not Start.HasExited
                Threading.Thread.Sleep(500)
            End Try
        Loop
    End Sub

    ''' <summary>What ./start has printed, the mail server's messages among it, once it holds the text or after 10 seconds.</summary>
    Public Function Printed(waitFor As String) As String
        Dim text = ""
        ' Takes 100 tries, 100 ms apart, about 10 seconds in all. If the text never appears, it
        ' still returns what was printed, so the caller's assertions report the miss.
        For i = 1 To 100
            SyncLock Output
                text = Output.ToString()
            End SyncLock
            If text.Contains(waitFor) Then Exit For
            Threading.Thread.Sleep(100)
        Next
        Return text
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Kill(True) ends the whole process tree, including any servers that start launched.
        Start.Kill(True)
        Start.WaitForExit()
    End Sub
End Class

''' <summary>
''' xUnit builds one Site for every test in this class and disposes it after the last one. All tests
''' therefore share one running site and one output log.
''' </summary>
Public Class SiteTests
    Implements IClassFixture(Of Site)

    Private ReadOnly Site As Site

    Public Sub New(site As Site)
        Me.Site = site
    End Sub

    <Fact>
    Public Sub HomeShowsTheEnquiryForm()
        Dim page = Site.Client.GetStringAsync("").Result
        For Each field In {"<input name=""txtName""", "<input name=""txtEmail""", "<input name=""txtNumber""", "<textarea name=""txtMessage""", "name=""btnSubmit"" value=""Submit"""}
            Assert.Contains(field, page)
        Next
    End Sub

    ''' <summary>Posts the enquiry form as a browser does, with the hidden fields of a fresh GET.</summary>
    Private Function Submit(name As String, email As String, number As String, message As String) As HttpResponseMessage
        Dim fields As New Dictionary(Of String, String) From {
            {"txtName", name}, {"txtEmail", email}, {"txtNumber", number}, {"txtMessage", message}, {"btnSubmit", "Submit"}}
        ' Copies every hidden field whose name begins with two underscores from a fresh GET. The
        ' form state and validation values then match what the server just issued.
        For Each hidden As Match In Regex.Matches(Site.Client.GetStringAsync("").Result, "name=""(__\w+)"" id=""\w+"" value=""([^""]*)""")
            fields(hidden.Groups(1).Value) = hidden.Groups(2).Value
        Next
        Return Site.Client.PostAsync("Default.aspx", New FormUrlEncodedContent(fields)).Result
    End Function

    <Fact>
    Public Sub SubmitMailsTheEncodedEnquiryThenRedirects_OrFailsWithoutMailServer()
        ' The inputs hold tags and ampersands, so the mail body shows whether each field is
        ' HTML-encoded.
        Dim answer = Submit("Ann <b>Lee</b>", "ann&lee@mail.example", "555 <i>1</i>", "Hi & <script>x</script>")
        Assert.Equal(HttpStatusCode.Found, answer.StatusCode)
        Assert.EndsWith("/ThankYou.aspx", answer.Headers.Location.ToString())
        Dim mail = Site.Printed("END MESSAGE")
        For Each part In {"From: no-reply@company.example", "To: enquiries@company.example", "Subject: NEW ENQUIRY FROM WEBSITE", "Content-Type: text/html",
                          "Name: </b></td><td style='color: #4897fe'>Ann &lt;b&gt;Lee&lt;/b&gt;",
                          "Email Address: </b></td><td style='color: #4897fe'>ann&amp;lee@mail.example",
                          "Contact Number: </b></td><td style='color: #4897fe'>555 &lt;i&gt;1&lt;/i&gt;",
                          "Message: </b></td><td style='color: #4897fe'>Hi &amp; &lt;script&gt;x&lt;/script&gt;"}
            Assert.Contains(part, mail)
        Next

        ' Stops the mail server by matching its command line. The same submit should then fail
        ' with 500 and no redirect. Because the site is shared, later tests in this class also run
        ' without it.
        Process.Start("pkill", "-f ""aiosmtpd -n""").WaitForExit()
        answer = Submit("Ann", "ann@mail.example", "555", "Hi")
        Assert.Equal(HttpStatusCode.InternalServerError, answer.StatusCode)
        Assert.Null(answer.Headers.Location)
    End Sub

    <Fact>
    Public Sub ThankYouPageThanks()
        Assert.Contains("Thank you for your enquiry", Site.Client.GetStringAsync("ThankYou.aspx").Result)
    End Sub

    <Theory>
    <InlineData("Master", True)>
    <InlineData("MasterNoHeader", False)>
    Public Sub ContentPageRendersInsideTheMastersForm(master As String, header As Boolean)
        ' Writes a throwaway content page under src so the running site serves it from test-Master
        ' or test-MasterNoHeader.
        Dim folder = Path.Combine(Site.Root, "src", "test-" & master)
        Directory.CreateDirectory(folder)
        Try
            File.WriteAllText(Path.Combine(folder, "Page.aspx"), $"<%@ Page Language=""vb"" MasterPageFile=""~/{master}.Master"" %>
<asp:Content ContentPlaceHolderID=""ContentPlaceHolder1"" runat=""server"">Content of {master}</asp:Content>")
            Dim page = Site.Client.GetStringAsync($"test-{master}/Page.aspx").Result
            ' ctl00_form1 is the master's form id with the ctl00 prefix. The content must render
            ' inside that form.
            Assert.Matches($"<form [^>]*id=""ctl00_form1"">[\s\S]*Content of {master}\s*</form>", page)
            Assert.Equal(header, page.Contains("<header><h1><a href=""../Default.aspx"">DalreDex</a></h1></header>"))
        Finally
            ' Runs even when an assertion fails, so no test folder is left in src.
            Directory.Delete(folder, True)
        End Try
    End Sub
End Class
