''' <summary>
''' Talks to the running site as a browser does: keeps the session cookie, follows redirects, and
''' posts the page last opened back with its hidden fields.
''' </summary>
Public Class Browser
    Public Shared ReadOnly Site As New Uri(If(Environment.GetEnvironmentVariable("BRINOLIN_SITE"), "http://127.0.0.1:8080/"))
    Private ReadOnly client As New HttpClient(New HttpClientHandler With {.CookieContainer = New CookieContainer}) With {
        .BaseAddress = Site}
    Public Property Url As Uri
    Public Property Html As String

    Public Function Open(path As String) As String
        Return Take(client.GetAsync(path).Result)
    End Function

    ''' <summary>Posts the form with the given name and value pairs, the button pressed among them.</summary>
    Public Function Post(ParamArray fields() As String) As String
        Dim form As New Dictionary(Of String, String)
        For Each m As Match In Regex.Matches(Html, "type=""hidden"" name=""([^""]*)"" id=""[^""]*"" value=""([^""]*)""")
            form(m.Groups(1).Value) = WebUtility.HtmlDecode(m.Groups(2).Value)
        Next
        For i = 0 To fields.Length - 1 Step 2
            form(fields(i)) = fields(i + 1)
        Next
        Return Take(client.PostAsync(Url, New FormUrlEncodedContent(form)).Result)
    End Function

    Private Function Take(response As HttpResponseMessage) As String
        Url = response.RequestMessage.RequestUri
        Html = response.Content.ReadAsStringAsync().Result
        Assert.True(response.IsSuccessStatusCode, Html)
        Return Html
    End Function

    ''' <summary>The value of the input of that name.</summary>
    Public Function Field(name As String) As String
        Dim input = Regex.Match(Html, "<input[^>]* name=""" & Regex.Escape(name) & """[^>]*>").Value
        Return WebUtility.HtmlDecode(Regex.Match(input, "value=""([^""]*)""").Groups(1).Value)
    End Function

    ''' <summary>The text of the element with that id.</summary>
    Public Function Text(id As String) As String
        Return WebUtility.HtmlDecode(Regex.Match(Html, " id=""" & id & """[^>]*>([^<]*)<").Groups(1).Value).Trim()
    End Function
End Class
