''' <summary>
''' Turns a failed call into text for a message box: for the company file API the HTTP status and
''' the server's own messages, for anything else the exception's message. A call that ran out of
''' time sets TimeOutError, so the readers can offer to carry on.
''' </summary>
Module SelreliaExceptionInterpreter

    Public Function InterpretMYOBException(ex As Exception) As String
        Dim sMsg As String = ""
        If ex Is Nothing Then Return ""

        If TypeOf ex Is MYOB.AccountRight.SDK.Exceptions.ApiCommunicationException Then
            Dim ApiEx As MYOB.AccountRight.SDK.Exceptions.ApiCommunicationException = ex
            sMsg = "The company file answered " & CInt(ApiEx.StatusCode) & " " & MYOB.AccountRight.SDK.Exceptions.ApiCommunicationException.StatusText(ApiEx.StatusCode)
            For Each ErrMsg In ApiEx.Errors
                sMsg = sMsg & vbCrLf & ErrMsg.Message
                If ErrMsg.AdditionalDetails <> "" Then sMsg = sMsg & " " & ErrMsg.AdditionalDetails
            Next
            Select Case CInt(ApiEx.StatusCode)
                Case 401
                    If ApiEx.Errors.Exists(Function(E) E.Name = "OAuthTokenIsInvalid") Then
                        sMsg = sMsg & vbCrLf & "Sign in to MYOB again."
                    Else
                        sMsg = sMsg & vbCrLf & "Check the user ID and password of the company file."
                    End If
                Case 404 : sMsg = sMsg & vbCrLf & "Open the company file again (File > Open)."
                Case 501 : sMsg = sMsg & vbCrLf & "This file version is not compatible with your computer's version of MYOB."
            End Select
            Return sMsg
        End If

        If TypeOf ex Is TimeoutException OrElse (TypeOf ex Is System.Net.WebException AndAlso CType(ex, System.Net.WebException).Status = System.Net.WebExceptionStatus.Timeout) Then
            TimeOutError = True
            Return "The company file did not answer in time."
        End If

        sMsg = ex.Message
        If ex.InnerException IsNot Nothing Then sMsg = sMsg & vbCrLf & ex.InnerException.Message
        Return sMsg
    End Function

End Module
