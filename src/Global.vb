Namespace ASP
    ''' <summary>
    ''' Empty, so each application event keeps HttpApplication's default handling.
    ''' </summary>
    Public Class global_asax
        Inherits HttpApplication
    End Class
End Namespace
