''' <summary>
''' Stand-in for the hospital system's sign-in, which is not part of this code and is not rebuilt.
''' A request whose session holds no UserCode is signed in with the user, outlet, counter and
''' head-office codes that Web.config's appSettings name.
''' </summary>
Public Class SignIn
    Implements IHttpModule

    Public Sub Init(ByVal application As HttpApplication) Implements IHttpModule.Init
        AddHandler application.PostAcquireRequestState,
            Sub(sender, e)
                Dim session = application.Context.Session
                If session IsNot Nothing AndAlso session("UserCode") Is Nothing Then
                    For Each key As String In {"UserCode", "PHCode", "PHCounter", "HoCode"}
                        session(key) = WebConfigurationManager.AppSettings(key)
                    Next
                End If
            End Sub
    End Sub

    Public Sub Dispose() Implements IHttpModule.Dispose
    End Sub
End Class
