''' <summary>
''' Stands in for the hospital's sign-in page, which is not part of this project. It checks no
''' password: the hospital code, user code and user name posted to it become Session("HoCode"),
''' Session("UserCode") and Session("UserName"), and the browser goes back to ReturnUrl.
''' </summary>
Public Class Login
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        If Request.HttpMethod = "POST" Then
            Session("HoCode") = Request.Form("HoCode")
            Session("UserCode") = Request.Form("UserCode")
            Session("UserName") = Request.Form("UserName")
            Response.Redirect(If(Request.QueryString("ReturnUrl"), "~/Insurance/InsHome.aspx?menu=IN"))
        End If
    End Sub

    Protected Overrides Sub Render(ByVal writer As System.Web.UI.HtmlTextWriter)
        writer.Write("<form method=""post"">Hospital code <input name=""HoCode"" value=""H01"" /> " &
                     "User code <input name=""UserCode"" /> User name <input name=""UserName"" /> " &
                     "<input type=""submit"" value=""Sign in"" /></form>")
    End Sub
End Class
