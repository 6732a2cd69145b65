Imports System.Web.Services
Imports Cylaza.Mediware.CAS.Domain
Imports System.Web
Imports System.Web.UI

Partial Class PatientAssessment_PAssessmentHome
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    ''' <summary>
    ''' Runs setup only on the first request; postbacks keep the control state from view state, so
    ''' the menu and reason list are not rebuilt.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        If Not IsPostBack Then

            Dim objGenFunction As New GenFunction
            objGenFunction.CheckSession()

            LoadMenu()

            Dim mRemarkParam As String = New PAssessmentBLL().GetRemarkPram(Session("HoCode"))
            hidRemarkParam.Value = mRemarkParam
            ' Any value other than "Y", Nothing included, shows the free-text box instead of the
            ' reason list.
            If mRemarkParam = "Y" Then
                Dim dtReason As DataTable = New PharmacyStoreBLL().GetCancelReasonMaster("P")
                With Me.cmbRemark
                    .DataSource = dtReason
                    .DataTextField = "RSC_DESC"
                    .DataValueField = "RS_CODE"
                    .DataBind()
                    ' The "0" placeholder at index 0 lets client script tell that no reason was
                    ' chosen.
                    Dim objItem As New WebControls.ListItem("---Select---", "0")
                    .Items.Insert(0, objItem)
                End With
                cmbRemark.Visible = True
                txtCancelRemark.Visible = False
            Else
                cmbRemark.Visible = False
                txtCancelRemark.Visible = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Page method called from script; it returns one code: "E" when the session has no UserCode,
    ''' "S" when CancelAssessment reports success, and "F" on failure or any exception, including a
    ''' Nothing Remark failing at Trim.
    ''' </summary>
    <WebMethod()> _
    Public Shared Function ConfirmCancel(ByVal AssessNo As String, ByVal Remark As String) As String

        Try

            Dim _PAssessment As New PAssessmentBLL
            If IsNothing(HttpContext.Current.Session("UserCode")) Then
                Return "E" 'Session expired
            End If
            Dim blnCancelStatus As Boolean = _PAssessment.CancelAssessment(AssessNo, Remark.Trim(), HttpContext.Current.Session("HoCode"))
            If blnCancelStatus = True Then
                Return "S"
            Else

                Return "F"

            End If

        Catch ex As Exception
            Return "F"
        End Try
    End Function

    Private Function LoadMenu() As Boolean

        Dim bl As New MenuBLL
        Dim dt As DataTable
        Dim iGrp As Integer
        Dim str As New System.Text.StringBuilder
        Dim strMUrl As String = ""

        Try
            dt = bl.GetUserMenuData(Session("HoCode"), Session("UserCode"), Session("UserName"), "PA", "E", "")

            For Each dRow As DataRow In dt.Select
                ' iGrp starts at 0, so the first row opens a group; a group is closed only when
                ' the id changes. For group ids 3, 3, 5 the markup opens 3, adds two items, closes
                ' 3, opens 5, and the block after the loop closes 5; a repeated id that is not
                ' adjacent opens a second group.
                If iGrp <> dRow("MenuGroupId") Then

                    If iGrp > 0 Then
                        str.AppendLine("</article>")
                        str.AppendLine("</div>")
                    End If

                    str.AppendLine("<div class='divMenuGroup'>")
                    str.AppendLine("<input id='ac-" & dRow("MenuGroupId") & "' name='accordion' type='radio' />")
                    str.AppendLine("<label class='GroupTitle' for='ac-" & dRow("MenuGroupId") & "'>" & dRow("MenuGroup") & "</label>")
                    str.AppendLine("<article class='ac-medium'>")
                End If

                strMUrl = CStr(dRow("MenuUrl"))
                If strMUrl.IndexOf("?") > -1 Then

                    ' IndexOf > 0 skips a match at position 0; the lowercase placeholders are
                    ' replaced case-sensitively and only in URLs that already contain "?".
                    If strMUrl.ToLower.IndexOf("exturl") > 0 Then

                        strMUrl = strMUrl.Replace("@admitdate", Request("AdmitDate"))
                        strMUrl = strMUrl.Replace("@pt_no", Request("pt_no"))
                        strMUrl = strMUrl.Replace("@docode", Request("DoCode"))
                        strMUrl = strMUrl.Replace("@ipno", Request("IpNo"))
                        strMUrl = strMUrl.Replace("@usercode", Session("UserCode"))
                        strMUrl = strMUrl.Replace("@username", Session("UserName"))

                    End If
                    ' Either branch leaves a query string, so the three parameters below can
                    ' always be joined with "&"; "Page.aspx" becomes
                    ' "Page.aspx?Pt_No=..&IpNo=..&DoCode=..&AdmitDate=..".
                    strMUrl = strMUrl & "&Pt_No=" & Request("pt_no")
                Else
                    strMUrl = strMUrl & "?Pt_No=" & Request("pt_no")

                End If
                strMUrl = strMUrl & "&IpNo=" & Request("IpNo")
                strMUrl = strMUrl & "&DoCode=" & Request("DoCode")

                strMUrl = strMUrl & "&AdmitDate=" & Request("AdmitDate")

                ' data-url carries the built URL for client script, and ExtUrl is added to the
                ' class list when "exturl" appears after the first character.
                str.AppendLine("<div id='" & dRow("MenuId") & "' data-url='" & strMUrl & "' class='SMenu " & IIf(strMUrl.ToLower.IndexOf("exturl") > 0, "ExtUrl", "") & "'>" & dRow("MenuName") & "</div>")
                iGrp = CInt(dRow("MenuGroupId"))
            Next

            ' With no rows, iGrp stays 0, nothing is closed, and divMenu receives an empty string.
            If iGrp > 0 Then
                str.AppendLine("</article>")
                str.AppendLine("</div>")
            End If
            CType(Master.FindControl("divMenu"), HtmlControls.HtmlGenericControl).InnerHtml = str.ToString()

            Return True

        Catch ex As Exception
            Dim objGenFunction As New GenFunction
            objGenFunction.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & HttpContext.Current.Request.RawUrl, ex, "", "")

            Return False
        End Try

    End Function

    Private Sub RunScript(ByVal Script As String, Optional ByVal addScriptTag As Boolean = False)

        If addScriptTag = True Then
            Script = "$(document).ready(function() {   " & Script & "});"
        End If
        ' The key joins the current time to the second with an Rnd value, so calls within the same
        ' second still get distinct keys; the final True makes the framework add the script tags.
        ScriptManager.RegisterClientScriptBlock(Me, Me.GetType(), DateTime.Now.ToString("yyyyMMddHHmmss") + CStr(Rnd(1500)), Script, True)


    End Sub

End Class
