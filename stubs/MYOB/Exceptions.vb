' Stand-in for the MYOB AccountRight API SDK: the exception a failed API call is thrown as. It
' carries the HTTP status and the server's messages; its inner exception is the web error
' ("The remote server returned an error: (401) Unauthorized.").
Namespace MYOB.AccountRight.SDK.Exceptions

    Public Class ApiCommunicationException
        Inherits Exception

        Public Sub New(statusCode As HttpStatusCode, uri As Uri, errors As List(Of ApiErrorMessage))
            MyBase.New("The API server answered " & CInt(statusCode) & " " & StatusText(statusCode) &
                       If(errors IsNot Nothing AndAlso errors.Count > 0, ": " & errors(0).Message, "."),
                       New WebException("The remote server returned an error: (" & CInt(statusCode) & ") " & StatusText(statusCode) & ".",
                                        WebExceptionStatus.ProtocolError))
            Me.StatusCode = statusCode
            Me.URI = uri
            Me.Errors = If(errors, New List(Of ApiErrorMessage))
        End Sub

        Public ReadOnly Property StatusCode As HttpStatusCode
        Public ReadOnly Property URI As Uri
        Public ReadOnly Property Errors As List(Of ApiErrorMessage)

        ''' <summary>The status as the web says it, e.g. "Not Implemented".</summary>
        Public Shared Function StatusText(statusCode As HttpStatusCode) As String
            Select Case statusCode
                Case HttpStatusCode.BadRequest : Return "Bad Request"
                Case HttpStatusCode.NotFound : Return "Not Found"
                Case HttpStatusCode.InternalServerError : Return "Internal Server Error"
                Case HttpStatusCode.NotImplemented : Return "Not Implemented"
                Case Else : Return statusCode.ToString
            End Select
        End Function
    End Class

    ''' <summary>One message of the server about a failed call.</summary>
    Public Class ApiErrorMessage
        Public Property Name As String
        Public Property Message As String
        Public Property AdditionalDetails As String
    End Class

End Namespace
