Namespace Passwordstate

    Public Class Common

        ''' <summary>Keeps the user that the web server signed in as Session("UserID"), else ends with 401.</summary>
        Public Shared Sub QuerySessionStatus(ByVal path As String)
            Dim context As HttpContext = HttpContext.Current
            Dim userID As String = context.Request.ServerVariables("REMOTE_USER")
            If String.IsNullOrEmpty(userID) Then
                context.Response.StatusCode = 401
                ' Response.End stops the request here, so a request without REMOTE_USER never
                ' reaches the session lines below and no UserID is stored.
                context.Response.End()
            End If
            If context.Session.IsNewSession Then
                ' Read once per session and stored as a Boolean: only the exact text "True" gives
                ' True, and any other value or a missing key gives False.
                context.Session("PassiveNode") = (ConfigurationManager.AppSettings("PassiveNode") = "True")
            End If
            context.Session("UserID") = userID
        End Sub

        Public Shared Function ReturnCSSStyling() As String
            Return "<style type=""text/css"">.BaseColor { background-color: " & ConfigurationManager.AppSettings("BaseColor") & "; }</style>"
        End Function
    End Class
End Namespace
