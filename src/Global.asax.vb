''' <summary>The application class; the site's Global.asax makes the application of this class.</summary>
Public Class _global_asax
    Inherits System.Web.HttpApplication
End Class
