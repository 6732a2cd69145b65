' Stand-in for the larger program's sign-in page ~/Login.aspx, which is not part of this module.
' It checks no password: it puts HoCode, UserCode and UserName from the query string into the
' session, as the real sign-in would, and sends the user on to ReturnUrl, else to the home page.
Imports System.Web

Public Class LoginStub
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        For Each key As String In New String() {"HoCode", "UserCode", "UserName"}
            Session(key) = Request.QueryString(key)
        Next
        Response.Redirect(If(Request.QueryString("ReturnUrl"), "~/PAssessment/PAssessmentHome.aspx"))
    End Sub

End Class
