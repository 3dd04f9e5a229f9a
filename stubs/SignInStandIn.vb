'Stand-in for the portal's sign-in, which is not part of this code: it puts the signed-in user's
'year, unit and user number from Web.config's appSettings into each new session.
Public Class SignInStandIn
    Implements IHttpModule

    Public Sub Init(ByVal objApp As HttpApplication) Implements IHttpModule.Init
        AddHandler objApp.PostAcquireRequestState, AddressOf PostAcquireRequestState
    End Sub

    Private Sub PostAcquireRequestState(ByVal sender As Object, ByVal e As EventArgs)
        If HttpContext.Current.Session Is Nothing OrElse Not HttpContext.Current.Session.IsNewSession Then Return
        For Each strKey As String In {"Default_Year", "Default_UnitNo", "Default_UserNo"}
            HttpContext.Current.Session(strKey) = System.Configuration.ConfigurationManager.AppSettings(strKey)
        Next
    End Sub

    Public Sub Dispose() Implements IHttpModule.Dispose
    End Sub
End Class
