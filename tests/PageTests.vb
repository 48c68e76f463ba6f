'Talks HTTP to the page served by ../run.sh test and reads the database it writes to.
Public Class PageTests
    Const Site As String = "http://127.0.0.1:8080/"
    ReadOnly cookies As New CookieContainer
    ''' <summary>
    ''' Redirects are not followed, so tests can read a response's Location header. The shared
    ''' cookie jar carries the sign-in and session cookies from request to request.
    ''' </summary>
    ReadOnly client As New HttpClient(New HttpClientHandler With {.AllowAutoRedirect = False, .CookieContainer = cookies})
    ''' <summary>
    ''' xUnit makes a new instance per test, so each test gets its own random SettingFor, keeping
    ''' its rows apart from other tests and earlier runs.
    ''' </summary>
    ReadOnly settingFor As Integer = New Random().Next(100, 1000000)

    Private Function GetPage(ByVal page As String) As String
        ' Blocks on the task. A non-success status throws instead of returning a body.
        Return client.GetStringAsync(New Uri(New Uri(Site), page)).Result
    End Function

    'Opens the editor the way the back office does: through MemberSetFrontFeature.aspx
    Private Function Open(ByVal kind As Integer) As String
        ' This request sets the sign-in cookie and session flag that the editor checks, so it must
        ' come first.
        GetPage("MemberSetFrontFeature.aspx")
        Return GetPage("membersetfrontexpiration_edit.aspx?SettingFor=" & kind)
    End Function

    'Posts the editor's form back with its hidden fields and the given name, value pairs
    Private Function Post(ByVal html As String, ByVal ParamArray fields() As String) As HttpResponseMessage
        Dim form As New Dictionary(Of String, String)
        ' Only hidden inputs whose name attribute comes before value are carried over. Text boxes
        ' and checkboxes not given in fields are therefore posted empty or absent.
        For Each m As Match In Regex.Matches(html, "<input type=""hidden""[^>]*? name=""([^""]*)""[^>]*? value=""([^""]*)""")
            form(m.Groups(1).Value) = WebUtility.HtmlDecode(m.Groups(2).Value)
        Next
        ' fields alternates name and value. A later pair overwrites an earlier one and any hidden
        ' field of the same name.
        For i As Integer = 0 To fields.Length - 1 Step 2
            form(fields(i)) = fields(i + 1)
        Next
        ' The post always targets this test's settingFor, whatever SettingFor the html was opened
        ' with.
        Return client.PostAsync(Site & "membersetfrontexpiration_edit.aspx?SettingFor=" & settingFor, New FormUrlEncodedContent(form)).Result
    End Function

    Private Function Save(ByVal html As String, ByVal choice As String, ByVal number As String, ByVal ParamArray fields() As String) As String
        ' The extra fields come after the fixed ones, so they can override them. Sending cmdUpdate
        ' is what triggers the save.
        Return Post(html, {"ExpireDate", choice, "txtNumberExpireDate", number, "cmdUpdate", "Save"}.Concat(fields).ToArray()).Content.ReadAsStringAsync().Result
    End Function

    'The rows of this test's SettingFor: "s" its settings, "g" their member groups
    Private Function Query(ByVal table As String) As DataTable
        Dim dt As New DataTable
        ' The LEFT JOIN keeps a setting that has no group rows, so "g" then yields one row of
        ' nulls instead of none.
        Dim da As New MySqlDataAdapter("SELECT " & table & ".* FROM MemberActivateReNewSetting s LEFT JOIN MemberActivateReNewSettingMemberGroup g USING (SettingID) WHERE s.SettingFor = @p0",
            "Server=127.0.0.1;Database=backoffice;Uid=backoffice;Pwd=backoffice;SslMode=None")
        da.SelectCommand.Parameters.AddWithValue("@p0", settingFor)
        da.Fill(dt)
        Return dt
    End Function

    <Theory>
    <InlineData(1, "Add new member")>
    <InlineData(2, "Activate from imported member")>
    <InlineData(3, "ReNew/ Change Member Code")>
    Public Sub Page_opens_with_the_header_of_its_kind_labels_and_expiry_types(ByVal kind As Integer, ByVal header As String)
        Dim html As String = Open(kind)
        Assert.Contains("<span id=""lblHeader"">Member Expiration Setting - " & header & "</span>", html)
        Assert.Contains("<span id=""lblSettingDescription"">Name</span>", html)
        Assert.Contains("<span id=""lblExpireDateType"">Expire Date Setting</span>", html)
        ' Exactly these six options must appear in this order, with no other option on the page.
        Assert.Equal({"Day", "Month", "Year", "Day - editable", "Month - editable", "Year - editable"},
                     Regex.Matches(html, "<option[^>]*>([^<]*)</option>").Select(Function(m) m.Groups(1).Value))
    End Sub

    <Fact>
    Public Sub Labels_with_a_Thai_default_show_the_language_files_text()
        Dim html As String = Open(1)
        ' Expects English text, showing these labels were read from the language file instead of
        ' falling back to their default.
        Assert.Contains(">Manual setting</label>", html)
        Assert.Contains("value=""Save""", html)
    End Sub

    <Fact>
    Public Sub Save_adds_a_setting_then_changes_it()
        ' The random settingFor doubles as the kind opened, so this kind starts with no saved
        ' rows.
        Dim response As HttpResponseMessage = Post(Open(settingFor), "txtSettingDescription", "Gold", "ExpireDate", "optExpireDateAutoSetting",
            "txtNumberExpireDate", "3", "cboExpireDateType", "2", "chkEndOfMonthYear", "on", "cmdUpdate", "Save")
        Assert.EndsWith("MemberSetFrontFeature.aspx?SettingFor=" & settingFor, response.Headers.Location.ToString)
        Dim s As DataRow = Query("s").Rows.Cast(Of DataRow).Single()
        ' "on" for chkEndOfMonthYear is stored as 1, while type 2 and number 3 land in their own
        ' columns.
        Assert.Equal({"Gold", 2, 3, 1, 1}, {s("Description"), s("MemberExpireDateType"), s("NumberOfExpireDate"), s("IsAtEndOfMonthYear"), s("IsDefaultSetting")})
        ' The save also writes one member-group row for the setting, with MemberGroupID -1.
        Assert.Equal({s("SettingID"), -1}, Query("g").Rows(0).ItemArray)

        Dim html As String = Open(settingFor)
        Assert.Contains("value=""Gold"" name=""txtSettingDescription""", html)
        Assert.Contains("value=""3"" name=""txtNumberExpireDate""", html)
        Assert.Contains("<option selected=""selected"" value=""2"">", html)
        Assert.Contains("value=""optExpireDateAutoSetting"" checked=""checked""", html)
        ' chkEndOfMonthYear is not sent this time, because only hidden fields are copied and it is
        ' not in fields.
        Save(html, "optExpireDateAutoSetting", "5", "txtSettingDescription", "Silver", "cboExpireDateType", "3")
        Dim changed As DataRow = Query("s").Rows.Cast(Of DataRow).Single()
        ' An unchanged SettingID proves an update rather than a second insert. IsAtEndOfMonthYear
        ' drops to 0 because the checkbox was absent.
        Assert.Equal({s("SettingID"), "Silver", 3, 5, 0}, {changed("SettingID"), changed("Description"), changed("MemberExpireDateType"), changed("NumberOfExpireDate"), changed("IsAtEndOfMonthYear")})
        ' The join still gives one row, so the second save did not add another group row.
        Assert.Single(Query("g").Rows)
    End Sub

    <Fact>
    Public Sub Manual_choice_stores_type_and_number_0_and_opens_as_manual()
        ' Type 4 and number 7 are posted together with the manual choice, yet both must be stored
        ' as 0.
        Save(Open(settingFor), "optExpireDateManualSetting", "7", "cboExpireDateType", "4")
        Dim s As DataRow = Query("s").Rows(0)
        Assert.Equal({0, 0}, {s("MemberExpireDateType"), s("NumberOfExpireDate")})
        Assert.Contains("value=""optExpireDateManualSetting"" checked=""checked""", Open(settingFor))
    End Sub

    <Fact>
    Public Sub Bad_input_shows_an_error_and_saves_nothing()
        Dim html As String = Open(settingFor)
        ' Each failed save returns the page with its message. The same html is reused because
        ' nothing was saved.
        Assert.Contains("Number of Expire Date must be numeric only.", Save(html, "optExpireDateAutoSetting", "abc"))
        Assert.Contains("Number of Expire Date must be > 0.", Save(html, "optExpireDateAutoSetting", "0"))
        ' With the manual choice and an empty number, only the 300-character description is left
        ' to fail, on the database's column length.
        Dim tooLong As String = Save(html, "optExpireDateManualSetting", "", "txtSettingDescription", New String("x"c, 300))
        Assert.Contains("<div id=""dvErrorMsg"">Data too long for column", tooLong)
        ' The database message is shown without the exception type name.
        Assert.DoesNotContain("MySqlException", tooLong)
        ' After all three attempts, no setting row exists for this SettingFor.
        Assert.Empty(Query("s").Rows)
    End Sub

    <Fact>
    Public Sub Cancel_returns_to_MemberSetFrontFeature_with_the_query_string()
        Dim location As Uri = Post(Open(settingFor), "ExpireDate", "optExpireDateManualSetting", "cmdCancel", "Cancel").Headers.Location
        Assert.EndsWith("MemberSetFrontFeature.aspx?SettingFor=" & settingFor, location.ToString)
        ' Following the redirect by hand, the returned page must hold the editor link for
        ' SettingFor 3.
        Assert.Contains("membersetfrontexpiration_edit.aspx?SettingFor=3", GetPage(location.ToString))
    End Sub

    <Fact>
    Public Sub Editor_loads_only_after_MemberSetFrontFeature()
        ' A fresh client has no session or sign-in yet, so the editor renders an empty header.
        Assert.Contains("<span id=""lblHeader""></span>", GetPage("membersetfrontexpiration_edit.aspx?SettingFor=1"))
        Assert.Contains("<span id=""lblHeader"">Member Expiration Setting - Add new member</span>", Open(1))
        Dim signedOut As New HttpClient
        ' Copies only the session cookie, not the sign-in cookie, so this client has the session
        ' flag but is not signed in.
        signedOut.DefaultRequestHeaders.Add("Cookie", "ASP.NET_SessionId=" & cookies.GetCookies(New Uri(Site))("ASP.NET_SessionId").Value)
        ' The header is still empty, so the editor needs both the sign-in and the session flag set
        ' by MemberSetFrontFeature.aspx.
        Assert.Contains("<span id=""lblHeader""></span>", signedOut.GetStringAsync(Site & "membersetfrontexpiration_edit.aspx?SettingFor=1").Result)
    End Sub
End Class
