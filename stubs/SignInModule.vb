' Stand-in for Windows sign-in, which Mono lacks: signs each request in as the account that runs the server.
Public Class SignInModule
    Implements IHttpModule

    Public Sub Init(app As HttpApplication) Implements IHttpModule.Init
        AddHandler app.AuthenticateRequest, Sub() app.Context.User = New GenericPrincipal(New GenericIdentity(Environment.UserName), {})
    End Sub

    Public Sub Dispose() Implements IHttpModule.Dispose
    End Sub
End Class
