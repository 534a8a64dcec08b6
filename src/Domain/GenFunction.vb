Imports System.IO
Imports System.Web
Imports System.Web.UI

Namespace Cylaza.Mediware.CAS.Domain.COM
    Public Class GenFunction
        ''' <summary>
        ''' Sends a browser that has not signed in (no Session("UserCode")) to the sign-in page,
        ''' which brings it back to the page it asked for.
        ''' </summary>
        Public Sub CheckSession()
            Dim context As HttpContext = HttpContext.Current
            If context.Session("UserCode") Is Nothing Then
                context.Response.Redirect("~/Login.aspx?ReturnUrl=" & HttpUtility.UrlEncode(context.Request.RawUrl))
            End If
        End Sub

        ''' <summary>
        ''' Registers the script on the current page, like the page's own RunScript; addDocumentReady
        ''' wraps it in $(document).ready. Where the current handler is no page, as in a page
        ''' method, there is nothing to register it on and it is left out.
        ''' </summary>
        Public Sub RunScript(ByVal Script As String, ByVal addScriptTags As Boolean, ByVal addDocumentReady As Boolean)
            Dim page As Page = TryCast(HttpContext.Current.Handler, Page)
            If page Is Nothing Then Return
            If addDocumentReady Then
                Script = "$(document).ready(function() {   " & Script & "});"
            End If
            ScriptManager.RegisterClientScriptBlock(page, page.GetType, DateTime.Now.ToString("yyyyMMddHHmmss") & Rnd(1500), Script, addScriptTags)
        End Sub

        ''' <summary>
        ''' Appends a dated line with the message, the exception and the two details to
        ''' App_Data/ErrorLog.txt.
        ''' </summary>
        Public Sub AddToLogFile(ByVal message As String, ByVal ex As Exception, ByVal detail1 As String, ByVal detail2 As String)
            File.AppendAllText(HttpContext.Current.Server.MapPath("~/App_Data/ErrorLog.txt"),
                               DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss") & " " & message & " | " & ex.GetType().FullName & " | " & detail1 & " | " & detail2 & Environment.NewLine)
        End Sub
    End Class
End Namespace
