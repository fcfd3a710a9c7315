' Stands in for the accounting SDK (MYOB.AccountRight.SDK): the API configuration, the company file credentials and the
' online sign-in (OAuth) token types that the program keeps for an online file.

Namespace MYOB.AccountRight.SDK

    Public Class ApiConfiguration
        Public Const DefaultApiBaseUrl As String = "http://localhost:8080/accountright"

        Public Sub New(ByVal apiBaseUrl As String)
            Me.ApiBaseUrl = apiBaseUrl
        End Sub

        Public Sub New(ByVal clientId As String, ByVal clientSecret As String, ByVal redirectUrl As String)
            Me.ClientId = clientId
            Me.ClientSecret = clientSecret
            Me.RedirectUrl = redirectUrl
            Me.ApiBaseUrl = DefaultApiBaseUrl
        End Sub

        Public Property ApiBaseUrl As String
        Public Property ClientId As String
        Public Property ClientSecret As String
        Public Property RedirectUrl As String
    End Class

    Public Class CompanyFileCredentials
        Public Sub New(ByVal username As String, ByVal password As String)
            Me.Username = username
            Me.Password = password
        End Sub

        Public Property Username As String
        Public Property Password As String
    End Class

    Public Class OAuthTokens
        Public Property AccessToken As String
        Public Property RefreshToken As String
        Public Property ExpiresIn As Integer
    End Class

    Public Interface IOAuthKeyService
        Property OAuthResponse As OAuthTokens
    End Interface

End Namespace
