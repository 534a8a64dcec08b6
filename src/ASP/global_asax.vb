Namespace ASP
    ''' <summary>
    ''' The application class of the site, as the precompiled global.asax entry names it; Mono
    ''' creates each HttpApplication from it.
    ''' </summary>
    Public Class global_asax
        Inherits System.Web.HttpApplication
    End Class
End Namespace
