Imports MYOB.AccountRight.SDK

''' <summary>
''' Keeps the OAuth tokens of the online sign-in (APILocation "C") for the services.
''' </summary>
Public Class MYOBCloudTokens
    Implements IOAuthKeyService
    Public Property OAuthResponse As OAuthTokens Implements IOAuthKeyService.OAuthResponse
End Class
