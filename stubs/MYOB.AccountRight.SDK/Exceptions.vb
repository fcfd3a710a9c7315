' Stands in for the accounting SDK's (MYOB.AccountRight.SDK) exceptions. A refused request is an ApiCommunicationException
' whose InnerException carries the HTTP status in its message, as a failed web request would.

Imports System.Net

Namespace MYOB.AccountRight.SDK

    Public Class ApiError
        Public Property Name As String
        Public Property Message As String
        Public Property AdditionalDetails As String
        Public Property ErrorCode As Integer
    End Class

    Public Class ApiCommunicationException
        Inherits Exception

        Public Sub New(ByVal message As String, ByVal innerException As Exception, Optional ByVal errors As IList(Of ApiError) = Nothing)
            MyBase.New(message, innerException)
            Me.Errors = errors
        End Sub

        Public Property Errors As IList(Of ApiError)

        ' The exception a request refused by the server with this status gives.
        Friend Shared Function FromStatus(ByVal status As Integer, ByVal reason As String) As ApiCommunicationException
            Dim inner As New WebException("The remote server returned an error: (" & status & ") " & reason & ".", WebExceptionStatus.ProtocolError)
            Return New ApiCommunicationException("Encountered a communication error with the server: " & reason, inner)
        End Function
    End Class

    Public Class ApiValidationException
        Inherits ApiCommunicationException

        Public Sub New(ByVal message As String, ByVal innerException As Exception, ByVal errors As IList(Of ApiError))
            MyBase.New(message, innerException, errors)
        End Sub
    End Class

    Public Class ApiOperationException
        Inherits Exception

        Public Sub New(ByVal message As String, Optional ByVal innerException As Exception = Nothing)
            MyBase.New(message, innerException)
        End Sub
    End Class

End Namespace
