' Sign-in page (~/Admin/login.aspx): user name, password and remember me
Public Class login
    Inherits AspNetMaker9_Travel_System_Centralized

    ''' <summary>
    ''' Error text shown by Render; it stays empty on a GET and after a successful sign-in, which
    ''' redirects.
    ''' </summary>
    Private sMessage As String = ""

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        Language = New cLanguage(Nothing)
        Conn = New cConnection()
        Security = New cAdvancedSecurity(Nothing)
        ' A GET only shows the form; the rest handles the posted fields.
        If Request.HttpMethod <> "POST" Then Exit Sub
        Dim sUserName As String = Convert.ToString(Request.Form("username"))
        Dim sPassword As String = Convert.ToString(Request.Form("password"))
        If Security.ValidateUser(sUserName, sPassword) Then
            ' Any non-empty value turns on remember me; the checkbox posts "a".
            If ew_NotEmpty(Request.Form("rememberme")) Then Security.SetAutoLogin(sUserName, sPassword)
            Dim sUrl As String = Security.LastUrl
            ' LastUrl comes from the session value saved by SaveLastUrl; when there is none,
            ' FlightCompanyDictionarylist.aspx is used.
            If ew_Empty(sUrl) Then sUrl = "FlightCompanyDictionarylist.aspx"
            Conn.Dispose()
            ' Response.Redirect(url) ends the request by throwing ThreadAbortException, so the
            ' error message below is set only when ValidateUser fails.
            Response.Redirect(sUrl)
        End If
        sMessage = Language.Phrase("InvalidUidPwd")
    End Sub

    Protected Sub Page_Unload(ByVal sender As Object, ByVal e As System.EventArgs)
        If Conn IsNot Nothing Then Conn.Dispose()
    End Sub

    Protected Overrides Sub Render(ByVal writer As HtmlTextWriter)
        writer.Write("<!DOCTYPE html>" & vbCrLf & "<html><head><title>" & Language.Phrase("Login") & "</title></head><body>" & vbCrLf)
        writer.Write("<p class=""aspnetmaker ewTitle"">" & Language.Phrase("Login") & "</p>" & vbCrLf)
        If ew_NotEmpty(sMessage) Then writer.Write("<p class=""ewErrorMessage"">" & sMessage & "</p>" & vbCrLf)
        writer.Write("<form method=""post"" action=""login.aspx"">" & vbCrLf)
        ' The posted user name is put back HTML-encoded; the password field is always left empty.
        writer.Write("<p>" & Language.Phrase("UserName") & " <input type=""text"" name=""username"" value=""" & ew_HtmlEncode(Request.Form("username")) & """ /></p>" & vbCrLf)
        writer.Write("<p>" & Language.Phrase("Password") & " <input type=""password"" name=""password"" /></p>" & vbCrLf)
        writer.Write("<p><label><input type=""checkbox"" name=""rememberme"" value=""a"" /> " & Language.Phrase("RememberMe") & "</label></p>" & vbCrLf)
        writer.Write("<p><input type=""submit"" value=""" & Language.Phrase("LoginBtn") & """ /></p>" & vbCrLf & "</form></body></html>")
    End Sub
End Class
