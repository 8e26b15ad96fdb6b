Namespace ASP
    ' The application class that the designer file names; there is no Global.asax file (the run time would name its own class alike).
    Public Class global_asax
        Inherits HttpApplication
    End Class
End Namespace
