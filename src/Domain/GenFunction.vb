Imports System.IO
Imports System.Web

Namespace Cylaza.Mediware.CAS.Domain

    Public Class GenFunction

        ' Sends a request without a signed-in user to the sign-in page, to come back afterwards.
        Public Sub CheckSession()
            Dim context As HttpContext = HttpContext.Current
            ' A session without UserCode counts as signed out. The current URL is encoded and
            ' passed as ReturnUrl, and Redirect ends the response.
            If context.Session("UserCode") Is Nothing Then
                context.Response.Redirect("~/Login.aspx?ReturnUrl=" & HttpUtility.UrlEncode(context.Request.RawUrl))
            End If
        End Sub

        Public Sub AddToLogFile(ByVal Message As String, ByVal ex As Exception, ByVal Source As String, ByVal Detail As String)
            ' Appends one line per call to App_Data/Error.log, starting with the local time. The
            ' exception is written through its ToString, so its stack trace is included.
            File.AppendAllText(HttpContext.Current.Server.MapPath("~/App_Data/Error.log"),
                               String.Format("{0:yyyy-MM-dd HH:mm:ss} {1} {2} {3} {4}{5}", DateTime.Now, Message, ex, Source, Detail, Environment.NewLine))
        End Sub

    End Class

End Namespace
