Namespace ASP
    ''The site's application class (Global.asax)
    Public Class global_asax
        Inherits System.Web.HttpApplication
    End Class
End Namespace
