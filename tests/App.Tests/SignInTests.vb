' Sign-in through the running site
Public Class SignInTests

    <Fact>
    Public Sub PageAskedForWithoutSignInReturnsAfterSignIn()
        Dim s As New Site()
        ' Site turns off automatic redirects, so the 302 and its Location header stay visible to
        ' the asserts.
        Dim r = s.Get("Company_Aboutedit.aspx?AboutID=1")
        Assert.Equal(HttpStatusCode.Found, r.StatusCode)
        Assert.Equal("login.aspx", Site.Location(r))
        ' The same Site carries the cookies from the first request into the login post, so the
        ' redirect back to the page first asked for is checked within one session.
        r = s.Post("login.aspx", New Dictionary(Of String, String) From {{"username", "admin"}, {"password", "admin"}})
        Assert.Equal("Company_Aboutedit.aspx?AboutID=1", Site.Location(r))
        Assert.Equal(HttpStatusCode.OK, s.Get("Company_Aboutedit.aspx?AboutID=1").StatusCode)
    End Sub

    <Fact>
    Public Sub WrongPasswordStaysOnLoginPage()
        Dim r = New Site().Post("login.aspx", New Dictionary(Of String, String) From {{"username", "admin"}, {"password", "wrong"}})
        Assert.Equal(HttpStatusCode.OK, r.StatusCode)
        Assert.Contains("Incorrect user name or password", Site.Text(r))
    End Sub

    <Fact>
    Public Sub RememberMeSignsInOnANewSession()
        Dim s As New Site()
        Dim r = s.Post("login.aspx", New Dictionary(Of String, String) From {{"username", "admin"}, {"password", "admin"}, {"rememberme", "a"}})
        ' First throws if no Set-Cookie header contains AutoLogin, which fails the test here.
        Dim cookie = r.Headers.GetValues("Set-Cookie").First(Function(c) c.Contains("AutoLogin"))
        ' A new Site starts with an empty cookie container, so only the copied cookie can sign it
        ' in.
        Dim other As New Site()
        ' Keeps only the name=value part before the first semicolon, which drops the cookie's
        ' attributes.
        other.SetCookie(cookie.Substring(0, cookie.IndexOf(";"c)))
        Assert.Equal(HttpStatusCode.OK, other.Get("Company_Aboutedit.aspx?AboutID=1").StatusCode)
    End Sub

    <Fact>
    Public Sub UserWithoutEditRightsGoesToTheList()
        ' SignedIn already asserts that this login answered with a redirect.
        Dim r = Site.SignedIn("viewer", "viewer").Get("Company_Aboutedit.aspx?AboutID=1")
        Assert.Equal("Company_Aboutlist.aspx", Site.Location(r))
    End Sub
End Class
