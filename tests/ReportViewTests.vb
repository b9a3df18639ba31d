' Requests the report page as the host serves it (start.sh); BRIVALIA_PORT names its port.
Public Class ReportViewTests

    ' The page's error script, as its Catch blocks write it ahead of each message.
    Private Const ErrorScript As String = "t}zMMPMrLX" & ChrW(23) & ChrW(24)
    ''' <summary>
    ''' The text the page writes when its load fails: a fixed prefix, the error script, then the
    ''' start of the NullReferenceException message.
    ''' </summary>
    Private Const PageLoadFailure As String = ChrW(3) & "L\MVOK" & ChrW(1) & ErrorScript & "Object reference not set"

    ''' <summary>
    ''' Falls back to port 8080 when BRIVALIA_PORT is unset.
    ''' </summary>
    Private Shared ReadOnly PageUrl As String = "http://127.0.0.1:" & If(Environment.GetEnvironmentVariable("BRIVALIA_PORT"), "8080") & "/ReportView.aspx"
    Private Shared ReadOnly Client As New HttpClient()

    Private Shared Function HiddenField(ByVal html As String, ByVal name As String) As String
        ' Expects id before value, both in double quotes; a missing field yields an empty group
        ' value.
        Return Regex.Match(html, "id=""" & name & """ value=""([^""]*)""").Groups(1).Value
    End Function

    <Fact>
    Public Async Function OpeningThePageShowsItsFormAndTheFailureThroughTheErrorScript() As Task
        Dim html As String = Await Client.GetStringAsync(PageUrl)

        Assert.Contains("id=""form1""", html)
        Assert.Contains("PageRequestManager._initialize('ScriptManager'", html)
        For Each id As String In {"ResultPanel", "SaveButton", "客户查询"}
            Assert.Contains("id=""" & id & """", html)
        Next
        Assert.Contains(PageLoadFailure, html)
        ' Exactly one error script means page load is the only failure on a plain GET.
        Assert.Equal(1, Regex.Matches(html, Regex.Escape(ErrorScript)).Count)
    End Function

    <Fact>
    Public Async Function SavePostbackRunsDbSaveAndShowsItsFailureThroughTheErrorScript() As Task
        Dim form As String = Await Client.GetStringAsync(PageUrl)
        ' Sending back the page's own view state and event validation, plus the button's name and
        ' caption, makes ASP.NET treat the post as a click on SaveButton.
        Dim fields As New Dictionary(Of String, String) From {
            {"__VIEWSTATE", HiddenField(form, "__VIEWSTATE")},
            {"__EVENTVALIDATION", HiddenField(form, "__EVENTVALIDATION")},
            {"SaveButton", "保存"}
        }

        Dim response As HttpResponseMessage = Await Client.PostAsync(PageUrl, New FormUrlEncodedContent(fields))
        Dim html As String = Await response.Content.ReadAsStringAsync()

        Assert.True(response.IsSuccessStatusCode, html)
        Assert.Contains(PageLoadFailure, html)
        ' With the script written twice, splitting on it gives three parts: the markup before, the
        ' load failure and the save failure. The last part must name Fill rather than a null
        ' reference.
        Dim messages As String() = html.Split(ErrorScript)
        Assert.Equal(3, messages.Length)
        Assert.DoesNotContain("Object reference not set", messages(2))
        Assert.Contains("Fill", messages(2))
    End Function

End Class
