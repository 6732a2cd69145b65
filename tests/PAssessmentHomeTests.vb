Imports System.IO
Imports System.Net
Imports System.Net.Http
Imports Npgsql
Imports Xunit

' Runs against the site that start.sh serves, with rows of its own whose codes are unique to the run.
Public Class PAssessmentHomeTests

    Private Const Site As String = "http://127.0.0.1:8080"
    ''' <summary>
    ''' Builds Run from a T and at most ten digits of the UTC tick count. Every seeded code starts
    ''' with Run, so repeated runs insert fresh rows and each test reads only its own.
    ''' </summary>
    Private Shared ReadOnly Run As String = "T" & (DateTime.UtcNow.Ticks Mod 10000000000L).ToString()
    ''' <summary>
    ''' Reads the connection string from the first add element named PAssessment in the web.config
    ''' that sits beside the test binaries.
    ''' </summary>
    Private Shared ReadOnly ConnectionString As String = XDocument.Load(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "web.config")).
        Descendants("add").First(Function(a) a.@name = "PAssessment").@connectionString

    ''' <summary>
    ''' Runs once per test class. It seeds hospital suffix Y with remark_param Y and suffix N with
    ''' N, three reasons of which two are type P, and three assessments. It also seeds five menus
    ''' granted so that only a and b reach user u at hospital Y in module PA.
    ''' </summary>
    Shared Sub New()
        Sql("INSERT INTO hospital_setting VALUES (@r || 'Y', 'Y'), (@r || 'N', 'N');" &
            "INSERT INTO cancel_reason VALUES (@r || 'P1', @r || ' late', 'P'), (@r || 'P2', @r || ' entered twice', 'P'), (@r || 'X', @r || ' store', 'X');" &
            "INSERT INTO assessment (ho_code, assess_no, cancelled) VALUES (@r || 'Y', @r || 'open', FALSE), (@r || 'Y', @r || 'done', TRUE), (@r || 'N', @r || 'other', FALSE);" &
            "INSERT INTO menu VALUES (@r || 'a', 'Vitals', 'Vitals.aspx', 1, @r || 'Nursing', 'PA'), (@r || 'b', 'Lab', 'Lab.aspx?exturl=1&pt=@pt_no&u=@usercode', 2, @r || 'External', 'PA')," &
            " (@r || 'c', 'Store', 'Store.aspx', 3, 'Store', 'XX'), (@r || 'd', 'Theirs', 'Theirs.aspx', 3, 'Theirs', 'PA'), (@r || 'e', 'Elsewhere', 'Elsewhere.aspx', 3, 'Elsewhere', 'PA');" &
            "INSERT INTO user_menu VALUES (@r || 'Y', @r || 'u', @r || 'a'), (@r || 'Y', @r || 'u', @r || 'b'), (@r || 'Y', @r || 'u', @r || 'c')," &
            " (@r || 'Y', @r || 'v', @r || 'd'), (@r || 'N', @r || 'u', @r || 'e')")
    End Sub

    Private Shared Function Sql(ByVal text As String) As Object
        Using con As New NpgsqlConnection(ConnectionString), cmd As New NpgsqlCommand(text, con)
            cmd.Parameters.AddWithValue("r", Run)
            con.Open()
            Return cmd.ExecuteScalar()
        End Using
    End Function

    ' A browser signed in through the sign-in page at hospital Run & suffix.
    Private Shared Function SignedIn(ByVal hospital As String) As HttpClient
        ' The client keeps its own cookie container, so its later requests carry the session
        ' cookie.
        Dim client As New HttpClient(New HttpClientHandler With {.CookieContainer = New CookieContainer()})
        ' The sign-in page puts the codes into the session and redirects to the home page, which
        ' the client follows. The call fails on a non-success status.
        client.GetAsync(Site & "/Login.aspx?HoCode=" & Run & hospital & "&UserCode=" & Run & "u&UserName=Asha").Result.EnsureSuccessStatusCode()
        Return client
    End Function

    Private Shared Function OpenHome(ByVal client As HttpClient) As String
        ' The patient values passed here are expected back on every menu URL.
        Return client.GetStringAsync(Site & "/PAssessment/PAssessmentHome.aspx?pt_no=P1&IpNo=I1&DoCode=D1&AdmitDate=01-12-2026").Result
    End Function

    Private Shared Function ConfirmCancel(ByVal client As HttpClient, ByVal assessNo As String) As String
        ' The remark has surrounding spaces so that the stored value can show it was trimmed.
        Dim body As New StringContent("{""AssessNo"":""" & Run & assessNo & """,""Remark"":""  patient left  ""}", Text.Encoding.UTF8, "application/json")
        ' The page method's reply wraps its result string in a d property.
        Return client.PostAsync(Site & "/PAssessment/PAssessmentHome.aspx/ConfirmCancel", body).Result.Content.ReadAsStringAsync().Result
    End Function

    <Fact>
    Public Sub SignedInUserSeesGroupedMenuAndTheHospitalsRemarkControl()
        Dim page As String = OpenHome(SignedIn("Y"))
        Const Patient As String = "Pt_No=P1&IpNo=I1&DoCode=D1&AdmitDate=01-12-2026"
        ' The first group is expected as accordion item ac-1 labelled with its group name. Each
        ' menu div is expected to carry its URL followed by the patient query.
        Assert.Contains("for='ac-1'>" & Run & "Nursing</label>" & vbLf & "<article class='ac-medium'>" & vbLf &
                        "<div id='" & Run & "a' data-url='Vitals.aspx?" & Patient & "' class='SMenu '>Vitals</div>", page)
        Assert.Contains("for='ac-2'>" & Run & "External</label>", page)
        ' The stored placeholders @pt_no and @usercode are expected to become P1 and the signed-in
        ' user code, with the ExtUrl class added.
        Assert.Contains("data-url='Lab.aspx?exturl=1&pt=P1&u=" & Run & "u&" & Patient & "' class='SMenu ExtUrl'>Lab</div>", page)
        Assert.Contains("<option value=""0"">---Select---</option>", page)
        ' Reasons are expected in description order, so "entered twice" comes before "late".
        Assert.True(page.IndexOf(Run & " entered twice") < page.IndexOf(Run & " late"))
        Assert.DoesNotContain(Run & " store", page)
        ' Hospital Y picks its remark from the reason list, so the free-text box must be absent.
        Assert.DoesNotContain("txtCancelRemark", page)

        page = OpenHome(SignedIn("N"))
        Assert.Contains("txtCancelRemark", page)
        Assert.DoesNotContain("cmbRemark", page)
    End Sub

    <Fact>
    Public Sub MenuLeavesOutOtherUsersHospitalsAndModules()
        Dim page As String = OpenHome(SignedIn("Y"))
        ' Splitting yields one more piece than there are matches, so the count is 2, for Nursing
        ' and External.
        Assert.Equal(2, page.Split({"class='divMenuGroup'"}, StringSplitOptions.None).Length - 1)
        Assert.DoesNotContain("Store", page)
        Assert.DoesNotContain("Theirs", page)
        Assert.DoesNotContain("Elsewhere", page)
    End Sub

    <Fact>
    Public Sub ConfirmCancelCancelsAnOpenAssessmentWithTheRemarkTrimmed()
        Assert.Equal("{""d"":""S""}", ConfirmCancel(SignedIn("Y"), "open"))
        ' The row matches only if it is cancelled, has a timestamp and holds the trimmed remark.
        Assert.Equal("patient left", Sql("SELECT cancel_remark FROM assessment WHERE cancelled AND cancelled_at IS NOT NULL AND assess_no = @r || 'open'"))
    End Sub

    <Fact>
    Public Sub ConfirmCancelFailsForCancelledUnknownAndOtherHospitalsAssessmentsAndExpiresWithoutSession()
        Dim client As HttpClient = SignedIn("Y")
        ' "done" is already cancelled, "none" does not exist and "other" belongs to hospital N, so
        ' each update matches no row and the reply is F.
        Assert.Equal("{""d"":""F""}", ConfirmCancel(client, "done"))
        Assert.Equal("{""d"":""F""}", ConfirmCancel(client, "none"))
        Assert.Equal("{""d"":""F""}", ConfirmCancel(client, "other"))
        Assert.False(CBool(Sql("SELECT cancelled FROM assessment WHERE assess_no = @r || 'other'")))
        ' A client without cookies has no session, so the page method answers E instead of
        ' redirecting.
        Assert.Equal("{""d"":""E""}", ConfirmCancel(New HttpClient(), "open"))
    End Sub

    <Fact>
    Public Sub PageWithoutSessionRedirectsToSignIn()
        ' Redirects are not followed, so the 302 response and its Location header can be checked.
        Dim response As HttpResponseMessage = New HttpClient(New HttpClientHandler With {.AllowAutoRedirect = False}).
            GetAsync(Site & "/PAssessment/PAssessmentHome.aspx?pt_no=P1").Result
        Assert.Equal(HttpStatusCode.Found, response.StatusCode)
        ' HttpUtility.UrlEncode writes lower-case hex escapes, which is why %2f and %3f appear
        ' here.
        Assert.Equal("/Login.aspx?ReturnUrl=%2fPAssessment%2fPAssessmentHome.aspx%3fpt_no%3dP1", response.Headers.Location.OriginalString)
    End Sub

End Class
