Imports Microsoft.VisualBasic
Imports System
Imports System.Web.UI.WebControls
Imports MySql.Data.MySqlClient
Imports POSBackOfficeReport.BackOfficeReport
Imports BackOfficeSettingSQL.BackOfficeSettingSQL
Imports POSDBSQLFront.POSUtilSQL
Imports pRoMiSeUtil.pRoMiSeUtil
Imports System.Text

Partial Class Preferences_MemberSetFrontExpiration_Edit
    Inherits System.Web.UI.Page

    Dim dbUtil As New POSMySQL.POSControl.CDBUtil
    ''' <summary>
    ''' Shared by every handler in one request: Page_Load opens it, cmdUpdate_Click runs its
    ''' transaction on it, and Page_Unload closes it.
    ''' </summary>
    Dim objCnn As New MySqlConnection
    ''' <summary>
    ''' The default of 1 is replaced by Session("StaffID") when a save runs.
    ''' </summary>
    Dim staffID As Integer = 1
    ''' <summary>
    ''' These page fields are rebuilt on every request, so Page_Load copies them into the hidden
    ''' fields settingForValue and settingIDValue, and cmdUpdate_Click reads them back from there.
    ''' </summary>
    Dim editSettingFor As Integer
    Dim editSettingID As Integer
    Dim dtLangData As DataTable
    ''' <summary>
    ''' Every GetLanguageText call in this page uses this fixed column name, not the column name
    ''' built in SetLangaugeDataTable.
    ''' </summary>
    Dim strLangColumnName As String = "Lang2"
    Dim FormatObject As New POSMySQL.POSControl.FormatClass

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The page loads nothing unless the user is authenticated and has the
        ' Member_SetFrontFeature session flag, or the ForTestData setting is "1".
        If (User.Identity.IsAuthenticated = True And Session("Member_SetFrontFeature")) Or System.Configuration.ConfigurationManager.AppSettings("ForTestData") = "1" Then
            Try
                objCnn = dbUtil.EstablishConnection
                Dim strParam As String
                ' A missing parameter comes back as Nothing rather than DBNull, so it passes this
                ' test, and IsNumeric then sends it to -1.
                If Not IsDBNull(Request.QueryString("SettingFor")) Then
                    strParam = Request.QueryString("SettingFor")
                Else
                    strParam = ""
                End If
                ' For example "2" gives 2, while "abc" or an absent value gives -1.
                If IsNumeric(strParam) Then
                    editSettingFor = CInt(strParam)
                Else
                    editSettingFor = -1
                End If
                ' Loaded on postbacks as well, because cmdUpdate_Click needs the table for its
                ' validation messages.
                SetLangaugeDataTable()
                'check session
                If System.Configuration.ConfigurationManager.AppSettings("ForTestData") = "1" Then
                    ' Test mode puts a staff ID into the session so that the save has one to
                    ' record.
                    Session("StaffID") = 1
                End If
                ' Runs only on the first request, so a postback keeps the values the user typed
                ' instead of reloading them from the database.
                If Not Page.IsPostBack Then
                    ' SetTextInLabel needs editSettingFor, which is set above. The combo must be
                    ' filled before the SelectedIndex assignments below.
                    SetTextInLabel()
                    LoadExpireDateTypeIntoCombo()

                    If Not IsDBNull(Request.QueryString("SettingID")) Then
                        strParam = Request.QueryString("SettingID")
                    Else
                        strParam = ""
                    End If
                    If IsNumeric(strParam) Then
                        editSettingID = CInt(strParam)
                    Else
                        editSettingID = -1
                    End If
                    dvErrorMsg.InnerHtml = ""
                    Dim dt As DataTable
                    dt = ListMemberActivateReNewSetting(dbUtil, objCnn, editSettingFor, editSettingID)
                    ' With no usable SettingID (0 or -1), the first row returned is adopted, so a
                    ' later save updates that row instead of inserting a new one.
                    If editSettingID <= 0 And dt.Rows.Count <> 0 Then
                        editSettingID = CInt(dt.Rows(0)("SettingID"))
                    End If
                    ' These hidden fields carry both IDs into cmdUpdate_Click on the postback.
                    settingForValue.Value = editSettingFor
                    settingIDValue.Value = editSettingID
                    ' With no stored setting, the form opens with blank text, the first expire
                    ' type and the end-of-month/year box ticked.
                    If dt.Rows.Count = 0 Then
                        txtSettingDescription.Text = ""
                        txtNumberExpireDate.Text = ""
                        cboExpireDateType.SelectedIndex = 0
                        chkEndOfMonthYear.Checked = True
                    Else
                        If IsDBNull(dt.Rows(0)("Description")) Then
                            dt.Rows(0)("Description") = ""
                        End If
                        txtSettingDescription.Text = dt.Rows(0)("Description")
                        ' A stored type of 0 or below means manual setting. Any other type n
                        ' selects combo index n-1; for example type 5 selects index 4, the second
                        ' "month" item.
                        If dt.Rows(0)("MemberExpireDateType") <= 0 Or dt.Rows(0)("MemberExpireDateType") > cboExpireDateType.Items.Count + 1 Then
                            optExpireDateManualSetting.Checked = True
                            optExpireDateAutoSetting.Checked = False
                            txtNumberExpireDate.Text = ""
                            cboExpireDateType.SelectedIndex = 0
                        Else
                            optExpireDateManualSetting.Checked = False
                            optExpireDateAutoSetting.Checked = True
                            txtNumberExpireDate.Text = dt.Rows(0)("NumberOfExpireDate")
                            cboExpireDateType.SelectedIndex = CInt(dt.Rows(0)("MemberExpireDateType") - 1)
                        End If
                        ' Both flags are stored as 0 for off and any other value for on.
                        If dt.Rows(0)("IsAtEndOfMonthYear") = 0 Then
                            chkEndOfMonthYear.Checked = False
                        Else
                            chkEndOfMonthYear.Checked = True
                        End If
                        If dt.Rows(0)("IsDefaultSetting") = 0 Then
                            chkIsDefaultSetting.Checked = False
                        Else
                            chkIsDefaultSetting.Checked = True
                        End If
                    End If
                End If
                ' Runs on every request, and Load runs before the click handler, so a save always
                ' writes isDefault = 1 whatever the database held.
                chkIsDefaultSetting.Visible = False
                chkIsDefaultSetting.Checked = True
            Catch ex As Exception
                ' The message is HTML-encoded because it goes into the div as markup.
                dvErrorMsg.InnerHtml = Server.HtmlEncode(ex.Message)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Runs at the end of every request, so the connection never outlives the request that opened
    ''' it.
    ''' </summary>
    Protected Sub Page_Unload(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Unload
        objCnn.Close()
    End Sub


    ''' <summary>
    ''' Reads the language table from the XML file under the application root, choosing section
    ''' 9014. The session language defaults to 1 when none is set.
    ''' </summary>
    Private Sub SetLangaugeDataTable()
        Dim myDir As String          ' Full path of the folder which contains language data file
        Dim LangFileName As String   ' Language data file name = LangXX.XML only
        Dim FileNameID As Integer    ' 4 digit number
        Dim LangColumnName As String
        myDir = Request.PhysicalApplicationPath
        LangFileName = "Language09.xml"
        FileNameID = 9014
        If Session("LangID") Is Nothing Then
            Session("LangID") = 1
        End If
        LangColumnName = "lang" & Session("LangID").ToString
        dtLangData = GetLanguageDataTable(myDir, LangFileName, FileNameID, 1)
    End Sub

    Private Sub SetTextInLabel()
        lblHeader.Text = GetLanguageText(dtLangData, 1, strLangColumnName, "Member Expiration Setting")
        ' Values 1 to 3 add a suffix to the header; any other value, including -1, leaves the base
        ' header alone.
        Select Case editSettingFor
            Case 1 'Add new member
                lblHeader.Text &= " - " & GetLanguageText(dtLangData, 16, strLangColumnName, "Add new member")
            Case 2 'Activate from imported member
                lblHeader.Text &= " - " & GetLanguageText(dtLangData, 17, strLangColumnName, "Activate from imported member")
            Case 3 'ReNew/ Change Member Code
                lblHeader.Text &= " - " & GetLanguageText(dtLangData, 18, strLangColumnName, "ReNew/ Change Member Code")
        End Select
        lblSettingDescription.Text = GetLanguageText(dtLangData, 2, strLangColumnName, "Name")
        lblExpireDateType.Text = GetLanguageText(dtLangData, 3, strLangColumnName, "Expire Date Setting ")
        optExpireDateManualSetting.Text = GetLanguageText(dtLangData, 4, strLangColumnName, "กำหนดเอง")
        optExpireDateAutoSetting.Text = GetLanguageText(dtLangData, 5, strLangColumnName, "หมดอายุหลังจากสมัคร/ activate ภายใน ")
        cmdUpdate.Text = GetLanguageText(dtLangData, 6, strLangColumnName, "บันทึก")
        cmdCancel.Text = GetLanguageText(dtLangData, 7, strLangColumnName, "ยกเลิก")

    End Sub


    ''' <summary>
    ''' Six items with values 1 to 6 at indexes 0 to 5, so value = index + 1. Page_Load relies on
    ''' this when it maps a stored type to SelectedIndex, and cmdUpdate_Click saves SelectedValue.
    ''' </summary>
    Private Sub LoadExpireDateTypeIntoCombo()
        cboExpireDateType.Items.Clear()

        Dim li As ListItem
        li = New ListItem
        li.Text = GetLanguageText(dtLangData, 8, strLangColumnName, "วัน")
        li.Value = 1
        cboExpireDateType.Items.Add(li)

        li = New ListItem
        li.Text = GetLanguageText(dtLangData, 9, strLangColumnName, "เดือน")
        li.Value = 2
        cboExpireDateType.Items.Add(li)

        li = New ListItem
        li.Text = GetLanguageText(dtLangData, 10, strLangColumnName, "ปี")
        li.Value = 3
        cboExpireDateType.Items.Add(li)

        li = New ListItem
        li.Text = GetLanguageText(dtLangData, 11, strLangColumnName, "วัน - แก้ไขได้")
        li.Value = 4
        cboExpireDateType.Items.Add(li)

        li = New ListItem
        li.Text = GetLanguageText(dtLangData, 12, strLangColumnName, "เดือน - แก้ไขได้")
        li.Value = 5
        cboExpireDateType.Items.Add(li)

        li = New ListItem
        li.Text = GetLanguageText(dtLangData, 13, strLangColumnName, "ปี - แก้ไขได้")
        li.Value = 6
        cboExpireDateType.Items.Add(li)

        cboExpireDateType.SelectedIndex = 0

    End Sub

    Protected Sub cmdUpdate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdUpdate.Click
        Dim expireDateType As Integer
        Dim isAtEndOfMonthYear As Integer
        Dim isDefault As Integer
        Dim expireDateNumber As Integer
        Dim strError As String = ""
        ' The number is checked only for the automatic option; a manual setting ignores the text
        ' box.
        If optExpireDateAutoSetting.Checked = True Then
            ' A blank or non-numeric entry such as "abc" is rejected before any transaction is
            ' opened.
            If Trim(txtNumberExpireDate.Text) = "" Or IsNumeric(txtNumberExpireDate.Text) = False Then
                strError = GetLanguageText(dtLangData, 14, strLangColumnName, "Number of Expire Date must be numeric only.")
                dvErrorMsg.InnerHtml = strError
                txtNumberExpireDate.Focus()
                Exit Sub
            ElseIf Math.Round(CDbl(txtNumberExpireDate.Text)) <= 0 Then
                strError = GetLanguageText(dtLangData, 15, strLangColumnName, "Number of Expire Date must be > 0.")
                dvErrorMsg.InnerHtml = strError
                txtNumberExpireDate.Focus()
                Exit Sub
            End If
        End If
        staffID = Session("StaffID")
        Dim updateDate As String
        ' The timestamp comes from the database server's clock, not the web server's, and is read
        ' before the transaction begins.
        updateDate = FormatDateTimeForMySQL(GetServerCurrentDateTime(dbUtil, objCnn))

        Dim objTran As MySqlTransaction
        ' Serializable isolation wraps the insert or update, the member-group delete and the
        ' member-group insert, so they commit or roll back as one unit.
        objTran = objCnn.BeginTransaction(IsolationLevel.Serializable)
        Try

            ' The IDs are read from the hidden fields, since the page fields were reset on this
            ' postback.
            editSettingFor = CInt(settingForValue.Value)
            editSettingID = CInt(settingIDValue.Value)
            If optExpireDateManualSetting.Checked = True Then
                ' A manual setting is stored as type 0 with number 0, which Page_Load reads back
                ' as the manual option.
                expireDateType = 0
                expireDateNumber = 0
            Else
                expireDateType = CInt(cboExpireDateType.SelectedValue)
                expireDateNumber = CInt(txtNumberExpireDate.Text)
            End If
            If chkEndOfMonthYear.Checked = True Then
                isAtEndOfMonthYear = 1
            Else
                isAtEndOfMonthYear = 0
            End If
            If chkIsDefaultSetting.Checked = True Then
                isDefault = 1
            Else
                isDefault = 0
            End If

            ' When there is no ID, the new row's ID is returned and kept, so the member-group rows
            ' below attach to the new setting.
            If editSettingID <= 0 Then
                editSettingID = AddNewMemberActivateReNewSetting(dbUtil, objCnn, objTran, editSettingFor, Trim(txtSettingDescription.Text), expireDateType, expireDateNumber, isAtEndOfMonthYear, isDefault, staffID, updateDate)
            Else
                UpdateMemberActivateReNewSetting(dbUtil, objCnn, objTran, editSettingID, Trim(txtSettingDescription.Text), expireDateType, expireDateNumber, isAtEndOfMonthYear, isDefault, staffID, updateDate)
            End If
            'delete all
            DeleteMemberActivateReNewSettingAllMemberGroup(dbUtil, objCnn, objTran, editSettingID)
            Dim sb As StringBuilder
            sb = New StringBuilder
            ' Builds one value entry for this setting with member group argument -1, then appends
            ' ", ".
            sb.Append(StringForAddMemberActivateReNewSettingMemberGroup(editSettingID, -1) & ", ")
            Dim strSQL As String
            strSQL = sb.ToString
            If strSQL <> "" Then
                ' Mid removes the two trailing characters, so "X, " becomes "X" before the insert.
                AddMemberActivateReNewSettingMemberGroup(dbUtil, objCnn, objTran, Mid(strSQL, 1, Len(strSQL) - 2))
            End If

            objTran.Commit()
            strError = ""
        Catch ex As Exception
            ' Undoes the setting write and the member-group changes together, so a failed save
            ' leaves the database as it was.
            objTran.Rollback()
            strError = Server.HtmlEncode(ex.Message)
        End Try
        If strError = "" Then
            dvErrorMsg.InnerHtml = ""
            ' Redirects only on success, passing the original query string back to the feature
            ' page.
            Response.Redirect("MemberSetFrontFeature.aspx?" & Request.QueryString.ToString)

        Else
            ' On failure the user stays on the form, with the entered values kept and the encoded
            ' error shown.
            dvErrorMsg.InnerHtml = strError
        End If
    End Sub

    Protected Sub cmdCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        ' Leaves without saving, returning to the feature page with the same query string.
        Response.Redirect("MemberSetFrontFeature.aspx?" & Request.QueryString.ToString)
    End Sub

End Class
