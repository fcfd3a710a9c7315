Public Class SelreliaExceptionInterpreter

    ''' <summary>
    ''' The result is a readable message for the user. The 500 and 504 cases also set TimeOutError
    ''' to True, and nothing here ever sets it back to False.
    ''' </summary>
    Public Shared Function InterpretMYOBException(ByVal ex As Exception) As String
        Dim errstring As String

        ' Validation exceptions are excluded here so that they fall through to their own branch
        ' below.
        If TypeOf ex Is MYOB.AccountRight.SDK.ApiCommunicationException AndAlso Not TypeOf ex Is MYOB.AccountRight.SDK.ApiValidationException Then
            ' http://kb.myob.com/ss/002/2002/x/en/mku_it_it023p_server_error_handling_guide.pdf
            Dim CommunicationException = CType(ex, MYOB.AccountRight.SDK.ApiCommunicationException)
            ' The header ends in a blank line. The first error follows with no leading break, and
            ' each later error starts on a new line. Two errors give "header, blank line, d1 Error
            ' Code 5: m1, newline, d2 Error Code 7: m2".
            errstring = "API Communication error:  " & ex.Message & vbCrLf & vbCrLf
            If CommunicationException.Errors IsNot Nothing Then
                For i = 0 To CommunicationException.Errors.Count - 1
                    If i = 0 Then
                        errstring &= CommunicationException.Errors(i).AdditionalDetails & " Error Code " & CStr(CommunicationException.Errors(i).ErrorCode) & ": " & CommunicationException.Errors(i).Message
                    Else
                        errstring &= vbCrLf & CommunicationException.Errors(i).AdditionalDetails & " Error Code " & CStr(CommunicationException.Errors(i).ErrorCode) & ": " & CommunicationException.Errors(i).Message
                    End If
                Next
            Else
                ' 410 - Data page now missing; "Conflict. There was a conflict with another thread in the MYOB AccountRight application."
                ' 501 - The "Database table not found" exception is typically the result of running v14 code against an older file. MYOB / DataVision have advised developers to include a GETINFO request in the code to inspect the Account Right Version of the server
                'Try Again.  This error may be due to a timeout issue in MYOB.   Please remember that the 
                ' API Connector needs to be using the latest version of the API Connector

                If ex.InnerException.Message.Contains("400") Then
                    ' These are substring tests on the inner message, and the first match wins. A
                    ' message containing both "404" and "500" reports 404, and "5004" matches 500.
                    errstring = "Error 400: A mismatch indicates that a Nuget update is required."
                ElseIf ex.InnerException.Message.Contains("401") Then
                    errstring = "Error 401: The Username or password appears to be incorrect."
                ElseIf ex.InnerException.Message.Contains("403") Then
                    errstring = "Error 403: The API key is not able to process this feature."
                ElseIf ex.InnerException.Message.Contains("404") Then
                    errstring = "Error 404: The API Connector version does not match your MYOB version."
                ElseIf ex.InnerException.Message.Contains("409") Then
                    errstring = "Error 409: There appears to be a conflict within MYOB."
                ElseIf ex.InnerException.Message.Contains("410") Then
                    errstring = "Error 410: An error indicates that a previous item no longer exists."
                ElseIf ex.InnerException.Message.Contains("500") Then
                    ' This case is treated as a timeout, so the flag lets callers offer a retry.
                    TimeOutError = True
                    errstring = "Error 500: This is a time out error in MYOB.  You can either try again now or come back later."
                ElseIf ex.InnerException.Message.Contains("501") Then
                    errstring = "Error 501: The data file may be a previous MYOB version."
                ElseIf ex.InnerException.Message.Contains("504") Then
                    TimeOutError = True
                    errstring = "Error 504: This is a time out error in MYOB.  You can either try again now or come back later."
                Else
                End If
            End If

        ElseIf TypeOf ex Is MYOB.AccountRight.SDK.ApiOperationException Then
            ' Only the exception message is used. No per-error details are appended.
            Dim operationException = CType(ex, MYOB.AccountRight.SDK.ApiOperationException)
            errstring = "API Operation error:  " & operationException.Message

        ElseIf TypeOf ex Is MYOB.AccountRight.SDK.ApiValidationException Then
            ' There was a problem with the validation of data being sent to MYOB, 
            ' such as customer name or email address being an invalid format,
            ' or mandatory data not being submitted.
            Dim ValidationException = CType(ex, MYOB.AccountRight.SDK.ApiValidationException)
            ' The layout matches the communication branch: header, blank line, then one line per
            ' error.
            errstring = "API Validation error:  " & ex.Message & vbCrLf & vbCrLf
            If ValidationException.Errors IsNot Nothing Then
                For i = 0 To ValidationException.Errors.Count - 1
                    If i = 0 Then
                        errstring &= ValidationException.Errors(i).AdditionalDetails & " Error Code " & CStr(ValidationException.Errors(i).ErrorCode) & ": " & ValidationException.Errors(i).Message
                    Else
                        errstring &= vbCrLf & ValidationException.Errors(i).AdditionalDetails & " Error Code " & CStr(ValidationException.Errors(i).ErrorCode) & ": " & ValidationException.Errors(i).Message
                    End If
                Next
            End If
        Else
            ' Every other exception, including ones not raised by MYOB, gets just its message.
            errstring = "General Error:  " & ex.Message

        End If
        Return errstring
    End Function

End Class
