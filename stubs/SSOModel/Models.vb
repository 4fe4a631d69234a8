' Small replacement for the SSO service's client library: the session the agent sends to
' checkSession.aspx (as JSON) and the answer it gets back.
Namespace models
    Public Class Session
        Public Property username As String
        Public Property sessionUID As String
    End Class

    Public Class SSOResponse
        ''' <summary>"OK" for a valid session, "FAILED" otherwise.</summary>
        Public Property code As String
    End Class
End Namespace
