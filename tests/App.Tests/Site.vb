' The tests share one site and database: one at a time
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

' A browser session against the running site (README's start command; HTTP_PORT as there)
Public Class Site
    Public Shared ReadOnly BaseUrl As String = "http://127.0.0.1:" & If(Environment.GetEnvironmentVariable("HTTP_PORT"), "8080") & "/Admin/"
    Private ReadOnly m_Client As HttpClient
    Private ReadOnly m_Cookies As New CookieContainer()

    Public Sub New()
        Dim handler As New HttpClientHandler()
        handler.AllowAutoRedirect = False
        handler.CookieContainer = m_Cookies
        m_Client = New HttpClient(handler)
    End Sub

    ' A cookie ("name=value") as a browser would keep it
    Public Sub SetCookie(ByVal cookie As String)
        m_Cookies.SetCookies(New Uri(BaseUrl), cookie)
    End Sub

    ' Signed in as the given user (test data: tests/App.Tests/data.sql)
    Public Shared Function SignedIn(Optional ByVal userName As String = "admin", Optional ByVal password As String = "admin") As Site
        Dim s As New Site()
        Dim r As HttpResponseMessage = s.Post("login.aspx", New Dictionary(Of String, String) From {{"username", userName}, {"password", password}})
        Assert.Equal(HttpStatusCode.Found, r.StatusCode)
        Return s
    End Function

    Public Function [Get](ByVal url As String) As HttpResponseMessage
        Return m_Client.GetAsync(BaseUrl & url).Result
    End Function

    Public Function Post(ByVal url As String, ByVal values As IEnumerable(Of KeyValuePair(Of String, String))) As HttpResponseMessage
        Return m_Client.PostAsync(BaseUrl & url, New FormUrlEncodedContent(values)).Result
    End Function

    Public Shared Function Text(ByVal r As HttpResponseMessage) As String
        Return r.Content.ReadAsStringAsync().Result
    End Function

    ' Where a redirect points, without the site's path
    Public Shared Function Location(ByVal r As HttpResponseMessage) As String
        Return Regex.Replace(Convert.ToString(r.Headers.Location), "^.*/Admin/", "")
    End Function
End Class
