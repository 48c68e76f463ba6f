Namespace ASP
    ''' <summary>
    ''' Web application class that adds nothing to HttpApplication.
    ''' </summary>
    Public Class GlobalParam
        Inherits System.Web.HttpApplication
    End Class
End Namespace
