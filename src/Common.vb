Namespace Passwordstate

    ''' <summary>
    ''' Helpers that every page of the site calls.
    ''' </summary>
    Public Class Common

        ''' <summary>
        ''' Sends the request to an error page, ending it, when the session holds no signed-in user.
        ''' </summary>
        Public Shared Sub QuerySessionStatus(ByVal PagePath As String)
            If HttpContext.Current.Session("UserID") = "" Then
                HttpContext.Current.Session("FunctionCall") = "Page = " & PagePath & ", Method = " & System.Reflection.MethodBase.GetCurrentMethod().Name.ToString
                HttpContext.Current.Response.Redirect("/error/sessionexpired.aspx", True)
            End If
        End Sub

        Public Shared Function ReturnCSSStyling() As String
            Return "<style type=""text/css"">body { font-family: Arial, sans-serif; font-size: 13px; }</style>"
        End Function

        Public Shared Function GetCurrentDateTime() As DateTime
            Return DateTime.Now
        End Function

    End Class

End Namespace
